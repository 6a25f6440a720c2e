' A preferences form that picks a dump folder through a save dialog and reads an options line from
' TextBox_COM. It pushes both into Form1's shared fields (dump_path, sortie_def, multi_def) and
' its combo boxes. On load, the first line of pref.txt beside the executable sets the folder.
' Clicking dir rewrites that file.
Imports System.IO

Public Class prefer

    ''' <summary>
    ''' Base folder for pref.txt; kill_save appends its file name directly, so that name must begin
    ''' with a separator.
    ''' </summary>
    Public cheminCourant As String = Path.GetDirectoryName(Application.ExecutablePath)

    Private Sub dir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dir.Click

        Dim nb_parties As Integer
        Dim chemin As String = ""

        SaveFileDialog1.FileName = "rien_ecrire_ici.txt"

        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        Dim savefil As String = SaveFileDialog1.FileName

        ' Only the folder is kept, with its trailing separator (the system's: "\" on Windows, "/"
        ' under Mono): "C:\dumps\rien_ecrire_ici.txt" has 3 parts, and 28 - 19 = 9 gives "C:\dumps\".
        nb_parties = savefil.Split(Path.DirectorySeparatorChar).Length
        Dim longueur_dossier As Integer = savefil.Length - _
            savefil.Split(Path.DirectorySeparatorChar)(nb_parties - 1).Length
        chemin = savefil.Substring(0, longueur_dossier)
        Dirname.Text = chemin

        Form1.dump_path = chemin

        Try
            ' Tokens are split on single spaces: "COM3 GPX 24" gives GPX here and 24 below. Fewer
            ' tokens raise an index error, so the Catch sets the default without touching the
            ' combo box.
            Select Case TextBox_COM.Text.Split(" "c)(1)
                Case "NMEA"
                    Form1.sortie_def = "NMEA"
                    Form1.sortie.SelectedIndex = 2
                Case "GPX"
                    Form1.sortie_def = "GPX"
                    Form1.sortie.SelectedIndex = 1
                Case Else
                    Form1.sortie_def = "OZI"
                    Form1.sortie.SelectedIndex = 0
            End Select
        Catch
            Form1.sortie_def = "OZI"
        End Try

        Try
            ' Any third token other than 1, 24 or X maps to X24.
            Select Case TextBox_COM.Text.Split(" "c)(2)
                Case "1"
                    Form1.multi_def = "1"
                    Form1.multi.SelectedIndex = 0
                Case "24"
                    Form1.multi_def = "24"
                    Form1.multi.SelectedIndex = 1
                Case "X"
                    Form1.multi_def = "X"
                    Form1.multi.SelectedIndex = 2
                Case Else
                    Form1.multi_def = "X24"
                    Form1.multi.SelectedIndex = 3
            End Select
        Catch
            Form1.multi_def = "X24"
        End Try

        ' Stores the folder on line one and the raw options text on line two; loading reads only
        ' line one.
        kill_save(chemin & vbCrLf & TextBox_COM.Text)

    End Sub

    Private Sub prefer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        BtOuvrePref()
    End Sub
    Private Sub BtOuvrePref()

        Dim fichier As StreamReader = Nothing
        Try
            ' A missing or unreadable file lands in the Catch, which uses the executable's folder.
            fichier = New StreamReader(cheminCourant & "\pref.txt")
            Dim chemin As String = fichier.ReadLine()
            ' An empty file makes ReadLine return Nothing, which VB treats as equal to "", so it
            ' also falls back.
            If chemin = "" Then
                chemin = cheminCourant
            End If
            Form1.dump_path = chemin
            Dirname.Text = chemin
        Catch
            Dirname.Text = cheminCourant
            Form1.dump_path = cheminCourant
        Finally

            If Not fichier Is Nothing Then
                fichier.Close()
            End If

        End Try

    End Sub


    Public Sub kill_save(ByVal texte As String, Optional ByVal Fichier As String = "\pref.txt")
        ' False overwrites the file. Only write and close errors are swallowed; an error opening
        ' it reaches the caller.
        Dim objWriter As New StreamWriter(cheminCourant & Fichier, False)
        Try
            objWriter.WriteLine(texte)
            objWriter.Close()
        Catch
            ' erreur
        End Try
    End Sub

End Class
