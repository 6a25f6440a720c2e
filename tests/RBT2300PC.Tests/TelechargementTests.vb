Imports System.Globalization

''' <summary>
''' Downloads after OPEN and LISTE, checked against the stand-in's example track: every fix once,
''' in order, across packets, with its time, position, altitude less the geoid and speed.
''' </summary>
Public Class TelechargementTests

    Private Shared ReadOnly inv As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Set by Telecharger, so that Hauteur can call the program's geoide after the test body has
    ''' run.
    ''' </summary>
    Private Shared programme As Form1

    ''' <summary>The example track's files: their fixes as (time, lat, lon, alt, speed).</summary>
    Private Shared Function Piste() As List(Of List(Of String()))
        Dim fichiers As New List(Of List(Of String()))
        For Each ligne In File.ReadAllLines(Simulateur.Exemple)
            ' Lines are split on single spaces only; a line whose first word is neither file nor
            ' fix is passed over, and each fix needs a file line before it.
            Dim c = ligne.Split(" "c)
            If c(0) = "file" Then fichiers.Add(New List(Of String()))
            ' Skip(1) drops the keyword, so each fix holds time, lat, lon, alt, speed and status
            ' at indexes 0 to 5.
            If c(0) = "fix" Then fichiers.Last().Add(c.Skip(1).ToArray())
        Next
        Return fichiers
    End Function

    Private Shared Function N(ByVal texte As String) As Double
        Return Double.Parse(texte, inv)
    End Function

    ''' <summary>Empties the dump folder (made first if need be).</summary>
    Private Shared Sub Vider()
        Directory.CreateDirectory(Dumps)
        For Each vieux In Directory.GetFiles(Dumps)
            File.Delete(vieux)
        Next
    End Sub

    ''' <summary>OPEN, LISTE, a click on file index, OK: the lines of each file written.</summary>
    Private Shared Function Telecharger(ByVal options As String, ByVal index As Integer, ByVal fin As String, ParamArray ByVal noms As String()) As List(Of String())
        Vider()
        Dim lignes As New List(Of String())
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = LiaisonTests.Ouvrir(rbt, options)
                    programme = f
                    LiaisonTests.Lister(f, 3)
                    f.ListBox1.SelectedIndex = index
                    ' Selecting an item starts the download after a confirmation box, which Sur
                    ' answers OK; the status text naming the last file marks the end.
                    Assert.True(Attendre(Function() f.TextBox1.Text = f.texte_fin_fichier & fin), f.TextBox1.Text)
                    ' There is one box per download: in X mode the following file must start
                    ' without a second one.
                    Assert.Single(Boites)
                End Sub)
        End Using
        ' Vider emptied the folder first, so exactly the named outputs must be there.
        Assert.Equal(noms.Length, Directory.GetFiles(Dumps).Length)
        For Each nom In noms
            lignes.Add(File.ReadAllLines(Path.Combine(Dumps, nom)))
        Next
        Return lignes
    End Function

    ''' <summary>Altitude less the geoid, as logged (a single) at the logged position.</summary>
    Private Shared Function Hauteur(ByVal fix As String(), ByVal mode As Integer) As Double
        ' Mode-0 records carry no altitude, so the height is 0 less the geoid; CSng brings the
        ' inputs to single precision, as the logged records hold them.
        Dim alt = If(mode = 0, 0, CSng(N(fix(3))))
        ' geoide takes longitude, then latitude.
        Return alt - programme.geoide(CSng(N(fix(2))), CSng(N(fix(1))))
    End Function

    <Fact>
    Public Sub En_plt_sur_plusieurs_paquets()
        ' File 0 has 14 mode-2 records of 20 bytes, 280 bytes in all; the stub rejects more than
        ' 255 bytes per LOG102, so at least two packets are needed.
        Dim plt = Telecharger("OZI 1", 0, "0_20261214", "0_20261214.plt")(0)
        Dim fixes = Piste()(0)
        Assert.Equal({"OziExplorer Track Point File Version 2.1", "WGS 84", "Altitude is in Feet", "Reserved 3"}, plt.Take(4))
        ' Six header lines come first, then one line per fix, in order.
        Assert.Equal(6 + fixes.Count, plt.Length)
        For i = 0 To fixes.Count - 1
            Dim c = plt(6 + i).Split(","c).Select(Function(x) x.Trim()).ToArray()
            Dim t = TimeSpan.Parse(fixes(i)(0))
            Assert.Equal(N(fixes(i)(1)), N(c(0)), 0.00001)
            Assert.Equal(N(fixes(i)(2)), N(c(1)), 0.00001)
            Assert.Equal("0", c(2))
            ' The altitude is in feet: metres less the geoid, times 3.28084.
            Assert.Equal(Hauteur(fixes(i), 2) * 3.28084, N(c(3)), 0.06)
            ' The file's day plus the fix time, as an OLE date.
            Assert.Equal(New Date(2026, 12, 14).Add(t).ToOADate(), N(c(4)), 0.00001)
            Assert.Equal(fixes(i)(0), c(6))
            Assert.Equal(N(fixes(i)(4)), N(c(7)), 0.0001)
        Next
    End Sub

    <Fact>
    Public Sub En_plt_un_501e_point_en_fin_de_fichier_finit_le_fichier()
        Vider()
        ' 501 mode-0 fixes of 12 bytes each make 6012 bytes, at one-second steps: i = 500 gives
        ' 00:08:20.
        Dim piste = "file 20261216 0" & vbLf & String.Concat(Enumerable.Range(0, 501).Select(Function(i) "fix 00:" & (i \ 60).ToString("00") & ":" & (i Mod 60).ToString("00") & " 48.8 2.3 0 0 A" & vbLf))
        Using rbt As New Simulateur(piste)
            Sur(Sub()
                    Dim f = LiaisonTests.Ouvrir(rbt, "OZI 1")
                    LiaisonTests.Lister(f, 1)
                    f.ListBox1.SelectedIndex = 0
                    ' The longer wait allows for the many packets this file needs.
                    Assert.True(Attendre(Function() f.TextBox1.Text = f.texte_fin_fichier & "0_20261216", 30000), f.TextBox1.Text)
                End Sub)
        End Using
        Dim plt = File.ReadAllLines(Path.Combine(Dumps, "0_20261216.plt"))
        Assert.Equal(6 + 501, plt.Length)
        ' The last point, fix 500, must be written before the file is closed.
        Assert.EndsWith(",00:08:20,   0", plt.Last())
    End Sub

    <Fact>
    Public Sub En_gpx_sur_plusieurs_paquets()
        Dim gpx = String.Join(vbLf, Telecharger("GPX 1", 0, "0_20261214", "0_20261214.gpx")(0))
        Dim fixes = Piste()(0)
        Assert.StartsWith("<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<gpx", gpx)
        Assert.EndsWith("</trkseg>" & vbLf & "</trk>" & vbLf & "</gpx>", gpx)
        Dim doc = Xml.Linq.XDocument.Parse(gpx)
        Dim ns = doc.Root.Name.Namespace
        Dim points = doc.Descendants(ns + "trkpt").ToList()
        Assert.Equal(fixes.Count, points.Count)
        For i = 0 To fixes.Count - 1
            Assert.Equal(N(fixes(i)(1)), N(points(i).@lat), 0.00001)
            Assert.Equal(N(fixes(i)(2)), N(points(i).@lon), 0.00001)
            Assert.Equal(Hauteur(fixes(i), 2), N(points(i).Element(ns + "ele").Value), 0.051)
            Assert.Equal("2026-12-14T" & fixes(i)(0) & "Z", points(i).Element(ns + "time").Value)
            ' GPX speed is in m/s: km/h / 3.6.
            Assert.Equal(N(fixes(i)(4)) / 3.6, N(points(i).Element(ns + "speed").Value), 0.0006)
        Next
    End Sub

    <Fact>
    Public Sub En_NMEA_sur_plusieurs_paquets()
        ' File 2 is the mode-0 file with 23 fixes; only the lines starting with $ are kept.
        Dim phrases = Telecharger("NMEA 1", 2, "2_20261215", "2_20261215.NMEA")(0).Where(Function(l) l.StartsWith("$")).ToList()
        Dim fixes = Piste()(2)
        ' One GGA and one RMC per fix, with the GGA first.
        Assert.Equal(2 * fixes.Count, phrases.Count)
        For i = 0 To phrases.Count - 1
            Dim etoile = phrases(i).IndexOf("*"c)
            Dim somme = 0
            ' The checksum is the XOR of every character between $ and *.
            For Each c In phrases(i).Substring(1, etoile - 1)
                somme = somme Xor AscW(c)
            Next
            Assert.Equal(somme.ToString("X2"), phrases(i).Substring(etoile + 1))
            Dim fix = fixes(i \ 2)
            Dim champs = phrases(i).Substring(0, etoile).Split(","c)
            Assert.Equal(If(i Mod 2 = 0, "$GPGGA", "$GPRMC"), champs(0))
            Assert.Equal(fix(0).Replace(":", "") & ".000", champs(1))
            ' The latitude is field 2 in GGA and field 3 in RMC, and the longitude is two fields
            ' further on.
            Dim p = If(i Mod 2 = 0, 2, 3)
            Dim lat = N(champs(p).Substring(0, 2)) + N(champs(p).Substring(2)) / 60
            Dim lon = N(champs(p + 2).Substring(0, 3)) + N(champs(p + 2).Substring(3)) / 60
            Assert.Equal(N(fix(1)), lat, 0.00001)
            Assert.Equal(N(fix(2)), lon, 0.00001)
            If i Mod 2 = 0 Then
                ' GGA field 9 is the altitude; mode 0 has none, so the expected value is 0 less
                ' the geoid.
                Assert.Equal(Hauteur(fix, 0), N(champs(9)), 0.051)
            Else
                ' RMC must give status A, N, E, speed 0 and the date 151226, from the file's day
                ' 20261215.
                Assert.Equal({"A", "N", "E", "0", "151226"}, {champs(2), champs(4), champs(6), champs(7), champs(9)})
            End If
        Next
    End Sub

    <Fact>
    Public Sub En_24_les_fichiers_du_meme_jour_vont_dans_une_sortie()
        ' In 24 mode, files 0 and 1, both of day 20261214, go into one output named after file 0,
        ' and the run ends on file 1.
        Dim plt = Telecharger("OZI 24", 0, "1_20261214", "0_20261214.plt")(0)
        Dim fichiers = Piste()
        Dim fixes = fichiers(0).Concat(fichiers(1)).ToList()
        Assert.Equal(fixes.Select(Function(x) x(0)), plt.Skip(6).Select(Function(l) l.Split(","c)(6)))
    End Sub

    <Fact>
    Public Sub En_X_le_fichier_suivant_suit_sans_seconde_confirmation()
        Dim sorties = Telecharger("GPX X", 1, "2_20261215", "1_20261214.gpx", "2_20261215.gpx")
        Dim fichiers = Piste()
        For k = 0 To 1
            ' The first <time> line is passed over; in each of the others, the 17 characters of
            ' <time>2026-12-14T come before hh:mm:ss.
            Dim temps = sorties(k).Where(Function(l) l.StartsWith("<time>")).Skip(1).Select(Function(l) l.Substring(17, 8))
            Assert.Equal(fichiers(k + 1).Select(Function(x) x(0)), temps)
        Next
    End Sub

    <Fact>
    Public Sub Annuler_n_ecrit_rien_ni_ne_pagine_et_LISTE_liste_encore()
        Vider()
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = LiaisonTests.Ouvrir(rbt, "OZI 1")
                    LiaisonTests.Lister(f, 3)
                    Repondre(DialogResult.Cancel)
                    f.ListBox1.SelectedIndex = 0
                    Assert.True(Attendre(Function() Boites.Count = 1))
                    Patienter(1000)
                    ' The status line shows the file and its first fix time, and the dump folder
                    ' stays empty.
                    Assert.Equal("0_20261214 08:30:00", f.TextBox1.Text)
                    Assert.Empty(Directory.GetFiles(Dumps))
                    ' A second listing must still work after the cancel.
                    LiaisonTests.Lister(f, 3)
                End Sub)
        End Using
    End Sub

End Class
