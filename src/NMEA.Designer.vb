<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NMEA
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
        Me.muet = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label_geoid = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label_NbSat = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label_Altitude = New System.Windows.Forms.Label
        Me.Label_geoid_calc = New System.Windows.Forms.Label
        Me.Label_S2 = New System.Windows.Forms.Label
        Me.Label_S1 = New System.Windows.Forms.Label
        Me.Label_S0 = New System.Windows.Forms.Label
        Me.Label_S3 = New System.Windows.Forms.Label
        Me.Label_S13 = New System.Windows.Forms.Label
        Me.Label_S12 = New System.Windows.Forms.Label
        Me.Label_S11 = New System.Windows.Forms.Label
        Me.Label_S10 = New System.Windows.Forms.Label
        Me.Label_S23 = New System.Windows.Forms.Label
        Me.Label_S22 = New System.Windows.Forms.Label
        Me.Label_S21 = New System.Windows.Forms.Label
        Me.Label_S20 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label_PDOP = New System.Windows.Forms.Label
        Me.Label_VDOP = New System.Windows.Forms.Label
        Me.Label_HDOP = New System.Windows.Forms.Label
        Me.MouseOn = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'muet
        '
        Me.muet.Location = New System.Drawing.Point(131, 12)
        Me.muet.Name = "muet"
        Me.muet.Size = New System.Drawing.Size(83, 32)
        Me.muet.TabIndex = 0
        Me.muet.Text = "GM OFF"
        Me.muet.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(12, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "GEOID mesuré/calculé"
        '
        'Label_geoid
        '
        Me.Label_geoid.AutoSize = True
        Me.Label_geoid.BackColor = System.Drawing.Color.White
        Me.Label_geoid.Location = New System.Drawing.Point(148, 62)
        Me.Label_geoid.Name = "Label_geoid"
        Me.Label_geoid.Size = New System.Drawing.Size(10, 13)
        Me.Label_geoid.TabIndex = 2
        Me.Label_geoid.Text = "-"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(92, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "NbSat"
        '
        'Label_NbSat
        '
        Me.Label_NbSat.AutoSize = True
        Me.Label_NbSat.BackColor = System.Drawing.Color.White
        Me.Label_NbSat.Location = New System.Drawing.Point(148, 91)
        Me.Label_NbSat.Name = "Label_NbSat"
        Me.Label_NbSat.Size = New System.Drawing.Size(10, 13)
        Me.Label_NbSat.TabIndex = 4
        Me.Label_NbSat.Text = "-"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(87, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Altitude"
        '
        'Label_Altitude
        '
        Me.Label_Altitude.AutoSize = True
        Me.Label_Altitude.BackColor = System.Drawing.Color.White
        Me.Label_Altitude.Location = New System.Drawing.Point(148, 117)
        Me.Label_Altitude.Name = "Label_Altitude"
        Me.Label_Altitude.Size = New System.Drawing.Size(13, 13)
        Me.Label_Altitude.TabIndex = 6
        Me.Label_Altitude.Text = "- "
        '
        'Label_geoid_calc
        '
        Me.Label_geoid_calc.AutoSize = True
        Me.Label_geoid_calc.BackColor = System.Drawing.Color.White
        Me.Label_geoid_calc.Location = New System.Drawing.Point(184, 62)
        Me.Label_geoid_calc.Name = "Label_geoid_calc"
        Me.Label_geoid_calc.Size = New System.Drawing.Size(10, 13)
        Me.Label_geoid_calc.TabIndex = 9
        Me.Label_geoid_calc.Text = "-"
        '
        'Label_S2
        '
        Me.Label_S2.AutoSize = True
        Me.Label_S2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S2.ForeColor = System.Drawing.Color.Gray
        Me.Label_S2.Location = New System.Drawing.Point(21, 209)
        Me.Label_S2.Name = "Label_S2"
        Me.Label_S2.Size = New System.Drawing.Size(15, 13)
        Me.Label_S2.TabIndex = 15
        Me.Label_S2.Text = "--"
        '
        'Label_S1
        '
        Me.Label_S1.AutoSize = True
        Me.Label_S1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S1.ForeColor = System.Drawing.Color.Gray
        Me.Label_S1.Location = New System.Drawing.Point(21, 196)
        Me.Label_S1.Name = "Label_S1"
        Me.Label_S1.Size = New System.Drawing.Size(15, 13)
        Me.Label_S1.TabIndex = 13
        Me.Label_S1.Text = "--"
        '
        'Label_S0
        '
        Me.Label_S0.AutoSize = True
        Me.Label_S0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S0.ForeColor = System.Drawing.Color.Gray
        Me.Label_S0.Location = New System.Drawing.Point(21, 183)
        Me.Label_S0.Name = "Label_S0"
        Me.Label_S0.Size = New System.Drawing.Size(15, 13)
        Me.Label_S0.TabIndex = 11
        Me.Label_S0.Text = "--"
        '
        'Label_S3
        '
        Me.Label_S3.AutoSize = True
        Me.Label_S3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S3.ForeColor = System.Drawing.Color.Gray
        Me.Label_S3.Location = New System.Drawing.Point(21, 222)
        Me.Label_S3.Name = "Label_S3"
        Me.Label_S3.Size = New System.Drawing.Size(15, 13)
        Me.Label_S3.TabIndex = 17
        Me.Label_S3.Text = "--"
        '
        'Label_S13
        '
        Me.Label_S13.AutoSize = True
        Me.Label_S13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S13.ForeColor = System.Drawing.Color.Gray
        Me.Label_S13.Location = New System.Drawing.Point(21, 274)
        Me.Label_S13.Name = "Label_S13"
        Me.Label_S13.Size = New System.Drawing.Size(15, 13)
        Me.Label_S13.TabIndex = 21
        Me.Label_S13.Text = "--"
        '
        'Label_S12
        '
        Me.Label_S12.AutoSize = True
        Me.Label_S12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S12.ForeColor = System.Drawing.Color.Gray
        Me.Label_S12.Location = New System.Drawing.Point(21, 261)
        Me.Label_S12.Name = "Label_S12"
        Me.Label_S12.Size = New System.Drawing.Size(15, 13)
        Me.Label_S12.TabIndex = 20
        Me.Label_S12.Text = "--"
        '
        'Label_S11
        '
        Me.Label_S11.AutoSize = True
        Me.Label_S11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S11.ForeColor = System.Drawing.Color.Gray
        Me.Label_S11.Location = New System.Drawing.Point(21, 248)
        Me.Label_S11.Name = "Label_S11"
        Me.Label_S11.Size = New System.Drawing.Size(15, 13)
        Me.Label_S11.TabIndex = 19
        Me.Label_S11.Text = "--"
        '
        'Label_S10
        '
        Me.Label_S10.AutoSize = True
        Me.Label_S10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S10.ForeColor = System.Drawing.Color.Gray
        Me.Label_S10.Location = New System.Drawing.Point(21, 235)
        Me.Label_S10.Name = "Label_S10"
        Me.Label_S10.Size = New System.Drawing.Size(15, 13)
        Me.Label_S10.TabIndex = 18
        Me.Label_S10.Text = "--"
        '
        'Label_S23
        '
        Me.Label_S23.AutoSize = True
        Me.Label_S23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S23.ForeColor = System.Drawing.Color.Gray
        Me.Label_S23.Location = New System.Drawing.Point(21, 326)
        Me.Label_S23.Name = "Label_S23"
        Me.Label_S23.Size = New System.Drawing.Size(15, 13)
        Me.Label_S23.TabIndex = 25
        Me.Label_S23.Text = "--"
        '
        'Label_S22
        '
        Me.Label_S22.AutoSize = True
        Me.Label_S22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S22.ForeColor = System.Drawing.Color.Gray
        Me.Label_S22.Location = New System.Drawing.Point(21, 313)
        Me.Label_S22.Name = "Label_S22"
        Me.Label_S22.Size = New System.Drawing.Size(15, 13)
        Me.Label_S22.TabIndex = 24
        Me.Label_S22.Text = "--"
        '
        'Label_S21
        '
        Me.Label_S21.AutoSize = True
        Me.Label_S21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S21.ForeColor = System.Drawing.Color.Gray
        Me.Label_S21.Location = New System.Drawing.Point(21, 300)
        Me.Label_S21.Name = "Label_S21"
        Me.Label_S21.Size = New System.Drawing.Size(15, 13)
        Me.Label_S21.TabIndex = 23
        Me.Label_S21.Text = "--"
        '
        'Label_S20
        '
        Me.Label_S20.AutoSize = True
        Me.Label_S20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_S20.ForeColor = System.Drawing.Color.Gray
        Me.Label_S20.Location = New System.Drawing.Point(21, 287)
        Me.Label_S20.Name = "Label_S20"
        Me.Label_S20.Size = New System.Drawing.Size(15, 13)
        Me.Label_S20.TabIndex = 22
        Me.Label_S20.Text = "--"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(21, 148)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(108, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "HDOP/VDOP/PDOP"
        '
        'Label_PDOP
        '
        Me.Label_PDOP.AutoSize = True
        Me.Label_PDOP.BackColor = System.Drawing.Color.White
        Me.Label_PDOP.Location = New System.Drawing.Point(216, 148)
        Me.Label_PDOP.Name = "Label_PDOP"
        Me.Label_PDOP.Size = New System.Drawing.Size(10, 13)
        Me.Label_PDOP.TabIndex = 27
        Me.Label_PDOP.Text = "-"
        '
        'Label_VDOP
        '
        Me.Label_VDOP.AutoSize = True
        Me.Label_VDOP.BackColor = System.Drawing.Color.White
        Me.Label_VDOP.Location = New System.Drawing.Point(184, 148)
        Me.Label_VDOP.Name = "Label_VDOP"
        Me.Label_VDOP.Size = New System.Drawing.Size(10, 13)
        Me.Label_VDOP.TabIndex = 29
        Me.Label_VDOP.Text = "-"
        '
        'Label_HDOP
        '
        Me.Label_HDOP.AutoSize = True
        Me.Label_HDOP.BackColor = System.Drawing.Color.White
        Me.Label_HDOP.Location = New System.Drawing.Point(148, 148)
        Me.Label_HDOP.Name = "Label_HDOP"
        Me.Label_HDOP.Size = New System.Drawing.Size(10, 13)
        Me.Label_HDOP.TabIndex = 28
        Me.Label_HDOP.Text = "-"
        '
        'MouseOn
        '
        Me.MouseOn.Location = New System.Drawing.Point(24, 12)
        Me.MouseOn.Name = "MouseOn"
        Me.MouseOn.Size = New System.Drawing.Size(83, 32)
        Me.MouseOn.TabIndex = 30
        Me.MouseOn.Text = "GM ON"
        Me.MouseOn.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gray
        Me.Panel1.Location = New System.Drawing.Point(115, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(10, 10)
        Me.Panel1.TabIndex = 32
        '
        'NMEA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(254, 348)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MouseOn)
        Me.Controls.Add(Me.Label_VDOP)
        Me.Controls.Add(Me.Label_HDOP)
        Me.Controls.Add(Me.Label_PDOP)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label_S23)
        Me.Controls.Add(Me.Label_S22)
        Me.Controls.Add(Me.Label_S21)
        Me.Controls.Add(Me.Label_S20)
        Me.Controls.Add(Me.Label_S13)
        Me.Controls.Add(Me.Label_S12)
        Me.Controls.Add(Me.Label_S11)
        Me.Controls.Add(Me.Label_S10)
        Me.Controls.Add(Me.Label_S3)
        Me.Controls.Add(Me.Label_S2)
        Me.Controls.Add(Me.Label_S1)
        Me.Controls.Add(Me.Label_S0)
        Me.Controls.Add(Me.Label_geoid_calc)
        Me.Controls.Add(Me.Label_Altitude)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label_NbSat)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label_geoid)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.muet)
        Me.Name = "NMEA"
        Me.Text = "NMEA"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents muet As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_geoid As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label_NbSat As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label_Altitude As System.Windows.Forms.Label
    Friend WithEvents Label_geoid_calc As System.Windows.Forms.Label
    Friend WithEvents Label_S2 As System.Windows.Forms.Label
    Friend WithEvents Label_S1 As System.Windows.Forms.Label
    Friend WithEvents Label_S0 As System.Windows.Forms.Label
    Friend WithEvents Label_S3 As System.Windows.Forms.Label
    Friend WithEvents Label_S13 As System.Windows.Forms.Label
    Friend WithEvents Label_S12 As System.Windows.Forms.Label
    Friend WithEvents Label_S11 As System.Windows.Forms.Label
    Friend WithEvents Label_S10 As System.Windows.Forms.Label
    Friend WithEvents Label_S23 As System.Windows.Forms.Label
    Friend WithEvents Label_S22 As System.Windows.Forms.Label
    Friend WithEvents Label_S21 As System.Windows.Forms.Label
    Friend WithEvents Label_S20 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label_PDOP As System.Windows.Forms.Label
    Friend WithEvents Label_VDOP As System.Windows.Forms.Label
    Friend WithEvents Label_HDOP As System.Windows.Forms.Label
    Friend WithEvents MouseOn As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
