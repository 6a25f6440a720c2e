' Stand-in for the RBT-2300 GPS logger, which can't be had here (see README). It plays the logger
' on one end of a pty pair: it builds the logger's memory from a track file, answers each PROY
' request of the program from that memory, and in GM mode sends live NMEA sentences once a second.
'
' Usage: mono RBT2300Stub.exe <pty> <track file>
'
' The track file, one item a line; blank lines and what follows "#" are left out:
'   config <interval s> <mode 0|1|2> <stop-full 0|1>   the logger's configuration (default 1 0 0)
'   file <YYYYMMDD> <mode 0|1|2>                         starts a logged file
'   fix <hh:mm:ss> <lat deg> <lon deg> <alt m> <speed km/h> <A|V>
'                                                        a fix of the file above (A valid, V not)
'   geoid <m>                                            geoid height of the live GGA
'   dop <pdop> <hdop> <vdop>                             figures of the live GSA
'   sat <id> <elevation> <azimuth> <snr> <used 1|0>      a satellite of the live GSV and GSA
' A file's records follow each other in memory from address 0, 12 + 4 x mode bytes each: a byte
' left at 0, hour, minute and second bytes, latitude and longitude (little-endian singles, in
' radians), then in mode 1 and 2 the altitude (single, m), in mode 2 the speed (single, km/h).
' The live sentences take the fixes of all files in turn.
Module Logger

    Private ReadOnly inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly fichiers As New List(Of Fichier)
    Private ReadOnly fixes As New List(Of Fix)
    Private ReadOnly sats As New List(Of String())
    Private memoire As Byte() = {}
    Private intervalle As Integer = 1, modeLog As Integer = 0, stopFull As Integer = 0
    Private geoid As String = "0.0", dop As String() = {"1.0", "1.0", "1.0"}
    Private sortie As FileStream
    Private gm As Boolean
    Private compteur As Integer

    Private Class Fichier
        Public Jour As String, Mode As Integer, Pointeur As Integer, Trames As Integer
    End Class

    Private Class Fix
        Public Jour As String, Champs As String()
    End Class

    Sub Main(ByVal args As String())
        Lire(args(1))
        sortie = New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim direct As New Thread(AddressOf EnDirect) With {.IsBackground = True}
        direct.Start()
        Dim entree As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim ligne As New StringBuilder
        Do
            Dim b As Integer = entree.ReadByte()
            If b < 0 Then Exit Do
            If b = 10 Then
                Repondre(ligne.ToString().Trim())
                ligne.Clear()
            Else
                ligne.Append(ChrW(b))
            End If
        Loop
    End Sub

    Private Sub Lire(ByVal chemin As String)
        Dim image As New List(Of Byte)
        Dim courant As Fichier = Nothing
        For Each brute In File.ReadAllLines(chemin)
            Dim c = brute.Split("#"c)(0).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If c.Length = 0 Then Continue For
            Select Case c(0)
                Case "config" : intervalle = CInt(c(1)) : modeLog = CInt(c(2)) : stopFull = CInt(c(3))
                Case "file"
                    courant = New Fichier With {.Jour = c(1), .Mode = CInt(c(2)), .Pointeur = image.Count}
                    fichiers.Add(courant)
                Case "fix"
                    fixes.Add(New Fix With {.Jour = courant.Jour, .Champs = c})
                    courant.Trames += 1
                    Dim h = c(1).Split(":"c)
                    image.Add(0)
                    image.AddRange(h.Select(Function(x) CByte(x)))
                    image.AddRange(Flottant(Nombre(c(2)) * Math.PI / 180))
                    image.AddRange(Flottant(Nombre(c(3)) * Math.PI / 180))
                    If courant.Mode >= 1 Then image.AddRange(Flottant(Nombre(c(4))))
                    If courant.Mode = 2 Then image.AddRange(Flottant(Nombre(c(5))))
                Case "geoid" : geoid = c(1)
                Case "dop" : dop = c.Skip(1).ToArray()
                Case "sat" : sats.Add(c)
            End Select
        Next
        memoire = image.ToArray()
    End Sub

    Private Function Nombre(ByVal texte As String) As Double
        Return Double.Parse(texte, inv)
    End Function

    Private Function Flottant(ByVal valeur As Double) As Byte()
        Return BitConverter.GetBytes(CSng(valeur))
    End Function

    Private Function Somme(ByVal octets As IEnumerable(Of Byte)) As String
        Dim s As Integer = 0
        For Each b In octets
            s = s Xor b
        Next
        Return s.ToString("X2")
    End Function

    Private Sub Ecrire(ByVal octets As Byte())
        SyncLock sortie
            sortie.Write(octets, 0, octets.Length)
            sortie.Flush()
        End SyncLock
    End Sub

    ' Sends "$PAYLOAD*HH" and CR LF.
    Private Sub Envoyer(ByVal charge As String)
        Ecrire(Encoding.ASCII.GetBytes("$" & charge & "*" & Somme(Encoding.ASCII.GetBytes(charge)) & vbCrLf))
    End Sub

    Private Sub Repondre(ByVal trame As String)
        Dim etoile = trame.LastIndexOf("*"c)
        If Not trame.StartsWith("$") OrElse etoile < 0 Then Return
        Dim charge = trame.Substring(1, etoile - 1)
        If trame.Substring(etoile + 1) <> Somme(Encoding.ASCII.GetBytes(charge)) Then Return
        Dim c = charge.Split(","c).Select(Function(x) x.Trim()).ToArray()
        Select Case c(0)
            Case "PROY108"
                Envoyer(String.Format("LOG108,{0},0,0,{1},0,{2},0,{3}", modeLog, stopFull, intervalle, fichiers.Count))
            Case "PROY101"
                Dim n = CInt(c(1))
                If n >= 0 AndAlso n < fichiers.Count Then
                    Dim f = fichiers(n)
                    Envoyer(String.Format("LOG101,{0},{1},{2},{3}", f.Jour, f.Mode, f.Trames, f.Pointeur))
                Else
                    Envoyer("LOG101,0")
                End If
            Case "PROY102" : EnvoyerLOG102(CLng(c(1)), CInt(c(2)), CInt(c(3)))
            Case "PROY104" : intervalle = CInt(c(2)) : modeLog = CInt(c(3)) : stopFull = CInt(c(4))
            Case "PROY109"
                If c(1) = "-1" Then
                    fichiers.Clear()
                    memoire = {}
                End If
            Case "PROY103" : gm = (c(2) = "1")
        End Select
    End Sub

    ' "$LOG102," then a frame counter, 0 (1: rejected, an address outside the memory), the data
    ' length, the records read at that address, "*HH" and CR LF.
    Private Sub EnvoyerLOG102(ByVal adresse As Long, ByVal mode As Integer, ByVal nombre As Integer)
        Dim taille = nombre * (12 + 4 * mode)
        Dim rejet = adresse < 0 OrElse taille < 0 OrElse taille > 255 OrElse adresse + taille > memoire.Length
        Dim trame As New List(Of Byte)(Encoding.ASCII.GetBytes("$LOG102,"))
        trame.Add(CByte(compteur Mod 256))
        compteur += 1
        trame.Add(If(rejet, CByte(1), CByte(0)))
        trame.Add(If(rejet, CByte(0), CByte(taille)))
        If Not rejet Then trame.AddRange(memoire.Skip(CInt(adresse)).Take(taille))
        trame.AddRange(Encoding.ASCII.GetBytes("*" & Somme(trame.Skip(1)) & vbCrLf))
        Ecrire(trame.ToArray())
    End Sub

    ' ddmm.mmmm (latitude, 2 degree digits) or dddmm.mmmm (longitude, 3) and the hemisphere.
    Private Function Angle(ByVal valeur As Double, ByVal chiffres As Integer, ByVal hemis As String) As String
        Dim a = Math.Abs(valeur)
        Dim d = Math.Floor(a)
        Return (d * 100 + (a - d) * 60).ToString(New String("0"c, chiffres + 2) & ".0000", inv) & "," & If(valeur < 0, hemis(1), hemis(0))
    End Function

    ' Once a second in GM mode: GPRMC, GPGGA, GPGSA and GPGSV from the next fix and the satellites.
    Private Sub EnDirect()
        Dim i As Integer = 0
        Do
            Thread.Sleep(1000)
            If Not gm OrElse fixes.Count = 0 Then Continue Do
            Dim f = fixes(i Mod fixes.Count)
            i += 1
            Dim c = f.Champs
            Dim heure = c(1).Replace(":", "") & ".000"
            Dim position = Angle(Nombre(c(2)), 2, "NS") & "," & Angle(Nombre(c(3)), 3, "EW")
            Dim utilises = sats.Where(Function(s) s(5) = "1").Select(Function(s) s(1)).ToList()
            Envoyer(String.Format(inv, "GPRMC,{0},{1},{2},{3:0.00},0.0,{4},,,A", heure, c(6), position,
                                  Nombre(c(5)) / 1.852, f.Jour.Substring(6, 2) & f.Jour.Substring(4, 2) & f.Jour.Substring(2, 2)))
            Envoyer(String.Format("GPGGA,{0},{1},{2},{3:00},{4},{5},M,{6},M,,0000", heure, position, If(c(6) = "A", 1, 0),
                                  utilises.Count, dop(1), c(4), geoid))
            Envoyer("GPGSA,A,3," & String.Join(",", utilises.Concat(Enumerable.Repeat("", 12)).Take(12)) & "," & String.Join(",", dop))
            Dim n = (sats.Count + 3) \ 4
            For k = 0 To n - 1
                Envoyer(String.Format("GPGSV,{0},{1},{2:00}", n, k + 1, sats.Count) &
                        String.Concat(sats.Skip(4 * k).Take(4).Select(Function(s) "," & String.Join(",", s.Skip(1).Take(4)))))
            Next
        Loop
    End Sub

End Module
