''' <summary>The pref... dialog, pref.txt and MMI.txt beside the exe.</summary>
Public Class PreferTests

    <Fact>
    Public Sub Dir_choisit_le_dossier_les_options_et_ecrit_pref_txt_que_relit_le_demarrage()
        ' A folder ending with /, the form in which dump_path and Dirname are expected afterwards.
        Dim choisi = Path.Combine(Path.GetTempPath(), "rbt2300-prefs") & "/"
        Directory.CreateDirectory(choisi)
        Sur(Sub()
                Dim f = Demarrer("/tmp/rbt2300-essai/ttyP", "NMEA X")
                f.sortie.SelectedIndex = 0
                f.multi.SelectedIndex = 0
                Dim p = RBT_2300PC.My.MyProject.Forms.prefer
                Dans(p, Sub() f.prefs.PerformClick(),
                     Sub()
                         Assert.Equal(Dumps, p.Dirname.Text)
                         Assert.Equal("/tmp/rbt2300-essai/ttyP NMEA X", p.TextBox_COM.Text)
                         ' The save dialog is answered with a file name inside that folder; only
                         ' the folder is expected to be kept.
                         Choisir(p.SaveFileDialog1, choisi & "rien_ecrire_ici.txt")
                         p.dir.PerformClick()
                     End Sub)
                Assert.Equal(choisi, f.dump_path)
                Assert.Equal(choisi, p.Dirname.Text)
                Assert.Equal({"NMEA", "X"}, {f.sortie.SelectedItem, f.multi.SelectedItem})
                ' pref.txt holds the dump folder, then the port and options, the same layout
                ' Demarrer writes.
                Assert.Equal({choisi, "/tmp/rbt2300-essai/ttyP NMEA X"}, File.ReadAllLines(Path.Combine(Dossier, "pref.txt")))
                ' Nothing is passed, so pref.txt stays as the dialog wrote it, and the new start
                ' must read it back without a message box.
                f = Demarrer(Nothing)
                Assert.Empty(Boites)
                Assert.Equal(choisi, f.dump_path)
                Assert.Equal("/tmp/rbt2300-essai/ttyP", f.LST_Ports.SelectedItem)
                Assert.Equal({"NMEA", "X"}, {f.sortie.SelectedItem, f.multi.SelectedItem})
            End Sub)
    End Sub

    <Fact>
    Public Sub MMI_txt_remplace_les_textes()
        ' Numbering the 31 lines lets each expected text show which MMI.txt line feeds which
        ' control.
        Dim textes = Enumerable.Range(1, 31).Select(Function(i) "texte " & i).ToArray()
        File.WriteAllLines(Path.Combine(Dossier, "MMI.txt"), textes)
        Try
            Sur(Sub()
                    Dim f = Demarrer("/tmp/rbt2300-essai/ttyM")
                    Assert.Equal({"texte 1", "texte 2", "texte 4", "texte 5", "texte 6", "texte 18"},
                                 {f.TextBox1.Text, f.BOU_Start.Text, f.dump.Text, f.Efface.Text, f.prog_conf.Text, f.Label3.Text})
                    Assert.Equal(textes.Skip(18).Take(9), f.ListBox1.Items.Cast(Of String)())
                    Assert.Equal(String.Join(vbCrLf, "texte 28", "texte 29", "texte 30", "", "texte 31"), RBT_2300PC.My.MyProject.Forms.prefer.Label1.Text)
                End Sub)
        Finally
            ' Removed even when the test fails, so later starts in this folder don't pick up these
            ' texts.
            File.Delete(Path.Combine(Dossier, "MMI.txt"))
        End Try
    End Sub

End Class
