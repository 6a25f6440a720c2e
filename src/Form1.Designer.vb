<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BOU_Start = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.LST_Ports = New System.Windows.Forms.ComboBox()
        Me.dump = New System.Windows.Forms.Button()
        Me.mode = New System.Windows.Forms.ComboBox()
        Me.pas = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Efface = New System.Windows.Forms.Button()
        Me.prog_conf = New System.Windows.Forms.Button()
        Me.Stop_Full = New System.Windows.Forms.ComboBox()
        Me.SB_GPS = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pourcentage = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.sortie = New System.Windows.Forms.ComboBox()
        Me.multi = New System.Windows.Forms.ComboBox()
        Me.prefs = New System.Windows.Forms.Button()
        Me.PAN_Alerte = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BOU_Start
        '
        Me.BOU_Start.BackColor = System.Drawing.Color.DodgerBlue
        Me.BOU_Start.Enabled = False
        Me.BOU_Start.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BOU_Start.ForeColor = System.Drawing.Color.White
        Me.BOU_Start.Location = New System.Drawing.Point(3, 26)
        Me.BOU_Start.Name = "BOU_Start"
        Me.BOU_Start.Size = New System.Drawing.Size(59, 34)
        Me.BOU_Start.TabIndex = 0
        Me.BOU_Start.Text = "OPEN"
        Me.BOU_Start.UseVisualStyleBackColor = False
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.BackColor = System.Drawing.Color.Lavender
        Me.ListBox1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ListBox1.Items.AddRange(New Object() {"1- sélectionner le port, puis l'ouvrir  ...", "2- appuyer sur (LISTE).", "3- sélectionner un fichier dans la liste", "4- les fichiers OZI générés sont rangés à la", "    racine ""mon appareil Windows ...""", "5- ERASE efface toute la mémoire du RBT2300""", "    (30 sec environ)", "6- SET programme la conf choisie :", "    (pas échant. mode, stop si plein/overwrite)"})
        Me.ListBox1.Location = New System.Drawing.Point(3, 105)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(253, 225)
        Me.ListBox1.TabIndex = 2
        '
        'LST_Ports
        '
        Me.LST_Ports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LST_Ports.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LST_Ports.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LST_Ports.ForeColor = System.Drawing.Color.Black
        Me.LST_Ports.Location = New System.Drawing.Point(65, 26)
        Me.LST_Ports.Name = "LST_Ports"
        Me.LST_Ports.Size = New System.Drawing.Size(87, 21)
        Me.LST_Ports.TabIndex = 7
        '
        'dump
        '
        Me.dump.BackColor = System.Drawing.Color.Indigo
        Me.dump.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dump.ForeColor = System.Drawing.Color.White
        Me.dump.Location = New System.Drawing.Point(3, 66)
        Me.dump.Name = "dump"
        Me.dump.Size = New System.Drawing.Size(59, 33)
        Me.dump.TabIndex = 16
        Me.dump.Text = "LISTE"
        Me.dump.UseVisualStyleBackColor = False
        '
        'mode
        '
        Me.mode.BackColor = System.Drawing.Color.Bisque
        Me.mode.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.mode.Items.AddRange(New Object() {"0 TP", "1 TPA", "2 TPAV"})
        Me.mode.Location = New System.Drawing.Point(191, 40)
        Me.mode.Name = "mode"
        Me.mode.Size = New System.Drawing.Size(61, 21)
        Me.mode.TabIndex = 26
        '
        'pas
        '
        Me.pas.BackColor = System.Drawing.Color.Bisque
        Me.pas.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.pas.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "35", "36", "37", "38", "39", "40", "41", "42", "43", "44", "45", "46", "47", "48", "49", "50", "51", "52", "53", "54", "55", "56", "57", "58", "59", "60"})
        Me.pas.Location = New System.Drawing.Point(191, 22)
        Me.pas.Name = "pas"
        Me.pas.Size = New System.Drawing.Size(61, 21)
        Me.pas.TabIndex = 27
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TextBox1.Location = New System.Drawing.Point(3, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(167, 20)
        Me.TextBox1.TabIndex = 28
        Me.TextBox1.Text = "appuyez sur OPEN puis LISTE ..."
        '
        'Efface
        '
        Me.Efface.BackColor = System.Drawing.Color.Magenta
        Me.Efface.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Efface.ForeColor = System.Drawing.Color.White
        Me.Efface.Location = New System.Drawing.Point(126, 66)
        Me.Efface.Name = "Efface"
        Me.Efface.Size = New System.Drawing.Size(54, 33)
        Me.Efface.TabIndex = 31
        Me.Efface.Text = " ERASE"
        Me.Efface.UseVisualStyleBackColor = False
        '
        'prog_conf
        '
        Me.prog_conf.BackColor = System.Drawing.Color.Peru
        Me.prog_conf.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prog_conf.ForeColor = System.Drawing.Color.White
        Me.prog_conf.Location = New System.Drawing.Point(188, 66)
        Me.prog_conf.Name = "prog_conf"
        Me.prog_conf.Size = New System.Drawing.Size(64, 34)
        Me.prog_conf.TabIndex = 32
        Me.prog_conf.Text = " SET"
        Me.prog_conf.UseVisualStyleBackColor = False
        '
        'Stop_Full
        '
        Me.Stop_Full.BackColor = System.Drawing.Color.Bisque
        Me.Stop_Full.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Stop_Full.Items.AddRange(New Object() {"overwrite", "Stop Full"})
        Me.Stop_Full.Location = New System.Drawing.Point(191, 3)
        Me.Stop_Full.Name = "Stop_Full"
        Me.Stop_Full.Size = New System.Drawing.Size(61, 21)
        Me.Stop_Full.TabIndex = 35
        '
        'SB_GPS
        '
        Me.SB_GPS.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.SB_GPS.Location = New System.Drawing.Point(3, 334)
        Me.SB_GPS.Name = "SB_GPS"
        Me.SB_GPS.Size = New System.Drawing.Size(225, 15)
        Me.SB_GPS.TabIndex = 49
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label1.Location = New System.Drawing.Point(155, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 16)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "sec"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label2.Location = New System.Drawing.Point(154, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 16)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "mode"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pourcentage
        '
        Me.pourcentage.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.pourcentage.Location = New System.Drawing.Point(79, 42)
        Me.pourcentage.Name = "pourcentage"
        Me.pourcentage.Size = New System.Drawing.Size(54, 16)
        Me.pourcentage.TabIndex = 51
        Me.pourcentage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label3.Location = New System.Drawing.Point(65, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 16)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "mem libre"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'sortie
        '
        Me.sortie.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.sortie.Items.AddRange(New Object() {"OZI", "GPX", "NMEA"})
        Me.sortie.Location = New System.Drawing.Point(68, 61)
        Me.sortie.Name = "sortie"
        Me.sortie.Size = New System.Drawing.Size(55, 21)
        Me.sortie.TabIndex = 38
        '
        'multi
        '
        Me.multi.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.multi.Items.AddRange(New Object() {"1", "24", "X", "X24"})
        Me.multi.Location = New System.Drawing.Point(68, 80)
        Me.multi.Name = "multi"
        Me.multi.Size = New System.Drawing.Size(55, 21)
        Me.multi.TabIndex = 45
        '
        'prefs
        '
        Me.prefs.Location = New System.Drawing.Point(132, 71)
        Me.prefs.Name = "prefs"
        Me.prefs.Size = New System.Drawing.Size(48, 23)
        Me.prefs.TabIndex = 54
        Me.prefs.Text = "pref..."
        Me.prefs.UseVisualStyleBackColor = True
        '
        'PAN_Alerte
        '
        Me.PAN_Alerte.FlatAppearance.BorderSize = 0
        Me.PAN_Alerte.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PAN_Alerte.Location = New System.Drawing.Point(243, 334)
        Me.PAN_Alerte.Name = "PAN_Alerte"
        Me.PAN_Alerte.Size = New System.Drawing.Size(13, 10)
        Me.PAN_Alerte.TabIndex = 55
        Me.PAN_Alerte.Text = "Button2"
        Me.PAN_Alerte.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(259, 383)
        Me.Controls.Add(Me.PAN_Alerte)
        Me.Controls.Add(Me.multi)
        Me.Controls.Add(Me.sortie)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SB_GPS)
        Me.Controls.Add(Me.Stop_Full)
        Me.Controls.Add(Me.prog_conf)
        Me.Controls.Add(Me.Efface)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.pas)
        Me.Controls.Add(Me.mode)
        Me.Controls.Add(Me.dump)
        Me.Controls.Add(Me.LST_Ports)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.BOU_Start)
        Me.Controls.Add(Me.prefs)
        Me.Controls.Add(Me.pourcentage)
        Me.Name = "Form1"
        Me.Text = "RBT2300"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BOU_Start As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents LST_Ports As System.Windows.Forms.ComboBox
    Friend WithEvents dump As System.Windows.Forms.Button
    Friend WithEvents mode As System.Windows.Forms.ComboBox
    Friend WithEvents pas As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Efface As System.Windows.Forms.Button
    Friend WithEvents prog_conf As System.Windows.Forms.Button
    Friend WithEvents Stop_Full As System.Windows.Forms.ComboBox
    Friend WithEvents SB_GPS As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pourcentage As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents sortie As System.Windows.Forms.ComboBox
    Friend WithEvents multi As System.Windows.Forms.ComboBox
    Friend WithEvents prefs As System.Windows.Forms.Button
    Friend WithEvents PAN_Alerte As System.Windows.Forms.Button

End Class
