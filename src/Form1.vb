' Drives a serial GPS data logger from a Windows form. It opens the chosen port through ClassGPS,
' lists the logger's stored files, dumps a chosen file as OZI .plt, GPX or NMEA text, erases the
' memory and programs the logging configuration. Requests go out as PROY commands built by
' pGPS.trame_GPS, and replies come back as ClassGPS events, so each step of a listing or dump is
' started by the handler of the previous reply rather than by a loop. Listing chains PROY101
' requests through pGPS_NewLOG101. A dump starts in ListBox1_SelectedIndexChanged, is confirmed
' through the RequestForDump event, and then pGPS_NewLOG102 writes each packet of fixes and
' requests the next packet or file. Public fields carry the dump state between these handlers, and
' BtOuvrePref loads the geoid grid, the interface texts and the preferences at start-up.
Imports System.IO
Imports System.IO.Ports
Public Class Form1
#Region "Declaration gestion Ports RS232"
    Public nb_fichiers As Integer
    ''' <summary>
    ''' Logger address of the current packet. pGPS_NewLOG102 advances it by paquet * (12 + 4 *
    ''' le_mode) per packet and keeps requesting while it is below address_fin, which
    ''' commandePROY102_init sets.
    ''' </summary>
    Public address_base As Int64
    Public address_fin As Int64
    Public le_mode As Integer
    ''' <summary>
    ''' Trames per PROY102 request, chosen from le_mode in ListBox1_SelectedIndexChanged: 20, 15 or
    ''' 12. At 12, 16 or 20 address units per trame, each packet spans 240 units in every mode.
    ''' </summary>
    Public paquet As Integer
    ''' <summary>
    ''' Trames still to request for the current file. It counts down by paquet per packet and feeds
    ''' the progress text.
    ''' </summary>
    Public nb_trames_rest As Int64
    Public nb_trames As Int64
    Public ma_date As String
    ''' <summary>
    ''' Whole day count of the file's date from OZIDate. Each .plt point joins it to its own day
    ''' fraction as text.
    ''' </summary>
    Public OZI_date As Int64
    ''' <summary>
    ''' Starts at 10 so that the first LOG108 reply after OPEN already fills the configuration
    ''' lists.
    ''' </summary>
    Public raffraichir As Integer = 10
    Public refresh_LOG101 As Boolean = True 'lorsqu'on quitte l'appli, on peut rafraichir la liste car on a tout dumpé, ou au cours d'un dump si il y a fin du fichier
    Public nb_trames_tot As Int64
    ''' <summary>
    ''' When True, the next LOG102 reply answers the one-trame probe sent on selection. That reply
    ''' only shows the date and time and raises RequestForDump; nothing from it is written out.
    ''' </summary>
    Public dater_fichier As Boolean
    Public fichier_deb As Integer
    ''' <summary>
    ''' List index of the last file merged into the current output. fichier_suivant is the next list
    ''' index to load. When fichier_suivant exceeds fichier_fin_jour, the group is finished.
    ''' </summary>
    Public fichier_fin_jour As Integer
    Public fichier_suivant As Integer
    Public nom_fichier As String
    Public date_GPX As String
    Public date_NMEA As String
    ''' <summary>
    ''' Output text buffered between disk writes. It is flushed after 501 points and at the end of a
    ''' file group, and traite_requestForDump empties it before each new output.
    ''' </summary>
    Public fichier_mem As String
    Public taille_fichier_mem As Integer
    Dim dumpAuto As Boolean = False
    'REM dumpAuto évaluera si le programme dumpe seul les fichiers suivants pour faire un dump GPX complet
    Public geoid(360, 180) As Short
    ''' <summary>
    ''' Two-digit IDs of the satellites used in the fix, rebuilt from each GSA sentence. contient
    ''' searches it when colouring the GSV rows.
    ''' </summary>
    Public liste_sat_fix As String = " "
    ''' <summary>
    ''' multi_def and sortie_def hold the third and second words of the port line in pref.txt.
    ''' LST_Ports_SelectedIndexChanged writes them back after the port name.
    ''' </summary>
    Public multi_def As String = "X24"
    Public sortie_def As String = "OZI"

    ''' <summary>
    ''' Folder for every output file. EcrireDump and EcrireNewDump join it to the file name with a
    ''' backslash.
    ''' </summary>
    Public dump_path As String = ""
    '< langue
    Public texte_init As String = "appuyez sur OPEN puis LISTE ..."
    Public texte_bou_start As String = "OPEN"
    Public texte_bou_close As String = "CLOSE"
    Public texte_bou_dump As String = "LISTE"
    Public texte_bou_efface As String = "ERASE"
    Public texte_bou_prog As String = "SET"
    Public texte_err1 As String = "il faut ouvrir le port (OPEN)" + vbCrLf + "puis appuyer sur (LISTE)"
    Public texte_err2 As String = "Il semble ne pas y avoir de port RS232 sur votre machine, cette application ne pourra pas marcher"
    Public texte_dump As String = "cliquer sur un fichier pour dump :"
    Public texte_fin_fichier As String = "fin fichier "
    Public texte_listing_directory As String = "listing directory ..."
    Public texte_dump_fichier As String = "dump fichier ? "
    Public texte_effacer As String = "effacer toute la mémoire ?"
    Public texte_effacement As String = "effacement ... durée 30 sec env"
    Public texte_programmer As String = "programmer la configuration ?"
    Public texte_progr As String = "programmation effectuée"
    Public texte_pas_fichier As String = "pas de fichier préférence" + vbCrLf + " cliquez sur pref... après ouverture"
    Public texte_label3 As String = "mem libre"
    Public texte_IHM1 As String = "1- sélectionner le port, puis l'ouvrir  ..."
    Public texte_IHM2 As String = "2- appuyer sur (LISTE)."
    Public texte_IHM3 As String = "3- sélectionner un fichier dans la liste"
    Public texte_IHM4 As String = "4- les fichiers OZI générés sont rangés à la"
    Public texte_IHM5 As String = "racine mon appareil Windows ..."
    Public texte_IHM6 As String = "5- ERASE efface toute la mémoire du RBT2300"
    Public texte_IHM7 As String = "(30 sec environ)"
    Public texte_IHM8 As String = "6- SET programme la conf choisie :"
    Public texte_IHM9 As String = "(pas échant. mode, stop si plein/overwrite)"
    Public texte_prefer1 As String = "cliquez sur Dir..."
    Public texte_prefer2 As String = "sélectionnez un emplacement où"
    Public texte_prefer3 As String = "ranger les dumps."
    Public texte_prefer4 As String = "(ne pas changer le nom du fichier)"

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below bind to the ClassGPS events as soon as
    ''' the constructor assigns the instance.
    ''' </summary>
    Public WithEvents pGPS As ClassGPS

    ''' <summary>
    ''' pGPS_NewLOG102 raises this when the probe reply arrives, and traite_requestForDump in this
    ''' same form handles it. Confirmation and header writing therefore happen only once the file's
    ''' first fix is known.
    ''' </summary>
    Public Event RequestForDump()

    Public Sub New()
        InitializeComponent()
        pGPS = New ClassGPS
    End Sub

#Region "Evenements générés par la classe"
    ''' <summary>
    ''' A timeout turns the alert panels red in this form and in the NMEA form. The next RMC
    ''' sentence sets them back to green or yellow.
    ''' </summary>
    Private Sub pGPS_TimeoutOccurs() Handles pGPS.TimeoutOccurs
        PAN_Alerte.BackColor = Color.Red
        'MAJ panel dans form NMEA
        NMEA.Panel1.BackColor = Color.Red
        SB_GPS.Text = "Timeout : NMEA OFF ..."
    End Sub 'Pour évènement Timeout

#End Region

    Private Sub LST_Ports_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles LST_Ports.SelectedIndexChanged
        ' Uses the same space-separated "port format multi" layout that BtOuvrePref reads from
        ' line two of pref.txt, so the preferences form shows a line it can save.
        prefer.TextBox_COM.Text = LST_Ports.SelectedItem & " " & sortie_def & " " & multi_def
        BOU_Start.Enabled = True
    End Sub
#End Region

    ''' <summary>
    ''' BtOuvrePref runs before the system ports are listed. The port named in pref.txt therefore
    ''' becomes item 0 and is selected by default. With no item at all, setting SelectedIndex to 0
    ''' throws, and the application shows texte_err2 and exits.
    ''' </summary>
    Private Sub RBT2300_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim ports() As String = SerialPort.GetPortNames()
        BtOuvrePref()
        For i = 0 To ports.Length - 1
            LST_Ports.Items.Add(ports(i))
        Next
        Try
            LST_Ports.SelectedIndex = 0
        Catch ex As Exception
            MsgBox(texte_err2)
            Application.Exit()
        End Try
        prog_conf.Hide()
        Efface.Hide()
        dump.Hide()
        Label3.Hide()
        sortie.Hide()
        multi.Hide()
    End Sub

    Private Sub BOU_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BOU_Start.Click
        If LST_Ports.SelectedIndex > -1 Then
            ' The button caption is the open/closed state, so texte_bou_start and texte_bou_close,
            ' which may come from MMI.txt, must differ.
            If BOU_Start.Text = texte_bou_close Then
                StopGPS()
            Else
                LST_Ports.Hide()
                prog_conf.Show()
                Efface.Show()
                dump.Show()
                Label3.Show()
                sortie.Show()
                multi.Show()
                pourcentage.Show()
                ' The port settings must be in place before Start. The PROY108 sent right after
                ' asks for the configuration, whose LOG108 reply supplies nb_fichiers for the
                ' listing.
                pGPS.PortName = LST_Ports.SelectedItem.ToString
                pGPS.BaudRate = 57600
                pGPS.Timeout = 5000
                pGPS.Start()
                BOU_Start.Text = texte_bou_close
                SB_GPS.Text = ">>>>"
                pGPS.write(pGPS.trame_GPS("PROY108"))
            End If
        End If
    End Sub

    Private Sub StopGPS()
        pGPS.Stop()
        BOU_Start.Text = texte_bou_start
        LST_Ports.Show()
        prog_conf.Hide()
        Label3.Hide()
        pourcentage.Hide()
        Efface.Hide()
        dump.Hide()
        sortie.Hide()
        multi.Hide()
        LST_Ports.Enabled = True
        PAN_Alerte.BackColor = Color.White
        NMEA.Panel1.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' The start button is re-enabled only when the port is no longer running. An error during a
    ''' session leaves the CLOSE caption active.
    ''' </summary>
    Private Sub pGPS_ExeptionOccurs(ByVal wExeption As System.Exception) Handles pGPS.ExeptionOccurs
        If Not pGPS.IsRunning Then
            BOU_Start.Enabled = True
        End If
        MsgBox(wExeption.Message)
        SB_GPS.Text = "!> " & wExeption.Message
    End Sub

    ''' <summary>
    ''' Each reply adds a line "index_date,pointer,mode,trames", the comma layout Init_globaux
    ''' splits. The handler then requests the next index until index nb_fichiers - 1 has been
    ''' listed.
    ''' </summary>
    Private Sub pGPS_NewLOG101(ByVal wLOG101 As ClassGPS.LOG101) Handles pGPS.NewLOG101
        ' A file with zero trames is not listed, and no request for the next index is sent, so the
        ' listing stops there.
        If wLOG101.nb_trames = 0 Then Exit Sub
        ' Dumps turn this off because ListBox1_SelectedIndexChanged and pGPS_NewLOG102 send
        ' PROY101 to select a file. Those replies must not add list entries or restart the chain.
        If Not refresh_LOG101 Then Exit Sub
        Dim nb As Integer = ListBox1.Items.Count
        Dim pourcent As Int64
        ListBox1.Items.Add(nb & "_" & wLOG101.la_date & "," & wLOG101.le_pointeur & "," & wLOG101.le_mode & "," & wLOG101.nb_trames)
        If nb = nb_fichiers - 1 Then
            TextBox1.Text = texte_dump
            ' Example: pointer 3000000 and 10000 trames in mode 0 give 100 * (3000000 + 120000) =
            ' 312000000. That value divided by 8000000 is 39, so the label shows 61%.
            pourcent = 100 * (wLOG101.le_pointeur + wLOG101.nb_trames * (12 + wLOG101.le_mode * 4))
            pourcent = 100 - pourcent / 8000000
            pourcentage.Text = pourcent & "%"
        Else
            pGPS.write(pGPS.trame_GPS("PROY101," & nb + 1))
        End If
    End Sub

    ''' <summary>
    ''' Handles each block of fixes read by PROY102. The first reply after a selection is the probe;
    ''' later replies are written in the chosen format, after which the handler requests the next
    ''' packet, the next file of the group or finishes the output.
    ''' </summary>
    Private Sub pGPS_NewLOG102(ByVal wLOG102 As ClassGPS.LOG102) Handles pGPS.NewLOG102
        If wLOG102.nb_fix <> 0 Then
            Dim altitude, altitude_pieds, commande, date_OZI As String
            Dim index_suivant As Integer
            Dim trame_GGA, trame_RMC As String
            Dim idx As Integer
            Dim latitude, longitude As String
            Dim numero As Integer
            Dim ligne_liste, ligne, vitesse, heures, minutes, secondes, lat_dms, lon_dms As String
            Dim noeuds As Single
            ' Probe branch: shows the date and first fix time, then clears the flag so that the
            ' following replies are written.
            If dater_fichier Then
                TextBox1.Text = ma_date & " " & wLOG102.HeureFix(0)
                dater_fichier = False
                RaiseEvent RequestForDump()
            Else
                For idx = 0 To wLOG102.nb_fix - 1
                    longitude = wLOG102.Longitude(idx).ToString.Replace(",", ".")
                    latitude = wLOG102.Latitude(idx).ToString.Replace(",", ".")
                    ' Every format gets the altitude minus the grid value interpolated at this
                    ' fix, and the corrected value is stored back into the array.
                    wLOG102.Altitude(idx) = wLOG102.Altitude(idx) - geoide(wLOG102.Longitude(idx), wLOG102.Latitude(idx))
                    altitude = Format(wLOG102.Altitude(idx), "#####.0").Replace(",", ".")
                    vitesse = wLOG102.Vitesse(idx).ToString.Replace(",", ".")
                    If sortie.SelectedIndex = 0 Then
                        ' The parts are joined as text, not added. OZI_date 41000 and a quantieme
                        ' of 0.25 give "41000.25000".
                        date_OZI = OZI_date & Format(wLOG102.quantieme(idx), ".00000").Replace(",", ".")
                        ' The .plt header declares feet, so metres are multiplied by 3.28084.
                        altitude_pieds = Format(wLOG102.Altitude(idx) * 3.28084, "#####.0").Replace(",", ".")
                        ligne = latitude & ",   " & longitude & ",0,    " & altitude_pieds & ",   " & date_OZI & ",," & wLOG102.HeureFix(idx) & ",   " & vitesse
                        fichier_mem &= ligne
                        taille_fichier_mem += 1
                        ' The buffer is flushed after the 501st point. That line gets no vbCrLf
                        ' because WriteLine ends it; every other point is followed by one.
                        If taille_fichier_mem > 500 Then
                            EcrireDump(fichier_mem, nom_fichier & ".plt")
                            taille_fichier_mem = 0
                            fichier_mem = ""
                        Else
                            fichier_mem &= vbCrLf
                        End If
                    ElseIf sortie.SelectedIndex = 1 Then
                        ' GPX branch: one trkpt block per fix, followed by an extra blank line.
                        ' The time is date_GPX from Header_GPX plus HeureFix.
                        ligne = "<trkpt lat=""" & latitude & """ lon=""" & longitude & """>" & vbCrLf
                        ligne = ligne & "<ele>" & altitude & "</ele>" & vbCrLf
                        ligne = ligne & "<time>" & date_GPX & wLOG102.HeureFix(idx) & "Z</time>" & vbCrLf
                        ' km/h divided by 3.6 gives m/s: 36 km/h is written as 10.000.
                        vitesse = Format(wLOG102.Vitesse(idx) / 3.6, "####0.000").Replace(",", ".")
                        ligne = ligne & "<speed>" & vitesse & "</speed>" & vbCrLf
                        ligne &= "</trkpt>" & vbCrLf
                        fichier_mem = fichier_mem & ligne & vbCrLf
                        taille_fichier_mem += 1
                        If taille_fichier_mem > 500 Then
                            EcrireDump(fichier_mem, nom_fichier & ".gpx")
                            taille_fichier_mem = 0
                            fichier_mem = ""
                        End If
                    Else
                        ' NMEA branch: HeureFix is split on ":" into hh, mm and ss, which are
                        ' joined as hhmmss.000 for both sentences.
                        heures = wLOG102.HeureFix(idx).Split(":")(0)
                        minutes = wLOG102.HeureFix(idx).Split(":")(1)
                        secondes = wLOG102.HeureFix(idx).Split(":")(2)
                        lat_dms = lat2dms(wLOG102.Latitude(idx))
                        lon_dms = lon2dms(wLOG102.Longitude(idx))
                        ' km/h divided by 1.852 gives knots: 18.52 km/h becomes 10.
                        noeuds = wLOG102.Vitesse(idx) / 1.852
                        altitude = Format(wLOG102.Altitude(idx), "#0000.0").Replace(",", ".")
                        trame_GGA = "GPGGA," & heures & minutes & secondes & ".000," & lat_dms & lon_dms & "1,00,," & altitude & ",M,0.0,M,,0000"
                        trame_RMC = "GPRMC," & heures & minutes & secondes & ".000,A," & lat_dms & lon_dms & Format(noeuds, "###0.##").Replace(",", ".") & ",15.15," & date_NMEA & ",,,E"
                        ' trame_NMEA ends each sentence with its checksum and a line break, so the
                        ' buffer needs no separator between fixes.
                        ligne = "$" & trame_NMEA(trame_GGA) & "$" & trame_NMEA(trame_RMC)
                        fichier_mem &= ligne
                        taille_fichier_mem += 1
                        If taille_fichier_mem > 500 Then
                            EcrireDump(fichier_mem, nom_fichier & ".NMEA")
                            taille_fichier_mem = 0
                            fichier_mem = ""
                        End If
                    End If
                Next
                ' Example with 50 trames, paquet 20, mode 0: address_fin is base + 360. The first
                ' reply moves to base + 240 and asks for 20, leaving 10. The second moves to base
                ' + 480 and asks for 10. The third fails the test and ends the file, for 50 trames
                ' in all.
                If address_base < address_fin Then
                    address_base = address_base + paquet * (12 + le_mode * 4)
                    commande = "PROY102," & address_base & "," & le_mode
                    ' The last request is clipped to what remains, and nb_trames_rest drops to 0.
                    If nb_trames_rest > paquet Then
                        commande = commande & "," & paquet
                        nb_trames_rest = nb_trames_rest - paquet
                    Else
                        commande = commande & "," & nb_trames_rest
                        nb_trames_rest = 0
                    End If
                    pGPS.write(pGPS.trame_GPS(commande))
                    TextBox1.Text = ">>> " & fichier_suivant - 1 & "_" & nb_trames_tot - nb_trames_rest & " / " & nb_trames_tot
                Else
                    TextBox1.Text = "on est passé ici"
                    ' No file left in the group: the remaining buffer and any closing text are
                    ' written to the output, and listing updates are allowed again.
                    If fichier_suivant > fichier_fin_jour Then
                        TextBox1.Text = texte_fin_fichier & ma_date
                        refresh_LOG101 = True
                        If sortie.SelectedIndex = 0 Then
                            ' Drops the trailing vbCrLf, since WriteLine adds the last line break.
                            ' Empty when the last point flushed the buffer: nothing is left to write.
                            If fichier_mem <> "" Then
                                fichier_mem = fichier_mem.Substring(0, fichier_mem.Length - 2)
                                EcrireDump(fichier_mem, nom_fichier & ".plt")
                            End If
                        ElseIf sortie.SelectedIndex = 1 Then
                            EcrireDump(fichier_mem, nom_fichier & ".gpx")
                            EcrireDump("</trkseg>", nom_fichier & ".gpx")
                            EcrireDump("</trk>", nom_fichier & ".gpx")
                            EcrireDump("</gpx>", nom_fichier & ".gpx")
                        Else
                            EcrireDump(fichier_mem, nom_fichier & ".NMEA")
                        End If
                        ' With multi at index 2 or 3, the next list entry is selected
                        ' automatically. Its SelectedIndexChanged starts a new dump, which
                        ' dumpAuto lets through without the dialog.
                        If multi.SelectedIndex > 1 Then
                            dater_fichier = True
                            refresh_LOG101 = False
                            ' ma_date here belongs to the last file loaded by Init_globaux, so the
                            ' next selection follows the whole group.
                            index_suivant = CInt(ma_date.Split("_")(0) + 1)
                            If index_suivant <= ListBox1.Items.Count - 1 Then
                                ListBox1.SelectedIndex = index_suivant
                            Else
                                refresh_LOG101 = True
                                dumpAuto = False
                            End If
                        End If
                    Else
                        ' Next file of the same group: it is appended to the same output with no
                        ' new header. The group only holds files of the same mode, so paquet still
                        ' fits.
                        refresh_LOG101 = False
                        ligne_liste = ListBox1.Items(fichier_suivant)
                        Init_globaux(ligne_liste)
                        numero = CInt(ligne_liste.Split("_")(0))
                        pGPS.write(pGPS.trame_GPS("PROY101," & numero))
                        commandePROY102_init()
                        fichier_suivant += 1
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bilinear interpolation in the geoid grid. At longitude -0.5, the floor -1 wraps to column
    ''' 359 and its east neighbour to 0, with weight 0.5. At latitude 45.3, rows 134 and 135 are
    ''' used with weight 0.3. Any index outside the array throws, and the result is 0.
    ''' </summary>
    Public Function geoide(ByVal longi As Single, ByVal lati As Single) As Double
        Try
            Dim geo_sud, geo_nord As Double
            Dim ilat, ilat_nord As Short
            Dim ilon As Short = CShort(Math.Floor(longi))
            Dim ilon_est, lat_ent As Short
            Dim lon_ent As Short = ilon
            If ilon < 0 Then ilon += 360
            ilon_est = (ilon + 1) Mod 360
            ilat = CShort(Math.Floor(lati))
            lat_ent = ilat
            ilat += 89
            ilat_nord = ilat + 1
            ' At the northern edge both rows are 178, so only the longitude weight applies.
            If ilat_nord > 178 Then ilat_nord = 178
            geo_sud = geoid(ilon, ilat) + (geoid(ilon_est, ilat) - geoid(ilon, ilat)) * (longi - lon_ent)
            geo_nord = geoid(ilon, ilat_nord) + (geoid(ilon_est, ilat_nord) - geoid(ilon, ilat_nord)) * (longi - lon_ent)
            geoide = geo_sud + (geo_nord - geo_sud) * (lati - lat_ent)
        Catch ex As Exception
            geoide = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns dddmm.mmmm followed by the hemisphere, in the layout NMEA sentences use, with the
    ''' trailing comma ready for concatenation. Example: -2.25 gives 2 degrees and 15 minutes, so
    ''' "00215.0000,W,".
    ''' </summary>
    Public Function lon2dms(ByVal dec As Double) As String
        Dim hemi As String = ",E,"
        Dim texte As String
        Dim degres As Integer
        Try
            If dec < 0 Then hemi = ",W,"
            dec = Math.Abs(dec)
            degres = CInt(Math.Floor(dec))
            Dim minutes As Double = dec - degres
            minutes = 60 * minutes
            Dim valeur As Double = 100 * degres + minutes
            texte = Format(valeur, "00000.0000").Replace(",", ".")
        Catch ex As Exception
            ' If the conversion overflows, "0.0" plus the hemisphere is returned and the status
            ' box reports a corrupt file.
            texte = "0.0"
            TextBox1.Text = "overflow ds lon2dms ==> fichier corrompu"
            Return texte & hemi
        End Try
        Return texte & hemi
    End Function

    ''' <summary>
    ''' Same as lon2dms with four integer digits: 45.5 gives 45 degrees and 30 minutes, so
    ''' "4530.0000,N,".
    ''' </summary>
    Public Function lat2dms(ByVal dec As Double) As String
        Dim hemi As String = ",N,"
        Dim texte As String
        Dim degres As Integer
        Try
            If dec < 0 Then hemi = ",S,"
            dec = Math.Abs(dec)
            degres = CInt(Math.Floor(dec))
            Dim minutes As Double = dec - degres
            minutes = 60 * minutes
            Dim valeur As Double = 100 * degres + minutes
            texte = Format(valeur, "0000.0000").Replace(",", ".")
        Catch ex As Exception
            texte = "0.0"
            TextBox1.Text = "overflow ds lat2dms ==> fichier corrompu"
            Return texte & hemi
        End Try
        Return texte & hemi
    End Function

    ''' <summary>
    ''' Takes the yyyymmdd part after "_" and reorders it to ddmmyy for RMC sentences. Dropping the
    ''' century leaves yymmdd: annee is yy, resultat starts as dd, and mm then yy are appended.
    ''' </summary>
    Public Function conv_dateNMEA(ByVal fichier As String) As String
        Dim annee, resultat As String
        fichier = fichier.Split("_")(1)
        fichier = fichier.Substring(2)
        annee = fichier.Substring(0, 2)
        resultat = fichier.Substring(4)
        fichier = fichier.Substring(2)
        resultat = resultat & fichier.Substring(0, 2) & annee
        Return resultat
    End Function

    Private Sub pGPS_NewLOG108(ByVal wLOG108 As ClassGPS.LOG108) Handles pGPS.NewLOG108
        ' Applies the logger configuration on every fifth LOG108 only. Any change of mode, pas or
        ' Stop_Full resets the count, so a pending choice is not overwritten by the next few
        ' replies. The file count is always taken, for the listing that follows.
        nb_fichiers = wLOG108.nb_fichiers
        If raffraichir >= 4 Then
            Stop_Full.SelectedIndex = wLOG108.stopfull
            mode.SelectedIndex = wLOG108.le_mode
            pas.SelectedIndex = wLOG108.le_pas - 1
            raffraichir = 0
        Else
            raffraichir += 1
        End If
    End Sub

    ''' <summary>
    ''' Shows the receiver's geoid value beside the one computed from the loaded grid at the same
    ''' position.
    ''' </summary>
    Private Sub pGPS_NewInfoGGA(ByVal wInfoGGA As ClassGPS.InfoGGA) Handles pGPS.NewInfoGGA
        NMEA.Label_geoid.Text = wInfoGGA.Geoid
        NMEA.Label_geoid_calc.Text = Format(geoide(wInfoGGA.Longitude, wInfoGGA.Latitude), "####.0")
        NMEA.Label_NbSat.Text = CStr(wInfoGGA.NbSat)
        NMEA.Label_Altitude.Text = wInfoGGA.Altitude
    End Sub

    ''' <summary>
    ''' Each GSV sentence fills one row of four satellite labels, chosen by its sentence number.
    ''' Rows beyond the announced sentence count are reset, and each label is then coloured by
    ''' whether its satellite is in the fix.
    ''' </summary>
    Private Sub pGPS_NewInfoGSV(ByVal wInfoGSV As ClassGPS.InfoGSV) Handles pGPS.NewInfoGSV
        Dim barres(4) As String
        For s As Integer = 0 To 3
            barres(s) = ""
            If wInfoGSV.sig(s) <> "" Then
                ' One bar per two units of signal: a sig of "40" gives 20 bars. An empty sig gives
                ' none.
                For c As Integer = 1 To CInt(wInfoGSV.sig(s) / 2)
                    barres(s) = barres(s) & "|"
                Next
            End If
        Next
        If wInfoGSV.Numtrame = 1 Then
            NMEA.Label_S0.Text = Format(wInfoGSV.sat(0), "00") & " " & barres(0)
            NMEA.Label_S1.Text = Format(wInfoGSV.sat(1), "00") & " " & barres(1)
            NMEA.Label_S2.Text = Format(wInfoGSV.sat(2), "00") & " " & barres(2)
            NMEA.Label_S3.Text = Format(wInfoGSV.sat(3), "00") & " " & barres(3)
        End If
        If wInfoGSV.Numtrame = 2 Then
            NMEA.Label_S10.Text = Format(wInfoGSV.sat(0), "00") & " " & barres(0)
            NMEA.Label_S11.Text = Format(wInfoGSV.sat(1), "00") & " " & barres(1)
            NMEA.Label_S12.Text = Format(wInfoGSV.sat(2), "00") & " " & barres(2)
            NMEA.Label_S13.Text = Format(wInfoGSV.sat(3), "00") & " " & barres(3)
        End If
        If wInfoGSV.Numtrame = 3 Then
            NMEA.Label_S20.Text = Format(wInfoGSV.sat(0), "00") & " " & barres(0)
            NMEA.Label_S21.Text = Format(wInfoGSV.sat(1), "00") & " " & barres(1)
            NMEA.Label_S22.Text = Format(wInfoGSV.sat(2), "00") & " " & barres(2)
            NMEA.Label_S23.Text = Format(wInfoGSV.sat(3), "00") & " " & barres(3)
        End If
        ' When fewer GSV sentences are announced, the rows they would fill get the
        ' designer's empty row "--".
        Select Case wInfoGSV.Nbtrame
            Case 1
                NMEA.Label_S10.Text = "--"
                NMEA.Label_S11.Text = "--"
                NMEA.Label_S12.Text = "--"
                NMEA.Label_S13.Text = "--"
                NMEA.Label_S20.Text = "--"
                NMEA.Label_S21.Text = "--"
                NMEA.Label_S22.Text = "--"
                NMEA.Label_S23.Text = "--"
            Case 2
                NMEA.Label_S20.Text = "--"
                NMEA.Label_S21.Text = "--"
                NMEA.Label_S22.Text = "--"
                NMEA.Label_S23.Text = "--"
        End Select
        ' The first two characters of each label are its formatted ID or "--". Blue marks an ID
        ' found in liste_sat_fix. "00" is excluded because empty GSA slots also add "00" to that
        ' list.
        If contient(liste_sat_fix, NMEA.Label_S0.Text.Substring(0, 2)) And Not (NMEA.Label_S0.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S0.ForeColor = Color.Blue
        Else
            NMEA.Label_S0.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S1.Text.Substring(0, 2)) And Not (NMEA.Label_S1.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S1.ForeColor = Color.Blue
        Else
            NMEA.Label_S1.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S2.Text.Substring(0, 2)) And Not (NMEA.Label_S2.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S2.ForeColor = Color.Blue
        Else
            NMEA.Label_S2.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S3.Text.Substring(0, 2)) And Not (NMEA.Label_S3.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S3.ForeColor = Color.Blue
        Else
            NMEA.Label_S3.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S10.Text.Substring(0, 2)) And Not (NMEA.Label_S10.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S10.ForeColor = Color.Blue
        Else
            NMEA.Label_S10.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S11.Text.Substring(0, 2)) And Not (NMEA.Label_S11.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S11.ForeColor = Color.Blue
        Else
            NMEA.Label_S11.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S12.Text.Substring(0, 2)) And Not (NMEA.Label_S12.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S12.ForeColor = Color.Blue
        Else
            NMEA.Label_S12.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S13.Text.Substring(0, 2)) And Not (NMEA.Label_S13.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S13.ForeColor = Color.Blue
        Else
            NMEA.Label_S13.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S20.Text.Substring(0, 2)) And Not (NMEA.Label_S20.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S20.ForeColor = Color.Blue
        Else
            NMEA.Label_S20.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S21.Text.Substring(0, 2)) And Not (NMEA.Label_S21.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S21.ForeColor = Color.Blue
        Else
            NMEA.Label_S21.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S22.Text.Substring(0, 2)) And Not (NMEA.Label_S22.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S22.ForeColor = Color.Blue
        Else
            NMEA.Label_S22.ForeColor = Color.Gray
        End If
        If contient(liste_sat_fix, NMEA.Label_S23.Text.Substring(0, 2)) And Not (NMEA.Label_S23.Text.Substring(0, 2) = "00") Then
            NMEA.Label_S23.ForeColor = Color.Blue
        Else
            NMEA.Label_S23.ForeColor = Color.Gray
        End If
    End Sub

    ''' <summary>
    ''' Looks for courte among the two-digit IDs of longue, so that digits read across two IDs
    ''' match nothing. It returns False when courte is longer than longue, since the loop does not
    ''' run.
    ''' </summary>
    Public Function contient(ByVal longue As String, ByVal courte As String) As Boolean
        ' Only even offsets are compared. In "051217", "12" matches at offset 2, while "51", which
        ' spans two IDs, would sit at offset 1 and is never tested.
        For i As Integer = 0 To longue.Length - courte.Length Step 2
            If longue.Substring(i, courte.Length) = courte Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Twelve satellite slots are each formatted to two digits, giving the 24-character list that
    ''' contient scans in steps of 2.
    ''' </summary>
    Private Sub pGPS_NewInfoGSA(ByVal wInfoGSA As ClassGPS.InfoGSA) Handles pGPS.NewInfoGSA
        NMEA.Label_PDOP.Text = wInfoGSA.PDOP
        NMEA.Label_HDOP.Text = wInfoGSA.HDOP
        NMEA.Label_VDOP.Text = wInfoGSA.VDOP
        liste_sat_fix = ""
        For i As Integer = 0 To 11
            liste_sat_fix &= Format(wInfoGSA.sat(i), "00")
        Next
    End Sub

    Private Sub pGPS_NewInfoRMC(ByVal wInfo As ClassGPS.InfoRMC) Handles pGPS.NewInfoRMC
        ' The fractional seconds of HeureFix are dropped for the status bar. Status "A" shows
        ' green; any other status shows yellow.
        SB_GPS.Text = Format(wInfo.Latitude, "####.000") & "; " & Format(wInfo.Longitude, "####.000") & "; " & Format(wInfo.Vitesse, "###0.0") & " km/h ; " & wInfo.HeureFix.Split(".")(0)
        If wInfo.Alerte = "A" Then
            PAN_Alerte.BackColor = Color.Chartreuse
            NMEA.Panel1.BackColor = Color.Chartreuse
        Else
            PAN_Alerte.BackColor = Color.Yellow
            NMEA.Panel1.BackColor = Color.Yellow
        End If
    End Sub

#Region "clicks boutons , saisie commandes"

    Private Sub muet_Click(ByVal sender As System.Object, _
       ByVal e As System.EventArgs)
        pGPS.write(pGPS.trame_GPS("PROY103,1,0"))
    End Sub

    Private Sub dump_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles dump.Click
        ' Starts a new listing: the configuration request refreshes nb_fichiers, the list is
        ' cleared and the chain begins at index 0.
        TextBox1.Text = texte_listing_directory
        dumpAuto = False
        ' A fresh listing: list updates on again (a click or a Cancel may have left them off).
        refresh_LOG101 = True
        pGPS.write(pGPS.trame_GPS("PROY108,"))
        ListBox1.Items.Clear()
        pGPS.write(pGPS.trame_GPS("PROY101,0"))
    End Sub

    ''' <summary>
    ''' Opens the file in append mode on each call and closes it after one WriteLine, so every call
    ''' adds exactly one line break after texte.
    ''' </summary>
    Public Sub EcrireDump(ByVal texte As String, Optional ByVal Fichier As String = "dump.txt")
        '----------------------------------------------------------------------------
        'Cette procedure permet d'écrire une ligne dans le fichier OZI
        '----------------------------------------------------------------------------
        ' Creation du fichier s'il n'exist pas déjà
        Dim objWriter As New System.IO.StreamWriter(dump_path + "\" + Fichier, True)
        ' Ecriture dans le fichier
        Try
            objWriter.WriteLine(texte)
            objWriter.Close()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Opens with append set to False, so the first header line truncates or creates the file.
    ''' Every header routine calls this first.
    ''' </summary>
    Public Sub EcrireNewDump(ByVal texte As String, Optional ByVal Fichier As String = "dump.txt")
        '----------------------------------------------------------------------------
        'Cette procedure permet de créer un fichier vide en écrasant une version préexistante
        '----------------------------------------------------------------------------
        ' Creation du fichier s'il n'exist pas déjà
        Dim objWriter As New System.IO.StreamWriter(dump_path + "\" + Fichier, False)
        ' Ecriture dans le fichier
        Try
            objWriter.WriteLine(texte)
            objWriter.Close()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Selecting a listed file loads its fields and, for multi at index 1 or 3, extends the group
    ''' over the following files. It then selects the file on the logger and sends the one-trame
    ''' probe whose reply raises RequestForDump.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        refresh_LOG101 = False
        ' While the status still shows texte_init, the list holds only help lines, so a click
        ' shows texte_err1 instead of parsing them.
        Select Case TextBox1.Text
            Case texte_init
                MsgBox(texte_err1)
            Case Else
                Dim Infolignefichier As String
                Infolignefichier = ListBox1.SelectedItem
                Init_globaux(Infolignefichier)
                ' The full "index_date" text becomes the output base name. It stays unchanged
                ' while the later files of a group are appended.
                nom_fichier = ma_date

                'REM calcul du nombre de fichiers à journées consécutives
                'en fonction du mode
                fichier_suivant = ListBox1.SelectedIndex + 1
                fichier_fin_jour = ListBox1.SelectedIndex
                If multi.SelectedIndex = 1 Or multi.SelectedIndex = 3 Then
                    Dim Infolignefichier2, date_suivante As String
                    Dim mode_suivant As Integer
                    For index_fichier As Integer = fichier_suivant To ListBox1.Items.Count - 1
                        Infolignefichier2 = ListBox1.Items(index_fichier)
                        mode_suivant = Convert.ToInt16(Infolignefichier2.Split(",")(2))
                        date_suivante = Infolignefichier2.Split(",")(0)
                        ' The group ends at the first entry with another mode or another date.
                        If mode_suivant <> le_mode Then Exit For
                        If ma_date.Split("_")(1) = date_suivante.Split("_")(1) Then
                            fichier_fin_jour += 1
                        Else
                            Exit For
                        End If
                    Next index_fichier
                End If

                Infolignefichier = Infolignefichier.Split("_")(0)
                pGPS.write(pGPS.trame_GPS("PROY101," & Infolignefichier))

                'lecture en boucle via la commande PROY102: 
                Dim message_102 As String = "PROY102," & address_base & "," & le_mode & ",1"
                dater_fichier = True
                pGPS.write(pGPS.trame_GPS(message_102))
                ' paquet is needed only later, by commandePROY102_init once RequestForDump is
                ' handled, so setting it after the probe is sent is in time.
                Select Case le_mode
                    Case 0
                        paquet = 20
                    Case 1
                        paquet = 15
                    Case Else
                        paquet = 12
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Asks for confirmation unless an automatic multi-file dump is running. It then empties the
    ''' buffer, writes the header for the chosen format and sends the first packet request.
    ''' </summary>
    Public Sub traite_requestForDump() Handles Me.RequestForDump
        Dim retour As Boolean
        Dim lignefichier As String = ListBox1.SelectedItem
        retour = False
        If dumpAuto = False Then
            If MsgBox(texte_dump_fichier & dump_path & vbCrLf & lignefichier, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                retour = True
            Else
                ' On Cancel, refresh_LOG101 stays False; LISTE turns it on again.
                dumpAuto = False
                Exit Sub
            End If
            ' Only multi indices 2 and 3 skip the dialog for the files selected automatically
            ' after this one.
            If multi.SelectedIndex > 1 Then
                dumpAuto = True
            Else
                dumpAuto = False
            End If
        Else
            retour = True
        End If

        If retour = True Then
            'passer d'un fichier à un autre dans la liste
            fichier_mem = ""
            taille_fichier_mem = 0
            If sortie.SelectedIndex = 0 Then
                Header_OZI(nom_fichier)
            ElseIf sortie.SelectedIndex = 1 Then
                Header_GPX(nom_fichier)
            Else
                date_NMEA = conv_dateNMEA(nom_fichier)
                Header_NMEA(nom_fichier)
            End If
            commandePROY102_init()
        End If
    End Sub

    ''' <summary>
    ''' Splits a list line on commas: field 0 is "index_date", then address, mode and trame count.
    ''' It sets the fields that the header and packet requests read.
    ''' </summary>
    Public Sub Init_globaux(ByVal texte As String)
        address_base = Convert.ToInt64(texte.Split(",")(1))
        le_mode = Convert.ToInt16(texte.Split(",")(2))
        nb_trames = Convert.ToInt64(texte.Split(",")(3))
        ma_date = texte.Split(",")(0)
    End Sub

    ''' <summary>
    ''' The first request asks for at most paquet trames. nb_trames_rest and address_fin are set as
    ''' if a full packet had been read. With 50 trames and paquet 20 in mode 0: request 20, 30 left,
    ''' address_fin is base + 360.
    ''' </summary>
    Public Sub commandePROY102_init()
        Dim commande_102 As String
        commande_102 = "PROY102," & address_base & "," & le_mode
        If nb_trames > paquet Then
            commande_102 &= "," & paquet
        Else
            commande_102 &= "," & nb_trames
        End If
        nb_trames_tot = nb_trames
        nb_trames_rest = nb_trames - paquet 'pour afficher le compteur d'avancement
        address_fin = address_base + nb_trames_rest * (12 + 4 * le_mode)
        pGPS.write(pGPS.trame_GPS(commande_102))
        TextBox1.Text = ">>> " & nb_trames_tot - nb_trames_rest & " / " & nb_trames_tot
    End Sub

    ''' <summary>
    ''' Truncates the .plt file with its first line, then appends the rest of the header. OZI_date
    ''' comes from the date part of ma_date, so Init_globaux must have run first.
    ''' </summary>
    Public Sub Header_OZI(ByVal nom_fichier As String)
        EcrireNewDump("OziExplorer Track Point File Version 2.1", nom_fichier & ".plt")
        EcrireDump("WGS 84", nom_fichier & ".plt")
        EcrireDump("Altitude is in Feet", nom_fichier & ".plt")
        EcrireDump("Reserved 3", nom_fichier & ".plt")
        EcrireDump("0,2,255,Compliments_Torvito,0,0,2,8421376", nom_fichier & ".plt")
        EcrireDump("0", nom_fichier & ".plt")
        OZI_date = OZIDate(ma_date.Split("_")(1))
    End Sub

    Public Sub Header_NMEA(ByVal nom_fichier As String)
        ' Creates or truncates the .nmea file, with a single line holding one space.
        EcrireNewDump(" ", nom_fichier & ".NMEA")
    End Sub

    ''' <summary>
    ''' Turns the yyyymmdd part of the name into "yyyy-mm-ddT", the prefix each trkpt time uses. It
    ''' opens gpx, trk and trkseg, which the end branch of pGPS_NewLOG102 closes.
    ''' </summary>
    Public Sub Header_GPX(ByVal nom_fichier As String)
        date_GPX = nom_fichier.Split("_")(1)
        Dim annee As String = date_GPX.Substring(0, 4)
        Dim jour As String = date_GPX.Substring(6, 2)
        Dim mois As String = date_GPX.Substring(4, 2)
        date_GPX = annee & "-" & mois & "-" & jour & "T"
        EcrireNewDump("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>", nom_fichier & ".gpx")
        EcrireDump("<gpx", nom_fichier & ".gpx")
        EcrireDump("version= " & Chr(34) & "1.0" & Chr(34), nom_fichier & ".gpx")
        EcrireDump("creator=" & Chr(34) & "torvito" & Chr(34), nom_fichier & ".gpx")
        EcrireDump("xmlns:xsi=" & Chr(34) & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34), nom_fichier & ".gpx")
        EcrireDump("xmlns=" & Chr(34) & "http://www.topografix.com/GPX/1/0" & Chr(34), nom_fichier & ".gpx")
        EcrireDump("xsi:schemaLocation=" & Chr(34) & "http://www.topografix.com/GPX/1/0 http://www.topografix.com/GPX/1/0/gpx.xsd" & Chr(34) & ">", nom_fichier & ".gpx")
        EcrireDump("<time>" & date_GPX & "00:00:00Z</time>", nom_fichier & ".gpx")
        EcrireDump("<trk>", nom_fichier & ".gpx")
        EcrireDump("<trkseg>", nom_fichier & ".gpx")
    End Sub

    Private Sub Efface_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Efface.Click
        If MsgBox(texte_effacer, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            ' The label is set to 100% as soon as the erase is sent.
            pourcentage.Text = "100%"
            pGPS.write(pGPS.trame_GPS("PROY109,-1"))
            TextBox1.Text = texte_effacement
        End If
    End Sub

    Private Sub prog_conf_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles prog_conf.Click
        If MsgBox(texte_programmer, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Dim message_104 As String
            ' pas is shown from le_pas - 1 in pGPS_NewLOG108, so index + 1 sends the same scale
            ' back. The mode is sent as the first character of its list text.
            Dim la_vitesse As Integer = pas.SelectedIndex + 1

            message_104 = "PROY104,0" & "," & la_vitesse & "," & mode.SelectedItem.ToString.Chars(0) & "," & Stop_Full.SelectedIndex
            pGPS.write(pGPS.trame_GPS(message_104))
            ' Resetting the count keeps the next LOG108 replies from overwriting the lists just
            ' sent.
            raffraichir = 0
            TextBox1.Text = texte_progr
        End If
    End Sub

    Private Sub mode_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles mode.SelectedIndexChanged
        ' Any user change defers the refresh from LOG108 replies, so a choice not yet sent is
        ' kept.
        raffraichir = 0
    End Sub

    Private Sub pas_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles pas.SelectedIndexChanged
        raffraichir = 0
    End Sub

    Private Sub Stop_Full_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Stop_Full.SelectedIndexChanged
        raffraichir = 0
    End Sub


    Function JulianDate(ByVal datDate As String) As Double
        Dim I, M, Q, T, iDay, iYear, iMonth
        iDay = CInt(datDate.Substring(6, 2))
        iMonth = CInt(datDate.Substring(4, 2))
        iYear = CInt(datDate.Substring(0, 4))

        I = 1
        If iYear <= 1585 Then I = 0
        T = -1 * Int(7 * (Int((iMonth + 9) / 12) + iYear) / 4)
        M = 1
        If (iMonth - 9) < 0 Then M = -1
        Q = iMonth - 9
        If Q < 0 Then Q = -Q
        Q = Int(iYear + M * Int(Q / 7))
        Q = -1 * Int((Int(Q / 100) + 1) * 3 / 4)
        T = T + Int((275 * iMonth) / 9) + iDay
        T = T + (I * Q)
        T = T + 1721027 + 2 * I + 367 * iYear
        If iDay = 0 And iMonth = 0 And iYear = 0 Then MsgBox("Please enter a meaningful date!") : Exit Function
        JulianDate = T
    End Function

    Function OZIDate(ByVal datDate As String) As Double
        ' Subtracts 2415019 from the day number, so Julian day 2415020 gives 1.
        OZIDate = JulianDate(datDate) - 2.415019 * 10 ^ 6
    End Function

    Function trame_NMEA(ByVal Valeur As String) As String
        ' Appends "*", the checksum from pGPS padded with a leading zero to two characters, and a
        ' line break.
        Return Valeur & "*" & pGPS.Checksum(Valeur).PadLeft(2, "0") & vbNewLine
    End Function

    Private Sub PAN_Alerte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PAN_Alerte.Click
        NMEA.ShowDialog()
    End Sub

    Private Sub prefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles prefs.Click
        prefer.ShowDialog()
    End Sub
#End Region

    ''' <summary>
    ''' Reads three files from the executable's folder, each in its own Try, so a missing file
    ''' affects only its own part. geoid.pbm fills the grid, MMI.txt the interface texts and
    ''' pref.txt the output folder, port, format and multi setting.
    ''' </summary>
    Private Sub BtOuvrePref()
        Dim chemin As String = Path.GetDirectoryName(Application.ExecutablePath)
        Dim ligne, ligne2 As String
        Dim fs As FileStream = Nothing
        Dim x, y As Integer
        Dim sr_pref, sr_MMI As StreamReader
        Dim br As BinaryReader = Nothing
        Try
            fs = New FileStream(chemin & "\geoid.pbm", FileMode.Open, FileAccess.Read)
            br = New BinaryReader(fs)
            ' Skips a 15-byte header, then reads 179 rows of 360 bytes. The first row read goes to
            ' row 178 and the last to row 0.
            For x = 0 To 14
                br.ReadByte()
            Next
            For y = 178 To 0 Step -1
                For x = 0 To 359
                    ' Each stored byte minus 110 becomes the grid value.
                    geoid(x, y) = br.ReadByte() - 110
                Next
            Next
        Catch ex As Exception
            MsgBox("no geoid.pbm file")
            ' Without the grid file, every correction is 0, so altitudes are written as the logger
            ' gives them.
            For x = 0 To 359
                For y = 178 To 0 Step -1
                    geoid(x, y) = 0
                Next
            Next
        Finally
            If br IsNot Nothing Then
                br.Close()
                fs.Close()
            End If
        End Try

        sr_MMI = Nothing
        Try
            sr_MMI = New StreamReader(chemin & "\MMI.txt")
            ligne = sr_MMI.ReadLine()
            ' MMI.txt supplies 31 lines in the fixed order below. An empty first line leaves every
            ' default in place.
            If ligne <> "" Then
                texte_init = ligne
                texte_bou_start = sr_MMI.ReadLine()
                texte_bou_close = sr_MMI.ReadLine()
                texte_bou_dump = sr_MMI.ReadLine()
                texte_bou_efface = sr_MMI.ReadLine()
                texte_bou_prog = sr_MMI.ReadLine()
                texte_err1 = sr_MMI.ReadLine()
                texte_err2 = sr_MMI.ReadLine()
                texte_dump = sr_MMI.ReadLine()
                texte_fin_fichier = sr_MMI.ReadLine()
                texte_listing_directory = sr_MMI.ReadLine()
                texte_dump_fichier = sr_MMI.ReadLine()
                texte_effacer = sr_MMI.ReadLine()
                texte_effacement = sr_MMI.ReadLine()
                texte_programmer = sr_MMI.ReadLine()
                texte_progr = sr_MMI.ReadLine()
                texte_pas_fichier = sr_MMI.ReadLine()
                texte_label3 = sr_MMI.ReadLine()
                texte_IHM1 = sr_MMI.ReadLine()
                texte_IHM2 = sr_MMI.ReadLine()
                texte_IHM3 = sr_MMI.ReadLine()
                texte_IHM4 = sr_MMI.ReadLine()
                texte_IHM5 = sr_MMI.ReadLine()
                texte_IHM6 = sr_MMI.ReadLine()
                texte_IHM7 = sr_MMI.ReadLine()
                texte_IHM8 = sr_MMI.ReadLine()
                texte_IHM9 = sr_MMI.ReadLine()
                texte_prefer1 = sr_MMI.ReadLine()
                texte_prefer2 = sr_MMI.ReadLine()
                texte_prefer3 = sr_MMI.ReadLine()
                texte_prefer4 = sr_MMI.ReadLine()
                TextBox1.Text = texte_init
                Label3.Text = texte_label3
                prefer.Label1.Text = texte_prefer1 & vbCrLf & texte_prefer2 & vbCrLf & texte_prefer3 & vbCrLf & vbCrLf & texte_prefer4
                BOU_Start.Text = texte_bou_start
                dump.Text = texte_bou_dump
                Efface.Text = texte_bou_efface
                prog_conf.Text = texte_bou_prog
                ' Until LISTE is pressed, the list shows the translated help lines; see the
                ' texte_init check in ListBox1_SelectedIndexChanged.
                ListBox1.Items.Clear()
                ListBox1.Items.Add(texte_IHM1)
                ListBox1.Items.Add(texte_IHM2)
                ListBox1.Items.Add(texte_IHM3)
                ListBox1.Items.Add(texte_IHM4)
                ListBox1.Items.Add(texte_IHM5)
                ListBox1.Items.Add(texte_IHM6)
                ListBox1.Items.Add(texte_IHM7)
                ListBox1.Items.Add(texte_IHM8)
                ListBox1.Items.Add(texte_IHM9)
            End If
        Catch ex As Exception
        Finally
            If sr_MMI IsNot Nothing Then
                sr_MMI.Close()
            End If
        End Try

        sr_pref = Nothing
        Try
            sr_pref = New StreamReader(chemin & "\pref.txt")
            ' Line one holds the dump folder. Line two holds "PORT FORMAT MULTI", separated by
            ' spaces.
            ligne = sr_pref.ReadLine()
            ligne2 = sr_pref.ReadLine()
            ' An empty first line falls back to the executable's folder and "COM4 OZI X24".
            If ligne = "" Then
                ligne = chemin
                ligne2 = "COM4 OZI X24"
                prefer.TextBox_COM.Text = ligne2
            End If
            dump_path = ligne
            If ligne2 <> "" Then
                ' Adds the preferred port ahead of the system ports listed by RBT2300_Load, so it
                ' becomes item 0.
                LST_Ports.Items.Add(ligne2.Split(" ")(0))
            End If
            prefer.TextBox_COM.Text = ligne2
            Try
                ' NMEA maps to index 2 and GPX to 1; any other word maps to OZI at 0. If the word
                ' is missing, only sortie_def is set, and the list selection stays as it was.
                Dim format_sortie As String = ligne2.Split(" ")(1)
                If format_sortie = "NMEA" Then
                    sortie_def = "NMEA"
                    sortie.SelectedIndex = 2
                ElseIf format_sortie = "GPX" Then
                    sortie_def = "GPX"
                    sortie.SelectedIndex = 1
                Else
                    sortie_def = "OZI"
                    sortie.SelectedIndex = 0
                End If
            Catch ex As Exception
                sortie_def = "OZI"
            End Try
            Try
                ' "1", "24" and "X" map to indices 0, 1 and 2; anything else maps to X24 at 3.
                ' Indices 1 and 3 group same-day files, and 2 and 3 chain to the next file.
                Dim multi_pref As String = ligne2.Split(" ")(2)
                If multi_pref = "1" Then
                    multi_def = "1"
                    multi.SelectedIndex = 0
                ElseIf multi_pref = "24" Then
                    multi_def = "24"
                    multi.SelectedIndex = 1
                ElseIf multi_pref = "X" Then
                    multi_def = "X"
                    multi.SelectedIndex = 2
                Else
                    multi_def = "X24"
                    multi.SelectedIndex = 3
                End If
            Catch ex As Exception
                multi_def = "X24"
            End Try
        Catch ex As Exception
            ' Without pref.txt, output goes to the executable's folder.
            MsgBox(texte_pas_fichier)
            dump_path = chemin
        Finally
            If sr_pref IsNot Nothing Then
                sr_pref.Close()
            End If
        End Try
    End Sub

End Class
