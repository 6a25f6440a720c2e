''' <summary>
''' A start from a written pref.txt, with geoid.pbm beside the exe, must show no message box and
''' must load the port, the output options, the dump folder and the geoid data.
''' </summary>
Public Class DemarrageTests

    <Fact>
    Public Sub Le_demarrage_lit_geoid_pbm_et_pref_txt()
        Sur(Sub()
                Dim f = Demarrer("/tmp/rbt2300-essai/ttyX", "GPX 24")
                Assert.Empty(Boites)
                Assert.Equal(46.0, f.geoide(2, 48))
                Assert.Equal("/tmp/rbt2300-essai/ttyX", f.LST_Ports.Items(0))
                Assert.Equal(0, f.LST_Ports.SelectedIndex)
                Assert.Equal("GPX", f.sortie.SelectedItem)
                Assert.Equal("24", f.multi.SelectedItem)
                Assert.Equal(Dumps, f.dump_path)
            End Sub)
    End Sub

End Class
