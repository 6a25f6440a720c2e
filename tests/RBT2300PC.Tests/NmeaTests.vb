Imports System.Drawing

''' <summary>Live NMEA from the stand-in in GM mode: status line, alert colour, NMEA window.</summary>
Public Class NmeaTests

    ''' <summary>Clicks the alert square and runs corps in the NMEA window it opens.</summary>
    Private Shared Sub DansNMEA(ByVal f As Form1, ByVal corps As Action(Of NMEA))
        ' The default NMEA instance is taken before the click, so Dans hooks Shown on the window
        ' the click is expected to show.
        Dim fenetre = RBT_2300PC.My.MyProject.Forms.NMEA
        Dans(fenetre, Sub() f.PAN_Alerte.PerformClick(), Sub() corps(fenetre))
    End Sub

    Private Shared Function Barres(ByVal snr As Integer) As String
        ' One bar for every 2 of SNR, rounded down: an SNR of 21 gives 10 bars, and an SNR of 0
        ' gives none.
        Return New String("|"c, snr \ 2)
    End Function

    <Fact>
    Public Sub GM_ON_remplit_la_ligne_d_etat_et_la_fenetre_puis_GM_OFF_amene_le_timeout()
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = LiaisonTests.Ouvrir(rbt)
                    DansNMEA(f, Sub(n)
                                    ' MouseOn turns GM on; the stub then sends GPRMC, GPGGA, GPGSA
                                    ' and GPGSV once a second, so the wait lasts until satellite
                                    ' 29 shows.
                                    n.MouseOn.PerformClick()
                                    Assert.True(Attendre(Function() n.Label_S21.Text.StartsWith("29")), n.Label_S21.Text)
                                    ' The stub sends speed in knots (km/h / 1.852), and the status
                                    ' line shows it back in km/h, with positions to three
                                    ' decimals.
                                    Assert.Equal("48.853; 2.349; 12.0 km/h ; 083000", f.SB_GPS.Text)
                                    Assert.Equal(Color.Chartreuse, f.PAN_Alerte.BackColor)
                                    Assert.Equal(Color.Chartreuse, n.Panel1.BackColor)
                                    ' Label_geoid shows the GGA's geoid height, and
                                    ' Label_geoid_calc shows the program's own geoide at the
                                    ' position, formatted the same way.
                                    Assert.Equal({"47.3", Format(f.geoide(2.3488, 48.85321), "####.0"), "7", "61.5", "1.8", "1.0", "1.5"},
                                                 {n.Label_geoid.Text, n.Label_geoid_calc.Text, n.Label_NbSat.Text, n.Label_Altitude.Text, n.Label_PDOP.Text, n.Label_HDOP.Text, n.Label_VDOP.Text})
                                    Assert.Equal({"02 " & Barres(44), "07 " & Barres(21), "26 " & Barres(24), "29 " & Barres(36), "00 "},
                                                 {n.Label_S0.Text, n.Label_S2.Text, n.Label_S20.Text, n.Label_S21.Text, n.Label_S22.Text})
                                    ' Blue marks the satellites the stub sends as used in its GSA;
                                    ' gray marks the others.
                                    Assert.Equal({Color.Blue, Color.Gray, Color.Gray, Color.Blue, Color.Gray},
                                                 {n.Label_S0.ForeColor, n.Label_S2.ForeColor, n.Label_S20.ForeColor, n.Label_S21.ForeColor, n.Label_S22.ForeColor})
                                    n.muet.PerformClick()
                                    ' After GM off no more sentences come, and within 8 s the
                                    ' status line turns to the timeout text and both squares go
                                    ' red.
                                    Assert.True(Attendre(Function() f.SB_GPS.Text = "Timeout : NMEA OFF ...", 8000), f.SB_GPS.Text)
                                    Assert.Equal(Color.Red, f.PAN_Alerte.BackColor)
                                    Assert.Equal(Color.Red, n.Panel1.BackColor)
                                End Sub)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Un_fix_V_met_le_carre_en_jaune_et_huit_satellites_laissent_les_rangs_vides()
        ' Satellites 11 to 18 have SNR 21 to 28; i Mod 2 marks 11, 13, 15 and 17 as used, so NbSat
        ' is 4, and the stub sends (8 + 3) \ 4 = 2 GSV sentences.
        Dim piste = "file 20261216 1" & vbLf & "fix 17:45:09 43.604521 1.444209 151.0 5.2 V" & vbLf &
                    "geoid 50.1" & vbLf & "dop 3.1 2.2 2.4" & vbLf &
                    String.Concat(Enumerable.Range(1, 8).Select(Function(i) "sat " & (10 + i) & " 40 100 " & (20 + i) & " " & (i Mod 2) & vbLf))
        Using rbt As New Simulateur(piste)
            Sur(Sub()
                    Dim f = LiaisonTests.Ouvrir(rbt)
                    DansNMEA(f, Sub(n)
                                    n.MouseOn.PerformClick()
                                    Assert.True(Attendre(Function() n.Label_S13.Text.StartsWith("18")), n.Label_S13.Text)
                                    Assert.Equal("43.605; 1.444; 5.2 km/h ; 174509", f.SB_GPS.Text)
                                    ' The fix is V, so the squares turn yellow instead of
                                    ' chartreuse.
                                    Assert.Equal(Color.Yellow, f.PAN_Alerte.BackColor)
                                    Assert.Equal(Color.Yellow, n.Panel1.BackColor)
                                    ' With only eight satellites, the later ranks show --.
                                    Assert.Equal({"11 " & Barres(21), "12 " & Barres(22), "--", "--"}, {n.Label_S0.Text, n.Label_S1.Text, n.Label_S20.Text, n.Label_S23.Text})
                                    Assert.Equal({Color.Blue, Color.Gray, Color.Gray}, {n.Label_S0.ForeColor, n.Label_S1.ForeColor, n.Label_S20.ForeColor})
                                    Assert.Equal("4", n.Label_NbSat.Text)
                                    ' Lets more sentences arrive; an exception they raise on the
                                    ' forms thread still fails the test through Sur.
                                    Patienter(1500)
                                End Sub)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Les_positions_a_trois_decimales_et_un_satellite_sans_elevation_ni_azimut_sont_lus()
        Using rbt As New Simulateur()
            Sur(Sub()
                    Dim f = LiaisonTests.Ouvrir(rbt)
                    Dim n = RBT_2300PC.My.MyProject.Forms.NMEA
                    ' GM stays off, so these hand-made sentences are the only ones on the line;
                    ' their minutes have three decimals: 4851.193 is 48 + 51.193 / 60 = 48.85322,
                    ' and 00220.928 is 2 + 20.928 / 60 = 2.3488.
                    For Each phrase In {"GPRMC,083000.000,A,4851.193,N,00220.928,E,6.48,0.0,141226,,,A",
                                        "GPGGA,083000.000,4851.193,N,00220.928,E,1,07,1.0,61.5,M,47.3,M,,0000",
                                        "GPGSV,1,1,02,05,,,,07,12,034,21"}
                        ' The program's trame_GPS builds the frame, which is then written from the
                        ' logger's end as the logger would send it.
                        rbt.Envoyer(f.pGPS.trame_GPS(phrase))
                    Next
                    Assert.True(Attendre(Function() n.Label_S1.Text.StartsWith("07")), n.Label_S1.Text)
                    ' 6.48 knots x 1.852 = 12.00 km/h.
                    Assert.Equal("48.853; 2.349; 12.0 km/h ; 083000", f.SB_GPS.Text)
                    ' Satellite 05 has empty elevation, azimuth and SNR: its label shows the id
                    ' with no bars, and no message box may come.
                    Assert.Equal({"7", Format(f.geoide(2.3488, 48.85322), "####.0"), "05 "}, {n.Label_NbSat.Text, n.Label_geoid_calc.Text, n.Label_S0.Text})
                    Assert.Empty(Boites)
                End Sub)
        End Using
    End Sub

End Class
