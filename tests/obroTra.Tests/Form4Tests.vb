''' <summary>
''' Drives Form4's Button1 against a window file named by OBROTRA_WINDOW_FILE and checks the ADIF
''' record it builds. The tests also check that a second read replaces the first record, that the
''' QSL message goes in before &lt;EOR&gt; when enabled, and that the Back menu item saves the
''' bounds a later Form4 restores. Each test gets a new form, which is disposed afterwards, and the
''' QSL message starts off.
''' </summary>
Public Class Form4Tests
    Implements IDisposable
    Private ReadOnly form As New Form4()

    Public Sub New()
        UseOutDir()
        eQScc_QSLMSG = "No"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    <Fact>
    Sub Button1ReadsTheSampleContactIntoOneRecord()
        Environment.SetEnvironmentVariable("OBROTRA_WINDOW_FILE", Path.Combine(StubsDir(), "hamlog_window.txt"))
        form.Show()
        form.Button1.PerformClick()
        Assert.Equal("<CALL:6>JA1ABC <QSO_DATE:8>20230514 <TIME_ON:4>1234 <BAND:3>40m <FREQ:5>7.025 <MODE:2>CW <RST_SENT:3>599 <RST_RCVD:3>579 <EOR>",
                     send2eQSL.last_qso_data_adif)
        ' The head ends after MODE with a space, before the reports, so a sender can put its
        ' STATION_CALLSIGN there.
        Assert.Equal("<CALL:6>JA1ABC <QSO_DATE:8>20230514 <TIME_ON:4>1234 <BAND:3>40m <FREQ:5>7.025 <MODE:2>CW ", Hamlog.adif_head)
        Assert.Equal("終了", form.Label1.Text)
    End Sub

    <Fact>
    Sub ASecondClickReadsTheNewContact()
        ReadContact(form, "JA1ABC")
        ' The time "09:05U" becomes TIME_ON 0905, and only the new call is left in the record.
        Assert.Equal("<CALL:5>K1ABC <QSO_DATE:8>20230514 <TIME_ON:4>0905 <BAND:3>40m <FREQ:5>7.025 <MODE:2>CW <RST_SENT:3>599 <RST_RCVD:3>579 <EOR>",
                     ReadContact(form, "K1ABC", "09:05U"))
    End Sub

    <Fact>
    Sub TheQslMessageGoesBeforeEor()
        eQScc_QSLMSG = "Yes"
        QSLMSG_str = "TNX QSO, 73"
        Assert.EndsWith("<RST_RCVD:3>579 <QSLMSG:11>TNX QSO, 73 <EOR>", ReadContact(form, "JA1ABC"))
    End Sub

    <Fact>
    Sub BackSavesThePlaceAndLoadRestoresIt()
        ' Deleting the saved place first means the later check cannot pass on a file left by an
        ' earlier run.
        File.Delete(Path.Combine(OutDir, "obroTra_form4_posi.ini"))
        form.Show()
        form.SetBounds(123, 145, 432, 321)
        form.BackToolStripMenuItem.PerformClick()
        Using again As New Form4()
            again.Show()
            Assert.Equal(New Drawing.Rectangle(123, 145, 432, 321), again.Bounds)
        End Using
    End Sub
End Class
