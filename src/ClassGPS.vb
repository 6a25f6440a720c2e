Imports System.Globalization

''' <summary>
''' This polls a serial GPS logger, splits the stream into checked frames and raises one event per
''' decoded sentence or log record.
''' </summary>
Public Class ClassGPS
#Region "EVENTS"

    Public Event NewTrame(ByVal wTrame As String)
    Public Event NewInfoRMC(ByVal wInfo As InfoRMC)
    Public Event NewInfoGGA(ByVal wInfo As InfoGGA)
    Public Event NewInfoGSV(ByVal wInfo As InfoGSV)
    Public Event NewInfoGSA(ByVal wInfo As InfoGSA)
    Public Event NewLOG101(ByVal wLOG101 As LOG101)
    Public Event NewLOG102(ByVal wLOG102 As LOG102)
    Public Event NewLOG108(ByVal wLOG108 As LOG108)

    ' ON THROW LES EXEPTIONS D'ENTREE/SORTIE
    Public Event ExeptionOccurs(ByVal wExeption As Exception)
    ' ON THROW UN TIME OUT SI ON A RIEN RECU DEPUIS LONGTEMPS
    Public Event TimeoutOccurs()

#End Region

#Region "ATTRIBUTES"
    Private pBuffer As String           ' CHAINE RECUE
    Private bytebuffer(5000) As Byte    ' CHAINE RECUE EN BYTE
    Private pLastReception As Long      ' TEMPS DEPUIS LA DERNIERE ACTIVITE
    Private offset As Integer = 0       ' INDEX POUR STOCKAGE EN BYTE
    Private count As Integer            ' TAILLE EN NB DE LA RECEPTION

#End Region

#Region "PROPERTIES"

    ' TIMEOUT (MS) 
    Private pTimeout As Integer = 5000

    ''' <summary>
    ''' This is the silence in ms before TimeoutOccurs fires. It is read on every tick, so a change
    ''' takes effect at once.
    ''' </summary>
    Public Property Timeout() As Integer
        Get
            Return pTimeout

        End Get
        Set(ByVal Value As Integer)
            pTimeout = value
        End Set
    End Property

    ' INTERVALLE (MS) DE SCAN LECTURE DES DONNEES
    Private pInterval As Integer = 100

    Public Property Interval() As Integer
        Get
            Return pInterval
        End Get
        Set(ByVal Value As Integer)
            pInterval = Value
            ' The previous enabled state is restored, so changing Interval never starts a stopped
            ' timer.
            Dim lTimerState = pTimer.Enabled
            pTimer.Enabled = False
            pTimer.Interval = Value
            pTimer.Enabled = lTimerState
        End Set
    End Property

    ' NOM DU PORT COM
    Private pPortName As String = "COM1"

    Public Property PortName() As String
        Get
            Return pPortName
        End Get
        Set(ByVal Value As String)
            pPortName = Value
        End Set
    End Property

    ' BAUDRATE : PAR DEFAUT = 57600
    Private pBaudRate As Integer = 57600

    Public Property BaudRate() As Integer
        Get
            Return pBaudRate
        End Get
        Set(ByVal Value As Integer)
            pBaudRate = Value
        End Set
    End Property

    ' PRIVATE QUI NE PEUT ETRE MODIFIEE QUE PAR LES METHODE START/STOP 
    Private WithEvents pSerialPort As New IO.Ports.SerialPort, pTimer As New System.Windows.Forms.Timer

    Public ReadOnly Property IsRunning() As Boolean
        Get
            ' This reflects the port, not the timer.
            Return (pSerialPort.IsOpen)
        End Get
    End Property
#End Region

   
    Private Shared Function ToUnit(ByVal wDeg As Integer, ByVal wMin As Integer, ByVal wSec As Integer) As Single

        ' wSec holds the four digits after the point (three are padded with a 0), ten-thousandths
        ' of a minute. Example: 4807.0380 gives 48 + 7.038/60, about 48.1173.
        Return (wDeg + (wMin + wSec / 10000.0F) / 60.0F)

    End Function

#Region "METHODS"

    Public Sub flush()
        ' This discards only the driver buffers. A partial frame already held in pBuffer and
        ' bytebuffer is kept.
        pSerialPort.DiscardInBuffer()
        pSerialPort.DiscardOutBuffer()

    End Sub

    Public Sub Start()

        ' If the port is already open, only the timer restarts. PortName and BaudRate changes take
        ' effect only after Stop and Start.
        If pSerialPort.IsOpen = False Then

            pTimer.Enabled = False
            ' PARAMETRAGE DE LA COMMUNICATION PORT SERIE
            With pSerialPort

                .PortName = pPortName
                .BaudRate = pBaudRate
                .Parity = IO.Ports.Parity.None
                .DataBits = 8
                .StopBits = IO.Ports.StopBits.One

            End With

            Try
                ' The receive state is cleared only when the port is opened. A restart on an open
                ' port keeps any partial frame.
                offset = 0
                pBuffer = ""

                ' OUVERTURE DE LA CONNECTION PORT SERIE
                pSerialPort.Open()

            Catch lExeption As Exception

                ' ON THROW L'EXEPTION VIA UN EVENT
                RaiseEvent ExeptionOccurs(lExeption)
                ' If Open fails, the timer stays disabled, so no polling happens.
                Exit Sub

            End Try

            ' ON INITIALISE LE TIMER
        End If
        ' A zero marks that no time has been taken yet, so the first tick only starts the count.
        pLastReception = 0

        ' ON PARAMETRE DE TIMER
        pTimer.Interval = pInterval
        pTimer.Enabled = True
    End Sub

    Public Sub write(ByRef wTrame As String)

        Try
            pSerialPort.Write(wTrame)
        Catch lExeption As Exception
            ' ON THROW L'EXEPTION VIA UN EVENT
            RaiseEvent ExeptionOccurs(lExeption)
        End Try

    End Sub

    Public Function Dec2Hex(ByVal Valeur As String) As String
        Dec2Hex = Convert.ToString(Convert.ToInt64(Valeur, 10), 16).ToUpper()
    End Function

    Public Function trame_GPS(ByVal Valeur As String) As String
        ' The checksum covers the payload only, which matches CheckTrame. Example: "LOG101" gives
        ' "$LOG101*74" plus CR LF. A one-digit checksum such as A is padded to "0A".
        trame_GPS = ("$" & Valeur & "*" & (Checksum(Valeur)).PadLeft(2, "0") & vbCrLf)
    End Function

    Public Function Checksum(ByVal Valeur As String) As String
        Dim checksumV As Integer = 0
        Dim valeur_car As Char
        Dim i As Integer
        For i = 0 To Valeur.Length - 1
            valeur_car = Valeur(i)
            ' This XORs UTF-16 code units. The result stays within 00 to FF only while every
            ' character is below 256.
            checksumV = checksumV Xor AscW(valeur_car)
        Next

        Checksum = Dec2Hex(checksumV)
    End Function

    Public Sub [Stop]()

        pTimer.Enabled = False

        ' The receive buffers are kept here and cleared on the next Start that opens the port.
        If pSerialPort.IsOpen Then pSerialPort.Close()

    End Sub

#End Region

#Region "PRIVATE"
    Private Function CheckTrame(ByRef wTrameReference As String) As Boolean

        ' SI VIDE => FALSE
        If (wTrameReference = "") Then Return (False)

        Dim lChecksum As Byte
        Dim lWork As String
        Dim lTrame As String = wTrameReference
        ' CADRAGE DE LA CHAINE
        If lTrame(0) <> "$" Then Return (False)
        ' LE DOLLAR + LES CARACTERES A PARTIR DU 2EME JUSQU'A len-4; car le suivant est l'asterisque
        For i As Integer = 1 To lTrame.Length - 4
            ' The caller has already removed the line end, so the frame reads "$payload*HH". The
            ' XOR covers only the payload between "$" and "*". Example: "$LOG101*74" XORs the six
            ' characters of LOG101.
            lChecksum = lChecksum Xor Asc(lTrame(i))
        Next
        ' ON CONVERTIT LE CHECKSUM EN HEXADECIMAL
        lWork = Hex(lChecksum)
        If lWork.Length < 2 Then
            lWork = "0" & lWork
        End If

        ' LA TRAME Valable retournee par la SF202
        ' EN PRENANT CE QU'IL RESTE APRES LE CHECKSUM, ON ENLEVE LE SAUT DE LIGNE
        If lWork <> lTrame.Substring(lTrame.Length - 2, 2) Then
            Return (False)
        Else
            ' TRAME OK ON LA PREND EN COMPTE
            wTrameReference = lTrame.Substring(1, lTrame.Length - 4)
            Return (True)
        End If
    End Function
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so the port is polled here rather than through
    ''' DataReceived. Every event is raised on that thread.
    ''' </summary>
    Private Sub pTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pTimer.Tick

        If pSerialPort.IsOpen Then

            Dim i As Integer, index As Integer
            Dim lTrame As String
            Dim lWait As Int64

            ' SI RECEPTION VIDE ON INITIALISE
            If (pLastReception = 0) Then
                ' The first tick after Start only records the time, so the timeout counts from
                ' there.
                pLastReception = Environment.TickCount
            Else
                ' CALCUL DU TEMPS ECOULE DEPUIS LA DERNIERE RECEPTION VALIDE
                lWait = Environment.TickCount - pLastReception
                ' SI ON ATTEND DEPUIS PLUS LONGTEMPS QUE LA VALEUR FIXEE 
                ' ON INITIALISE LE TIMER ET ON FAIT REMONTER L'INFO
                If (lWait > pTimeout) Then
                    ' Resetting the mark makes TimeoutOccurs repeat once every Timeout ms of
                    ' silence rather than on every tick.
                    pLastReception = Environment.TickCount
                    RaiseEvent TimeoutOccurs()
                End If
            End If

            Try
                count = pSerialPort.BytesToRead
                ' Unframed bytes stay in bytebuffer, so offset plus count must fit in its 5001
                ' bytes. Otherwise Read throws, and the catch below closes the port.
                ' Under Mono a Read of 0 bytes waits for data and would hang the UI thread.
                If count > 0 Then pSerialPort.Read(bytebuffer, offset, count)
                For i = 0 To count - 1
                    ' CONVERTIT ASC EN CHAINE
                    ' LES SF202 RETOURNE DES FRAMES DE MESURE TOUTES LES SECONDES VIA LA COMMUNICATION SERIE
                    ' CHAQUES TRAME PEUT CONTENIR DES INFORMATION DIFFERENTES
                    pBuffer += Chr(bytebuffer(offset + i))
                Next
                offset += count
            Catch lExeption As Exception
                ' EN CAS DE PROBLEME ON STOP TOUT 
                pTimer.Enabled = False
                ' After a read error the port is closed and IsRunning turns false, so Start must
                ' be called to resume.
                pSerialPort.Close()

                ' ON THROW L'EXEPTION VIA UN EVENT
                RaiseEvent ExeptionOccurs(lExeption)

                ' ON STOP
                Exit Sub
            End Try

            ' TANT QU'IL RESTE DES TRAMES A ANALYSER ON CONTINUE
            If pBuffer.Length > 0 Then
                Do
                    ' LOG102 frames are binary and may hold CR LF inside their data, so their end
                    ' comes from the length byte at offset 10 rather than from a search for the
                    ' line end. The Length > 10 test makes sure byte 10 has arrived.
                    If pBuffer.Length > 10 AndAlso pBuffer.Substring(0, 7) = "$LOG102" Then

                        'formation de la trame 102 si pas EOL presente
                        index = bytebuffer(10)


                        ' A LOG102 frame is the data length plus 14 bytes, followed by two end
                        ' characters. Example: a length byte of 48 waits until 64 characters are
                        ' buffered, then cuts a 62-character frame.
                        If pBuffer.Length >= (index + 16) Then
                            index += 14
                        Else
                            index = -1
                        End If
                    Else
                        index = pBuffer.IndexOf(vbCrLf)
                    End If
                    ' SI ON N'A PAS DE SAUT DE LIGNE, ON ARRETE L'EXTRACTION JUSQU'A CE QU'ON EN AI UN
                    If index = -1 Then
                        Exit Do
                    Else
                        ' pBuffer and bytebuffer(0 To offset - 1) hold the same bytes, one
                        ' character per byte. Every cut below must remove the same count from
                        ' both, or the LOG102 length byte and octets will come from the wrong
                        ' frame.
                        lTrame = pBuffer.Substring(0, index)
                        Dim octets(index) As Byte
                        For i = 0 To index - 1
                            octets(i) = bytebuffer(i)
                        Next
                        ' Every frame, LOG102 included, is taken to end with two characters that
                        ' are dropped here and never checked.
                        pBuffer = pBuffer.Substring(index + 2)
                        ' ON SHIFT LE BYTEBUFFER POUR VIRER LA TRAME VALIDE
                        index += 2
                        For i = index To offset - 1
                            bytebuffer(i - index) = bytebuffer(i)
                        Next
                        ' offset now counts only the bytes of frames not yet cut. The next Read
                        ' appends after them.
                        offset -= index
                        ' CHECK LE CODE DE LA TRAME => EXTRACTION
                        If CheckTrame(lTrame) Then
                            ' SI VALIDE ON INITIALISE LE TIMER
                            pLastReception = Environment.TickCount
                            ' ON THROW L'INFO
                            RaiseEvent NewTrame(lTrame)
                            ' ON ANALYSE LES CHAMPS DE LA TRAME 
                            Select Case lTrame.Substring(0, 6)
                                Case "GPRMC,"
                                    ' ON SIMPLIFIE LA TRAME POUR FAIRE REMONTER UNE INFORMATION INDUSTRIELLE
                                    ' EXPLOITABLE DES LE CHAMPS USER
                                    Dim lMyObjet As InfoRMC = Nothing
                                    Try
                                        lMyObjet = New InfoRMC(lTrame)
                                    Catch
                                        ' TRAME NON NORMALISEE => OUBLIE
                                    End Try
                                    If Not (lMyObjet Is Nothing) Then
                                        RaiseEvent NewInfoRMC(lMyObjet)
                                    End If
                                Case "GPGGA,"
                                    ' ON SIMPLIFIE LA TRAME POUR FAIRE REMONTER UNE INFORMATION INDUSTRIELLE
                                    ' EXPLOITABLE DES LE CHAMPS USER
                                    Dim lMyObjet As InfoGGA = Nothing
                                    Try
                                        lMyObjet = New InfoGGA(lTrame)
                                    Catch
                                        ' TRAME NON NORMALISEE => OUBLIE
                                    End Try
                                    If Not (lMyObjet Is Nothing) Then
                                        RaiseEvent NewInfoGGA(lMyObjet)
                                    End If
                                Case "GPGSV,"
                                    ' ON SIMPLIFIE LA TRAME POUR FAIRE REMONTER UNE INFORMATION INDUSTRIELLE
                                    ' EXPLOITABLE DES LE CHAMPS USER
                                    Dim lMyObjet As InfoGSV = Nothing
                                    Try
                                        lMyObjet = New InfoGSV(lTrame)
                                    Catch
                                        ' TRAME NON NORMALISEE => OUBLIE
                                    End Try
                                    ' The poll stops while the message is up, or each tick would
                                    ' come back here and open another one.
                                    If Not (lMyObjet Is Nothing) Then
                                        RaiseEvent NewInfoGSV(lMyObjet)
                                    Else : pTimer.Enabled = False : MsgBox("nothing GSV") : pTimer.Enabled = True
                                    End If
                                Case "GPGSA,"
                                    ' ON SIMPLIFIE LA TRAME POUR FAIRE REMONTER UNE INFORMATION INDUSTRIELLE
                                    ' EXPLOITABLE DES LE CHAMPS USER
                                    Dim lMyObjet As InfoGSA = Nothing
                                    Try
                                        lMyObjet = New InfoGSA(lTrame)
                                    Catch
                                        ' TRAME NON NORMALISEE => OUBLIE
                                    End Try
                                    If Not (lMyObjet Is Nothing) Then
                                        RaiseEvent NewInfoGSA(lMyObjet)
                                    End If
                                Case "LOG102"
                                    ' ON SIMPLIFIE LA TRAME POUR FAIRE REMONTER UNE INFORMATION INDUSTRIELLE
                                    ' EXPLOITABLE DES LE CHAMPS USER
                                    Dim lMyObjet As LOG102 = Nothing
                                    Try
                                        ' LOG102 gets the raw bytes with "$" at index 0, so its
                                        ' offsets 8, 9 and 10 count from the "$". octets has one
                                        ' spare trailing byte left at zero.
                                        lMyObjet = New LOG102(octets)
                                    Catch
                                        ' TRAME NON NORMALISEE => OUBLIE
                                    End Try
                                    If Not (lMyObjet Is Nothing) Then
                                        RaiseEvent NewLOG102(lMyObjet)
                                    Else : pTimer.Enabled = False : MsgBox("nothing objet LOG102") : pTimer.Enabled = True
                                    End If
                                Case "LOG108"
                                    ' ON SIMPLIFIE LA TRAME POUR FAIRE REMONTER UNE INFORMATION INDUSTRIELLE
                                    ' EXPLOITABLE DES LE CHAMPS USER
                                    Dim lMyObjet As LOG108 = Nothing
                                    Try
                                        lMyObjet = New LOG108(lTrame)
                                    Catch
                                        ' TRAME NON NORMALISEE => OUBLIE
                                    End Try
                                    If Not (lMyObjet Is Nothing) Then
                                        RaiseEvent NewLOG108(lMyObjet)
                                    Else : pTimer.Enabled = False : MsgBox("nothing objet LOG108") : pTimer.Enabled = True
                                    End If
                                Case "LOG101"
                                    ' ON SIMPLIFIE LA TRAME POUR FAIRE REMONTER UNE INFORMATION INDUSTRIELLE
                                    ' EXPLOITABLE DES LE CHAMPS USER
                                    Dim lMyObjet As LOG101 = Nothing
                                    Try
                                        lMyObjet = New LOG101(lTrame)
                                    Catch
                                        ' TRAME NON NORMALISEE => OUBLIE
                                    End Try
                                    If Not (lMyObjet Is Nothing) Then
                                        RaiseEvent NewLOG101(lMyObjet)
                                    Else : pTimer.Enabled = False : MsgBox("nothing objet LOG101") : pTimer.Enabled = True
                                    End If
                                Case "LOG103"

                            End Select

                        Else
                            ' TRAME INVALIDE => IGNOREE
                        End If
                    End If
                Loop
            End If

        End If

    End Sub
#End Region
#Region "CLASSES"
    Public Class InfoRMC
        Public DateFix As String
        Public HeureFix As String
        Public Alerte As String
        Public Latitude As Single
        Public Longitude As Single
        Public Vitesse As Single
        Public GpsTrame As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal wTrame As String)

            GpsTrame = wTrame

            Dim lStrTab As String() = wTrame.Split(","c)
            Dim lDeg As Integer, lMin As Integer, lSec As Integer

            ' Twelve fields are needed so that field 9, the date, exists.
            If lStrTab.Length < 12 Then Throw New ArgumentException

            ' ON TESTE LE BON CODE
            If lStrTab(0) <> "GPRMC" Then Throw New ArgumentException

            DateFix = lStrTab(9)

            HeureFix = lStrTab(1)

            Alerte = lStrTab(2)

            Try
                ' NMEA numbers use a point, whatever the culture. If the parse fails, Vitesse stays 0.
                Vitesse = Single.Parse(lStrTab(7), CultureInfo.InvariantCulture) * 1.853184F

            Catch

            End Try

            ' LATITUDE
            If (lStrTab(3) Like "####.####" OrElse lStrTab(3) Like "####.###") AndAlso (lStrTab(4) = "N" OrElse lStrTab(4) = "S") Then
                lDeg = Integer.Parse(lStrTab(3).Substring(0, 2))
                lMin = Integer.Parse(lStrTab(3).Substring(2, 2))
                lSec = Integer.Parse(lStrTab(3).Substring(5).PadRight(4, "0"c))
                Latitude = ToUnit(lDeg, lMin, lSec)
                If lStrTab(4) = "S" Then Latitude = -Latitude
            End If

            ' LONGITUDE
            If (lStrTab(5) Like "#####.####" OrElse lStrTab(5) Like "#####.###") AndAlso (lStrTab(6) = "E" OrElse lStrTab(6) = "W") Then
                lDeg = Integer.Parse(lStrTab(5).Substring(0, 3))
                lMin = Integer.Parse(lStrTab(5).Substring(3, 2))
                lSec = Integer.Parse(lStrTab(5).Substring(6).PadRight(4, "0"c))
                Longitude = ToUnit(lDeg, lMin, lSec)
                If lStrTab(6) = "W" Then Longitude = -Longitude
            End If


        End Sub
    End Class

    Public Class InfoGGA
        Public HeureAcqFix As String
        Public Latitude As Single
        Public Longitude As Single
        Public FixQualif As Integer
        Public NbSat As Integer
        Public DOP As Single
        Public Altitude As String
        Public Geoid As String
        Public GpsTrame As String

        Public Sub New()

        End Sub
        Public Sub New(ByVal wTrame As String)

            GpsTrame = wTrame
            Dim lStrTab As String() = wTrame.Split(","c)
            Dim lDeg As Integer, lMin As Integer, lSec As Integer

            If lStrTab.Length < 15 Then Throw New ArgumentException
            If lStrTab(0) <> "GPGGA" Then Throw New ArgumentException


            HeureAcqFix = lStrTab(1)

            FixQualif = CInt(lStrTab(6))

            NbSat = CInt(lStrTab(7))

            Try
                DOP = Single.Parse(lStrTab(8), CultureInfo.InvariantCulture)
            Catch
            End Try

            Try
                Altitude = lStrTab(9)
            Catch
            End Try
            Try : Geoid = lStrTab(11)
            Catch
            End Try
            ' LATITUDE
            If (lStrTab(2) Like "####.####" OrElse lStrTab(2) Like "####.###") AndAlso (lStrTab(3) = "N" OrElse lStrTab(3) = "S") Then
                lDeg = Integer.Parse(lStrTab(2).Substring(0, 2))
                lMin = Integer.Parse(lStrTab(2).Substring(2, 2))
                lSec = Integer.Parse(lStrTab(2).Substring(5).PadRight(4, "0"c))
                Latitude = ToUnit(lDeg, lMin, lSec)
                If lStrTab(3) = "S" Then Latitude = -Latitude
            End If

            ' LONGITUDE
            If (lStrTab(4) Like "#####.####" OrElse lStrTab(4) Like "#####.###") AndAlso (lStrTab(5) = "E" OrElse lStrTab(5) = "W") Then
                lDeg = Integer.Parse(lStrTab(4).Substring(0, 3))
                lMin = Integer.Parse(lStrTab(4).Substring(3, 2))
                lSec = Integer.Parse(lStrTab(4).Substring(6).PadRight(4, "0"c))
                Longitude = ToUnit(lDeg, lMin, lSec)
                If lStrTab(5) = "W" Then Longitude = -Longitude
            End If

        End Sub
    End Class

    Public Class InfoGSV

        Public Nbtrame As Integer
        Public Numtrame As Integer
        Public Nbsat As Integer

        Public sat(4) As Integer
        Public el(4) As Integer
        Public az(4) As Integer
        Public sig(4) As String

        Public GpsTrame As String

        Public Sub New()

        End Sub

        Public Sub New(ByVal wTrame As String)

            GpsTrame = wTrame
            Dim lStrTab As String() = wTrame.Split(","c)

            If lStrTab.Length < 3 Then Throw New ArgumentException
            If lStrTab(0) <> "GPGSV" Then Throw New ArgumentException

            Dim j, i As Integer
            Nbtrame = CInt(lStrTab(1))

            Numtrame = CInt(lStrTab(2))
            Nbsat = CInt(lStrTab(3))

            ' Each satellite takes four fields after the first four. Example: 20 fields give j =
            ' 4.
            j = (lStrTab.Length - 4) / 4
            For i = 0 To 3
                sat(i) = 0
                el(i) = 0
                az(i) = 0
                ' Every slot 0 to 3 is reset, so unused slots read as 0.
                sig(i) = "0"
            Next i

            ' Elevation and azimuth are empty until the satellite is placed; they stay 0.
            For i = 0 To j - 1
                sat(i) = CInt(lStrTab(4 + (4 * i)))
                If lStrTab(4 + (4 * i) + 1) <> "" Then el(i) = CInt(lStrTab(4 + (4 * i) + 1))
                If lStrTab(4 + (4 * i) + 2) <> "" Then az(i) = CInt(lStrTab(4 + (4 * i) + 2))
                sig(i) = lStrTab(4 + (4 * i) + 3)

            Next i

        End Sub

    End Class

#Region "AUTRES TRAMES DE MESURE"

    Public Class InfoGSA

        Public FixAuto As String
        Public FixDim As Integer
        Public sat(12) As Integer
        Public PDOP As String
        Public HDOP As String
        Public VDOP As String

        Public GpsTrame As String

        Public Sub New()

        End Sub

        Public Sub New(ByVal wTrame As String)

            GpsTrame = wTrame

            Dim lStrTab As String() = wTrame.Split(","c)
           
            If lStrTab.Length < 3 Then Throw New ArgumentException

            '  ON TESTE LE BON CODE
            If lStrTab(0) <> "GPGSA" Then Throw New ArgumentException

            FixAuto = lStrTab(1)

            FixDim = CInt(lStrTab(2))

            Dim i As Integer
            ' Fields 3 to 14 are the twelve satellite slots, and an empty slot becomes 0. Index 12
            ' of sat is never written.
            For i = 0 To 11

                sat(i) = 0

                If lStrTab(3 + i) <> "" Then
                    sat(i) = CInt(lStrTab(3 + i))
                End If

            Next

            PDOP = lStrTab(15)
            HDOP = lStrTab(16)
            VDOP = lStrTab(17)


        End Sub

    End Class

    Public Class LOG102

        Public HeureFix(25) As String
        Public Latitude(25) As Double
        Public Longitude(25) As Double
        Public Vitesse(25) As Single
        Public Altitude(25) As Single
        Public nb_fix As Integer
        Public le_mode As Integer
        Public quantieme(25) As Single
        Public num_trame As Integer

        Public Sub New()

        End Sub

        Public Sub New(ByVal byteTrame As Byte())
            Dim le_hexa As String
            Dim le_min As Integer
            Dim texte_heure As String = ""
            ' A non-zero byte 9 marks a rejected command. The object is then returned empty, with
            ' zero counts.
            If byteTrame(9) <> 0 Then ' si erreur de commande : adresse non valable 
                le_mode = 0
                nb_fix = 0
                num_trame = 0
                Exit Sub
            End If
            num_trame = byteTrame(8) 'cacul de la fin de la trame ou num de trame
            Dim i, le_offset, le_delta, le_sec, le_heure As Integer
            Dim texte_min As String
            Dim texte_sec As String

            Dim longueur_donnees As Integer = byteTrame(10)
            le_mode = Form1.le_mode
            ' Each record's size depends on Form1.le_mode, not on anything in the frame. Modes 0,
            ' 1 and 2 give strides of 12, 16 and 20 bytes. Decoding is only right while that mode
            ' matches the logger's.
            le_delta = 12 + (4 * Form1.le_mode)
            ' The arrays hold 26 records, so nb_fix must stay at 26 or below. Example: 48 data
            ' bytes in mode 1 give 3 records.
            nb_fix = longueur_donnees / le_delta

            For i = 0 To nb_fix - 1
                le_offset = i * le_delta ' deplacemnt pour avoir les valeur suivntes

                le_sec = byteTrame(14 + le_offset)
                le_min = byteTrame(13 + le_offset)
                le_heure = byteTrame(12 + le_offset)

                ' This is the fraction of the day. Example: 12:00:00 gives 43200 / 86400 = 0.5.
                quantieme(i) = (le_sec + (60 * le_min) + (3600 * le_heure)) / 86400 '(23.59.59/86400)

                texte_sec = Convert.ToString(le_sec).PadLeft(2, "0") ' on recupère l'heure, les minutes et les secondes
                texte_min = Convert.ToString(le_min).PadLeft(2, "0")
                texte_heure = Convert.ToString(le_heure).PadLeft(2, "0")
                ' The result is hour:minute:second with two digits each. Example: 9, 5, 7 gives
                ' "09:05:07".
                HeureFix(i) = texte_heure & ":" & texte_min & ":" & texte_sec

                ' The bytes are joined from 18 down to 15. ConvertHexToSingle reverses them again,
                ' so BitConverter reads bytes 15 to 18 in their stored order as a little-endian
                ' single.
                le_hexa = dec2hex2car(byteTrame(18 + le_offset)) + dec2hex2car(byteTrame(17 + le_offset)) + dec2hex2car(byteTrame(16 + le_offset)) + dec2hex2car(byteTrame(15 + le_offset))
                ' The stored value is in radians. Example: 0.5 rad gives about 28.648 degrees.
                Latitude(i) = ConvertHexToSingle(le_hexa) * 180 / Math.PI  ' on converti en radian sous forme hex de 4 octetsvers deg:min:sec

                le_hexa = dec2hex2car(byteTrame(22 + le_offset)) + dec2hex2car(byteTrame(21 + le_offset)) + dec2hex2car(byteTrame(20 + le_offset)) + dec2hex2car(byteTrame(19 + le_offset))
                Longitude(i) = ConvertHexToSingle(le_hexa) * 180 / Math.PI  ' on converti en radian sous forme hex de 4 octetsvers deg:min:sec
                If le_mode >= 1 Then
                    le_hexa = dec2hex2car(byteTrame(26 + le_offset)) + dec2hex2car(byteTrame(25 + le_offset)) + dec2hex2car(byteTrame(24 + le_offset)) + dec2hex2car(byteTrame(23 + le_offset))
                    Altitude(i) = ConvertHexToSingle(le_hexa) ' modif pour Altitude
                Else : Altitude(i) = 0
                End If

                If le_mode = 2 Then
                    le_hexa = dec2hex2car(byteTrame(30 + le_offset)) + dec2hex2car(byteTrame(29 + le_offset)) + dec2hex2car(byteTrame(28 + le_offset)) + dec2hex2car(byteTrame(27 + le_offset))
                    Vitesse(i) = ConvertHexToSingle(le_hexa) ' modif pour vitesse
                Else : Vitesse(i) = 0
                End If
            Next i
        End Sub
        Public Function dec2hex2car(ByVal dec As Byte) As String
            ' renvoie la valeur hexa de "dec" sous forme d'une chaine à deux caracteres
            dec2hex2car = Convert.ToString(dec, 16).ToUpper.PadLeft(2, "0")
        End Function
        Private Function ConvertHexToSingle(hexValue As String) As Single
            Dim i As Integer = 0, j As Integer = 0
            Dim byteArray(3) As Byte
            Try
                For i = 0 To hexValue.Length - 1 Step 2
                    ' The string must have an even length of at most 8 hex digits. Anything else
                    ' throws here and comes out as a FormatException.
                    byteArray(j) = Byte.Parse(hexValue(i) & hexValue(i + 1), NumberStyles.HexNumber)
                    j = j + 1
                Next
                Array.Reverse(byteArray)
                ConvertHexToSingle = BitConverter.ToSingle(byteArray, 0)
            Catch ex As Exception
                Throw New FormatException("The supplied hex value is either empty or in an incorrect format. Use the following format: 00000000", ex)
            End Try
        End Function
    End Class

    Public Class LOG108
        Public le_pas As Integer
        Public nb_fichiers As Integer
        Public stopfull As Integer
        Public le_mode As Integer
        Public Sub New()

        End Sub
        Public Sub New(ByVal wtrame As String)
            Dim lStrTab As String() = wtrame.Split(","c)
            ' Missing fields throw, and the caller then drops the frame. CDec parses with the
            ' current culture.
            If lStrTab(0) <> "LOG108" Then Throw New ArgumentException

            le_pas = Convert.ToInt32(CDec(lStrTab(6)))
            le_mode = Convert.ToInt32(CDec(lStrTab(1)))
            stopfull = Convert.ToInt32(CDec(lStrTab(4)))
            nb_fichiers = Convert.ToInt32(CDec(lStrTab(8)))
        End Sub
    End Class
    Public Class LOG101
        Public la_date As String
        Public nb_trames As Int64
        Public le_mode As Integer
        Public le_pointeur As Integer

        Public Sub New()

        End Sub
        Public Sub New(ByVal wtrame As String)
            ' "LOG101,0" carries only a zero count. la_date, le_mode and le_pointeur keep their
            ' defaults.
            If wtrame = "LOG101,0" Then
                nb_trames = 0
            Else
                Dim lStrTab As String() = wtrame.Split(","c)

                If lStrTab(0) <> "LOG101" Then Throw New ArgumentException
                la_date = lStrTab(1)
                le_mode = Convert.ToInt32(CDec(lStrTab(2)))
                nb_trames = Convert.ToInt64(CDec(lStrTab(3)))
                le_pointeur = Convert.ToInt32(CDec(lStrTab(4)))
            End If

        End Sub
    End Class
#End Region
#End Region

End Class
