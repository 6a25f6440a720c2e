<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class prefer
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DirectorySearcher1 = New System.DirectoryServices.DirectorySearcher()
        Me.dir = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Dirname = New System.Windows.Forms.TextBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_COM = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'DirectorySearcher1
        '
        Me.DirectorySearcher1.ClientTimeout = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerPageTimeLimit = System.TimeSpan.Parse("-00:00:01")
        Me.DirectorySearcher1.ServerTimeLimit = System.TimeSpan.Parse("-00:00:01")
        '
        'dir
        '
        Me.dir.Location = New System.Drawing.Point(14, 17)
        Me.dir.Name = "dir"
        Me.dir.Size = New System.Drawing.Size(45, 22)
        Me.dir.TabIndex = 0
        Me.dir.Text = "Dir..."
        Me.dir.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Dirname
        '
        Me.Dirname.BackColor = System.Drawing.Color.White
        Me.Dirname.Cursor = System.Windows.Forms.Cursors.No
        Me.Dirname.Enabled = False
        Me.Dirname.ForeColor = System.Drawing.Color.Black
        Me.Dirname.Location = New System.Drawing.Point(69, 21)
        Me.Dirname.Name = "Dirname"
        Me.Dirname.Size = New System.Drawing.Size(179, 20)
        Me.Dirname.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(47, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(198, 88)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "cliquez sur Dir..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "sélectionnez un emplacement où" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ranger les dumps." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(ne pas changer le nom du fic" & _
            "hier)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(46, 211)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(199, 19)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "http://www.gpslogger.example/RBT_2300"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TextBox_COM
        '
        Me.TextBox_COM.BackColor = System.Drawing.Color.White
        Me.TextBox_COM.Cursor = System.Windows.Forms.Cursors.No
        Me.TextBox_COM.Enabled = False
        Me.TextBox_COM.ForeColor = System.Drawing.Color.Black
        Me.TextBox_COM.Location = New System.Drawing.Point(34, 153)
        Me.TextBox_COM.Name = "TextBox_COM"
        Me.TextBox_COM.Size = New System.Drawing.Size(124, 20)
        Me.TextBox_COM.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(164, 156)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 19)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "<-- pref.txt"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'prefer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox_COM)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Dirname)
        Me.Controls.Add(Me.dir)
        Me.Name = "prefer"
        Me.Text = "preferences ..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DirectorySearcher1 As System.DirectoryServices.DirectorySearcher
    Friend WithEvents dir As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Dirname As System.Windows.Forms.TextBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_COM As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
