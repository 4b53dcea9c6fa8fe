''' <summary>
''' Each sender as Form1's send button joins it, against the running stand-ins (stubs/setup.sh).
''' </summary>
Public Class SenderTests
    Implements IDisposable
    ''' <summary>
    ''' The program's default Form1 instance is shared by every test in this class, so it is shown
    ''' only once. Its labels keep the text of earlier sends until a new send rewrites them.
    ''' </summary>
    Private ReadOnly main As Form1 = obroTra.My.MyProject.Forms.Form1
    Private ReadOnly reader As New Form4()
    ''' <summary>
    ''' A fresh random call for each test means a record stored by an earlier run does not turn the
    ''' first send into a duplicate.
    ''' </summary>
    Private ReadOnly call_sign As String = NewCall()

    Public Sub New()
        UseOutDir()
        If Not main.Visible Then main.Show()
        ' Every switch is turned off so that only the service a test turns on gets the send. The
        ' QSL message is off so that records end at the reports.
        auto_sent_to_eqsl = "No" : auto_sent_to_LoTW = "No" : auto_sent_to_ClubLog = "No"
        auto_sent_to_HRDLOGnet = "No" : auto_sent_to_QRZcomLogbook = "No" : eQScc_QSLMSG = "No"
        ' A report with a plus sign, as digital modes give, must reach the form-posting services.
        ReadContact(reader, call_sign, report:="+05")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        reader.Dispose()
    End Sub

    <Fact>
    Sub EqslUploadsTheHeaderAndTheRecord()
        login_id = "JA1ZZZ" : login_password = "pw" : qth_nickname = "Home"
        auto_sent_to_eqsl = "Yes"
        ' Button3 rebuilds send_csv from the contact that Form4 read in the constructor, then
        ' calls each sender whose switch is "Yes".
        main.Button3.PerformClick()
        Assert.Equal({"<EQSL_USER:6>JA1ZZZ<EQSL_PSWD:2>pw<APP_EQSL_QTH_NICKNAME:4>Home <eoh>", send2eQSL.last_qso_data_adif},
                     File.ReadAllLines(Path.Combine(OutDir, "send_to_eQSLcc.adi")))
        Assert.Contains("<CALL:6>" & call_sign & " ", Store("eqsl"))
        Assert.Equal(" OK  ", main.Label13.Text)
        ' After the prefix, the label shows send_csv: the call, date, time, frequency and mode
        ' joined by commas.
        Assert.Equal("転送ＯＫ : " & call_sign & ",20230514,1234,7.025,CW", main.Label14.Text)
        Assert.True(File.Exists(Path.Combine(OutDir, "results", "eQSL.cc_処理所要時間.txt")))
        ' The service's error reply shows NG.
        login_password = ""
        main.Button3.PerformClick()
        Assert.Equal(" NG  ", main.Label13.Text)
    End Sub

    <Fact>
    Sub ClubLogAcceptsARecordOnceThenShowsDupe()
        Clublog_mailaddress = "a@logbook.example" : Clublog_password = "pw" : Clublog_callsign = "JA1ZZZ"
        auto_sent_to_ClubLog = "Yes"
        main.Button3.PerformClick()
        Assert.Equal("転送ＯＫ", main.Label9.Text)
        Assert.Contains("<RST_SENT:3>+05 ", Stored("clublog", call_sign))
        ' The same record is sent again, so the service reports a duplicate.
        main.Button3.PerformClick()
        Assert.Equal("Dupej", main.Label9.Text)
    End Sub

    <Fact>
    Sub ClubLogShowsErrWithoutPasswordAndRejWithoutCall()
        Clublog_mailaddress = "a@logbook.example" : Clublog_password = "" : Clublog_callsign = "JA1ZZZ"
        auto_sent_to_ClubLog = "Yes"
        main.Button3.PerformClick()
        Assert.Equal("Err", main.Label9.Text)
        Clublog_password = "pw"
        ' Reading a contact with an empty call leaves the record without one, and the service
        ' refuses it.
        ReadContact(reader, "")
        main.Button3.PerformClick()
        Assert.Equal("Rej", main.Label9.Text)
    End Sub

    <Fact>
    Sub HrdlogAcceptsARecordOnceThenShowsNG()
        HRDLOGnet_user = "JA1ZZZ" : HRDLOGnet_UploadCode = "code"
        auto_sent_to_HRDLOGnet = "Yes"
        main.Button3.PerformClick()
        ' On success Label8 is left empty, and the success text is kept in
        ' HRDLOGnet_Label14_Text_str instead.
        Assert.Equal("", main.Label8.Text)
        Assert.Equal("転送ＯＫ", HRDLOGnet_Label14_Text_str)
        Assert.Contains("<RST_SENT:3>+05 ", Stored("hrdlog", call_sign))
        main.Button3.PerformClick()
        Assert.Equal(" NG  ", main.Label8.Text)
    End Sub

    <Fact>
    Sub QrzAcceptsARecordOnceThenShowsNGWithTheReason()
        QRZcomLogbook_API_key = "KEY" : QRZcomLogbook_callsign = "JA1ZZZ"
        auto_sent_to_QRZcomLogbook = "Yes"
        main.Button3.PerformClick()
        Assert.Equal(" OK  ", main.Label5.Text)
        Assert.Contains("<RST_SENT:3>+05 ", Stored("qrz", call_sign))
        ' The refusal shows a modal MsgBox; the timer closes it.
        Using closer As New Timer With {.Interval = 200}
            ' Each tick closes every open modal form. The click blocks inside the message box's
            ' own loop until this closes it.
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.Close())
            closer.Start()
            main.Button3.PerformClick()
        End Using
        ' Without the program's message loop, Mono does not always raise the dialog's FormClosed,
        ' which enables the windows that the dialog disabled.
        main.Enabled = True : reader.Enabled = True
        Assert.Equal(" NG  ", main.Label5.Text)
        Assert.Contains("STATUS=FAIL", File.ReadAllText(Path.Combine(OutDir, "QRZcomLogbook_error.txt")))
    End Sub

    <Fact>
    Sub LotwSignsACompleteRecordAndFailsWithoutACall()
        tqslPath = Path.Combine(StubsDir(), "tqsl")
        auto_sent_to_LoTW = "Yes"
        main.Button3.PerformClick()
        Assert.Equal("転送ＯＫ", LoTW_Label14_Text_str)
        Assert.Contains("Final Status: Success(0)", File.ReadAllText(Path.Combine(OutDir, "results", "send2LoTW_results.txt")))
        Assert.Contains("<CALL:6>" & call_sign & " ", Store("lotw"))
        ' This record has no call, so the second send does not give the success text.
        ReadContact(reader, "")
        main.Button3.PerformClick()
        Assert.Equal("転送失敗", LoTW_Label14_Text_str)
    End Sub
End Class
