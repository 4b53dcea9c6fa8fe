''' <summary>
''' Writes a settings file holding every key that Form1's loader knows into the output folder, then
''' shows a new Form1 so its Load handler reads it, and checks that each global took its value. The
''' constructor calls UseOutDir first because Load builds the settings path from strPath. The
''' password value containing "=" and the QSL message containing a comma check that each line is
''' split only at its first "=" and is read whole.
''' </summary>
Public Class Form1Tests
    Public Sub New()
        UseOutDir()
    End Sub

    <Fact>
    Sub LoadReadsTheSettingsFile()
        File.WriteAllLines(Path.Combine(OutDir, "obroTra_settings.ini"), {
            "login_id=JA1ZZZ", "login_password=pw=1", "qth_nickname=Home", "Clublog_mailaddress=a@logbook.example",
            "Clublog_password=cl", "Clublog_callsign=JA1ZZZ/1", "HRDLOGnet_user=JA1ZZZ", "HRDLOGnet_UploadCode=code",
            "QRZcomLogbook_API_key=KEY", "QRZcomLogbook_callsign=JA1ZZZ", "tqslPath=/opt/tqsl", "eQScc_QSLMSG=Yes",
            "QSLMSG_str=TNX QSO, 73", "auto_sent_to_eqsl=Yes", "auto_sent_to_LoTW=No", "auto_sent_to_ClubLog=Yes",
            "auto_sent_to_HRDLOGnet=No", "auto_sent_to_QRZcomLogbook=Yes"})
        Using form As New Form1()
            ' Load runs on the first Show, not on construction, so the form must be shown.
            form.Show()
        End Using
        Assert.Equal({"JA1ZZZ", "pw=1", "Home", "a@logbook.example", "cl", "JA1ZZZ/1", "JA1ZZZ", "code", "KEY", "JA1ZZZ", "/opt/tqsl", "Yes", "TNX QSO, 73"},
                     {login_id, login_password, qth_nickname, Clublog_mailaddress, Clublog_password, Clublog_callsign, HRDLOGnet_user,
                      HRDLOGnet_UploadCode, QRZcomLogbook_API_key, QRZcomLogbook_callsign, tqslPath, eQScc_QSLMSG, QSLMSG_str})
        Assert.Equal({"Yes", "No", "Yes", "No", "Yes"},
                     {auto_sent_to_eqsl, auto_sent_to_LoTW, auto_sent_to_ClubLog, auto_sent_to_HRDLOGnet, auto_sent_to_QRZcomLogbook})
    End Sub
End Class
