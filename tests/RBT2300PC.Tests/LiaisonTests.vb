''' <summary>OPEN / CLOSE, LISTE, SET and ERASE against the stand-in over the pty.</summary>
Public Class LiaisonTests

    ''' <summary>A fresh start on the stand-in's port, then OPEN and its LOG108 reply.</summary>
    Friend Shared Function Ouvrir(ByVal rbt As Simulateur, Optional ByVal options As String = "OZI X24") As Form1
        Return Ouvrir(Demarrer(rbt.Port, options))
    End Function

    ''' <summary>OPEN in the running program, then its LOG108 reply.</summary>
    Friend Shared Function Ouvrir(ByVal f As Form1) As Form1
        f.BOU_Start.PerformClick()
        ' The second condition covers a logger with no files, as after ERASE, where nb_fichiers
        ' stays 0 but the LOG108 reply still fills pas.
        Assert.True(Attendre(Function() f.nb_fichiers > 0 OrElse f.pas.SelectedIndex >= 0), "no LOG108")
        Return f
    End Function

    Friend Shared Sub Lister(ByVal f As Form1, ByVal n As Integer)
        f.dump.PerformClick()
        ' The percentage label is awaited along with the item count, so a listing counts as done
        ' only when both are filled.
        Assert.True(Attendre(Function() f.ListBox1.Items.Count = n AndAlso f.pourcentage.Text <> ""), "listed: " & f.ListBox1.Items.Count)
    End Sub

    <Fact>
    Public Sub OPEN_lit_la_configuration_et_CLOSE_ferme_le_port()
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = Ouvrir(rbt)
                    ' These values come from the stub's LOG108 reply, which is built from the
                    ' example track's config line and its three file lines.
                    Assert.Equal("5", f.pas.SelectedItem)
                    Assert.Equal("2 TPAV", f.mode.SelectedItem)
                    Assert.Equal("overwrite", f.Stop_Full.SelectedItem)
                    Assert.Equal(3, f.nb_fichiers)
                    Assert.True(f.pGPS.IsRunning)
                    ' A second click on the same button is CLOSE: the port stops and the button
                    ' reads OPEN again.
                    f.BOU_Start.PerformClick()
                    Assert.False(f.pGPS.IsRunning)
                    Assert.Equal("OPEN", f.BOU_Start.Text)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub OPEN_sur_un_port_qui_ne_s_ouvre_pas_montre_l_erreur()
        Sur(Sub()
                ' No such path exists, so the port can't open; the test expects a message box, an
                ' error mark in the status line and the button left usable.
                Dim f = Demarrer("/tmp/rbt2300-pas-de-port")
                f.BOU_Start.PerformClick()
                Assert.NotEmpty(Boites)
                Assert.StartsWith("!> ", f.SB_GPS.Text)
                Assert.True(f.BOU_Start.Enabled)
                Assert.False(f.pGPS.IsRunning)
            End Sub)
    End Sub

    <Fact>
    Public Sub LISTE_montre_les_fichiers_et_la_memoire_libre()
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = Ouvrir(rbt)
                    Lister(f, 3)
                    ' Each item reads index_day,address,mode,fixes, and the addresses agree with
                    ' the stub's record size: 14 mode-2 records of 12 + 4 x 2 = 20 bytes fill 0 to
                    ' 279, so file 1 starts at 280, and its 5 records end at 380.
                    Assert.Equal({"0_20261214,0,2,14", "1_20261214,280,2,5", "2_20261215,380,0,23"}, f.ListBox1.Items.Cast(Of String)())
                    Assert.Equal("100%", f.pourcentage.Text)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Un_clic_dans_la_liste_avant_LISTE_n_empeche_pas_le_listing()
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = Demarrer(rbt.Port)
                    ' Before OPEN the click gets exactly one message box; Ouvrir(f) then opens on
                    ' this same form rather than making a new start.
                    f.ListBox1.SelectedIndex = 0
                    Assert.Single(Boites)
                    Lister(Ouvrir(f), 3)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SET_programme_la_configuration_que_montre_l_OPEN_suivant()
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = Ouvrir(rbt)
                    ' Indexes 9, 1 and 1 are expected back as 10, 1 TPA and Stop Full: the stub
                    ' keeps them from PROY104 and reports them in the next LOG108.
                    f.pas.SelectedIndex = 9
                    f.mode.SelectedIndex = 1
                    f.Stop_Full.SelectedIndex = 1
                    f.prog_conf.PerformClick()
                    Assert.Single(Boites)
                    ' Leaves time for the SET line to reach the stub before the restart in Ouvrir
                    ' stops the port.
                    Patienter(500)
                    f = Ouvrir(rbt)
                    Assert.Equal("10", f.pas.SelectedItem)
                    Assert.Equal("1 TPA", f.mode.SelectedItem)
                    Assert.Equal("Stop Full", f.Stop_Full.SelectedItem)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ERASE_vide_la_liste()
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = Ouvrir(rbt)
                    ' PROY109 with -1 makes the stub drop its files and empty its memory.
                    f.Efface.PerformClick()
                    Assert.Equal("100%", f.pourcentage.Text)
                    Patienter(500)
                    f.dump.PerformClick()
                    ' With nothing to list there is no item count to wait for, so the test just
                    ' lets a second pass.
                    Patienter(1000)
                    Assert.Empty(f.ListBox1.Items)
                    Assert.Equal(0, Ouvrir(rbt).nb_fichiers)
                End Sub)
        End Using
    End Sub

End Class
