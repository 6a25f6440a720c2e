Imports System.Diagnostics
Imports System.Threading

''' <summary>
''' The RBT-2300 stand-in (stubs/RBT2300Stub) on one end of a socat pty pair; Port is the
''' program's end. It plays the example track, or the track text it is given.
''' </summary>
Public Class Simulateur
    Implements IDisposable

    Public Shared ReadOnly Exemple As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/RBT2300Stub/exemple.trk"))
    Public ReadOnly Port As String
    Private ReadOnly dossier As String = Path.Combine(Path.GetTempPath(), "rbt2300-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly processus As New List(Of Process)

    Public Sub New(Optional ByVal piste As String = Nothing)
        Directory.CreateDirectory(dossier)
        Port = Path.Combine(dossier, "ttyRBT")
        Dim logger = Path.Combine(dossier, "logger")
        processus.Add(Process.Start("socat", "pty,rawer,link=" & Port & " pty,rawer,link=" & logger))
        If piste IsNot Nothing Then
            File.WriteAllText(Path.Combine(dossier, "piste.trk"), piste)
            piste = Path.Combine(dossier, "piste.trk")
        End If
        Dim fin = Environment.TickCount + 5000
        While Not File.Exists(logger) AndAlso Environment.TickCount < fin
            Thread.Sleep(20)
        End While
        processus.Add(Process.Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RBT2300Stub.exe") & """ " & logger & " """ & If(piste, Exemple) & """"))
    End Sub

    ''' <summary>Sends a whole frame to the program from the logger's end, as the logger would.</summary>
    Public Sub Envoyer(ByVal trame As String)
        Dim octets = Text.Encoding.ASCII.GetBytes(trame)
        Using logger As New FileStream(Path.Combine(dossier, "logger"), FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            logger.Write(octets, 0, octets.Length)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In Enumerable.Reverse(processus)
            p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(dossier, True)
    End Sub
End Class
