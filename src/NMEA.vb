''' <summary>
''' Two button handlers each wrap a fixed text with Form1.pGPS.trame_GPS and send the result through
''' Form1.pGPS.write.
''' </summary>
Public Class NMEA

    Private Sub muet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles muet.Click
        ' j'envoi la trame ascii de mon choix
        Form1.pGPS.write(Form1.pGPS.trame_GPS("PROY103,1,0"))
    End Sub

    Private Sub MouseOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MouseOn.Click
        ' Sends the same text as muet_Click, except that the last field is 1 instead of 0.
        Form1.pGPS.write(Form1.pGPS.trame_GPS("PROY103,1,1"))
    End Sub
End Class
