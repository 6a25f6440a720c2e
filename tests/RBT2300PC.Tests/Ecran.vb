Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's forms live on one thread with a message loop, as under My.Application: their
''' default instances (My.Forms) belong to the thread that made them, so every test body runs
''' there (Sur). Message boxes are answered from a timer, as a user would.
''' </summary>
Public Module Ecran
    ''' <summary>Beside the exe: under dotnet test, the test host's folder.</summary>
    Public ReadOnly Dossier As String = Path.GetDirectoryName(Application.ExecutablePath)
    Public ReadOnly Dumps As String = Path.Combine(Path.GetTempPath(), "rbt2300-dumps")
    ''' <summary>The texts of the message boxes answered since the test began.</summary>
    Public ReadOnly Boites As New List(Of String)
    Private ReadOnly erreurs As New List(Of Exception)
    Private ReadOnly vues As New HashSet(Of Form)
    Private porte As Control
    Private minuteur As Windows.Forms.Timer
    Private reponse As DialogResult
    Private fichier As FileDialog
    Private choix As String

    Private Sub Lancer()
        Dim pret As New ManualResetEvent(False)
        Dim fil As New Thread(Sub()
                                  AddHandler Application.ThreadException, Sub(s, e) erreurs.Add(e.Exception)
                                  porte = New Control()
                                  Dim poignee = porte.Handle
                                  minuteur = New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                                  AddHandler minuteur.Tick, AddressOf Repondre
                                  pret.Set()
                                  Application.Run()
                              End Sub)
        fil.IsBackground = True
        fil.SetApartmentState(ApartmentState.STA)
        fil.Start()
        pret.WaitOne()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "geoid.pbm"), Path.Combine(Dossier, "geoid.pbm"), True)
    End Sub

    ''' <summary>
    ''' Runs a test's body on the forms' thread; an exception on that thread fails it. The program's
    ''' port is closed at the end.
    ''' </summary>
    Public Sub Sur(ByVal corps As Action)
        Dim echec As Exception = Nothing
        If porte Is Nothing Then Lancer()
        porte.Invoke(New MethodInvoker(Sub()
                                           erreurs.Clear()
                                           Boites.Clear()
                                           Repondre(DialogResult.OK)
                                           Try
                                               corps()
                                               If erreurs.Count > 0 Then Throw erreurs(0)
                                           Catch ex As Exception
                                               echec = ex
                                           End Try
                                           ' The stand-in ends with the test: the port closes first.
                                           If RBT_2300PC.My.MyProject.Forms.m_Form1 IsNot Nothing Then F.pGPS.Stop()
                                       End Sub))
        If echec IsNot Nothing Then ExceptionDispatchInfo.Capture(echec).Throw()
    End Sub

    ''' <summary>Runs clic, which opens fenetre (modal), then corps in that window, then closes it.</summary>
    Public Sub Dans(ByVal fenetre As Form, ByVal clic As Action, ByVal corps As Action)
        Dim echec As Exception = Nothing
        AddHandler fenetre.Shown, Sub()
                                      Try
                                          corps()
                                      Catch ex As Exception
                                          echec = ex
                                      End Try
                                      fenetre.Close()
                                  End Sub
        clic()
        If echec IsNot Nothing Then ExceptionDispatchInfo.Capture(echec).Throw()
    End Sub

    ''' <summary>Lets the program run until the condition holds; False if it still fails after ms.</summary>
    Public Function Attendre(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 10000) As Boolean
        Dim fin = Environment.TickCount + ms
        Do Until condition()
            If Environment.TickCount > fin OrElse erreurs.Count > 0 Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>Lets the program run for ms.</summary>
    Public Sub Patienter(ByVal ms As Integer)
        Attendre(Function() False, ms)
    End Sub

    ''' <summary>From now on each message box is answered so (at the start of a test: OK).</summary>
    Public Sub Repondre(ByVal r As DialogResult)
        reponse = r
    End Sub

    ''' <summary>The next file dialog of this kind is answered with this path, as if typed.</summary>
    Public Sub Choisir(ByVal dialogue As FileDialog, ByVal chemin As String)
        fichier = dialogue
        choix = chemin
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each boite In Application.OpenForms.Cast(Of Form)().ToList()
            If boite.GetType().Name = "MessageBoxForm" AndAlso vues.Add(boite) Then
                Boites.Add(CStr(boite.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(boite)))
                boite.DialogResult = reponse
            ElseIf boite.GetType().Name = "DialogForm" AndAlso fichier IsNot Nothing AndAlso vues.Add(boite) Then
                GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fichier).Text = choix
                fichier = Nothing
                CType(boite.AcceptButton, Button).PerformClick()
            End If
        Next
    End Sub

    ''' <summary>Form1's default instance, as the program reaches it.</summary>
    Public ReadOnly Property F As Form1
        Get
            Return RBT_2300PC.My.MyProject.Forms.Form1
        End Get
    End Property

    ''' <summary>
    ''' A new start of the program: ends the running one, writes pref.txt beside the exe ("PORT
    ''' FORMAT MULTI" after the dump folder; none: pref.txt stays) and shows Form1, whose Load reads it.
    ''' </summary>
    Public Function Demarrer(ByVal port As String, Optional ByVal options As String = "OZI X24") As Form1
        If port IsNot Nothing Then
            File.WriteAllText(Path.Combine(Dossier, "pref.txt"), Dumps & vbLf & port & " " & options & vbLf)
        End If
        With RBT_2300PC.My.MyProject.Forms
            If .m_Form1 IsNot Nothing Then .m_Form1.pGPS.Stop()
            .Form1 = Nothing
            .NMEA = Nothing
            .prefer = Nothing
        End With
        F.Show()
        Return F
    End Function
End Module
