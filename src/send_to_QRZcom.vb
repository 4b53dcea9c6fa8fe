' Posts one ADIF record to the QRZ.com Logbook API and shows the outcome on Form1's Label5 and
' Label14. The record joins adif_head, the RST fields and a STATION_CALLSIGN tag, and it is sent
' as a form-encoded INSERT with the API key. The reply text is kept in buf. A thrown exception
' gives NG, and any buf containing STATUS= also gives NG, with a message box and an error file.
' Each run then colours Label5 by send_num_str and appends the elapsed time from sw to a timing
' log.
Imports System.IO
Imports System.Text
Imports System.Net

Module send_to_QRZcom

    ' Processing time measuremnment
    '-----------------------------------------------------------------------------

    'created at 2020/09/04 with sendbyPostMethod.vb

    Sub send_to_QRZcomLogbook_sub()

        ' Processing time measuremnment
        '-----------------------------------------------------------------------------
        Dim buff1 As String
        Dim buff2 As String
        Dim PostData As String
        Dim buf As String

        Try
            sw.Reset()
            sw.Start()
            '======================================================================================================
            ServicePointManager.Expect100Continue = False

            ' Expect100Continue, switched off above, is a process-wide setting, so the body is
            ' sent at once and later requests elsewhere in the program are affected too.
            Dim request As HttpWebRequest = WebRequest.Create("https://logbook.qrz.com/api")

            ' The key is URL-encoded and ends with &, so the ACTION field can follow directly.
            Dim KEY As String = "KEY=" & System.Web.HttpUtility.UrlEncode(QRZcomLogbook_API_key) & "&"
            ' The RST fields follow adif_head directly; adif_tail is not used for this service.
            tmp2 = adif_head & RST_SENT_a & RST_RCVD_a
            ' The tag length is the callsign's character count: a 6-character callsign gives
            ' <STATION_CALLSIGN:6>, followed by the callsign and a space.
            tmp3 = "<STATION_CALLSIGN:" & Len(QRZcomLogbook_callsign).ToString & ">" & QRZcomLogbook_callsign & " "
            QRZcomLogbook_last_qso_data_adif = tmp2 & tmp3 & "<EOR>"
            PostDataADIF = "ACTION=INSERT&ADIF=" & System.Web.HttpUtility.UrlEncode(QRZcomLogbook_last_qso_data_adif & "<eor>")

            ' CR LF is added after encoding, so it is sent raw at the end of the body.
            PostData = KEY & PostDataADIF & vbCrLf

            'prepaire a data for Post Method
            Dim data As Byte() = Encoding.ASCII.GetBytes(PostData)

            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            ' URL-encoded text is ASCII at one byte per character, so this length matches the body
            ' exactly.
            request.ContentLength = data.Length
            'Response=OK&ADIF_CONTENT=<BAND:3>3.5 <CONTEST_ID:5>GDXC- <CQZ:2>11 <EOR>

            ' Post Methodによるデータ送信
            Dim response As HttpWebResponse
            Using stream As Stream = request.GetRequestStream()
                stream.Write(data, 0, data.Length)
            End Using
            ' An HTTP error status or a network failure throws here and goes to the Catch block.
            response = CType(request.GetResponse(), HttpWebResponse)

            buf = New StreamReader(response.GetResponseStream()).ReadToEnd()
            response.Close()

            request = Nothing
            response = Nothing

            QRZcom_Label5_Text_str = " OK  "                                            'for QSO-Log Send to QRZcom
            QRZcom_Label14_Text_str = "転送完了"                                        'for QSO-Log Send to QRZcom
            Form1.Label5.ForeColor = Color.Green
            Form1.Label14.ForeColor = Color.Green
            Form1.Label5.Text = QRZcom_Label5_Text_str
            Form1.Label5.Refresh()

            Form1.Label14.Text = QRZcom_Label14_Text_str & " : " & send_csv
            Form1.Label14.Refresh()

            PostData = ""

        Catch ex As Exception
            ' The exception message takes the place of the reply, so the STATUS= test below runs
            ' on it too. ForeColor is left as it was.
            buf = ex.Message

            QRZcom_Label5_Text_str = " NG  "                                            'for QSO-Log Send to QRZcom
            QRZcom_Label14_Text_str = "転送失敗"                                        'for QSO-Log Send to QRZcom
            Form1.Label5.Text = QRZcom_Label5_Text_str
            Form1.Label5.Refresh()

            Form1.Label14.Text = QRZcom_Label14_Text_str & " : " & send_csv
            Form1.Label14.Refresh()
        End Try

        ' Any STATUS= in buf overrides an OK set above. Label14 is then shown without send_csv.
        If InStr(buf, "STATUS=") > 0 Then
            QRZcom_Label5_Text_str = " NG  "                                        'for QSO-Log Send to QRZcom
            QRZcom_Label14_Text_str = "転送ＮＧ"                                        'for QSO-Log Send to QRZcom
            Form1.Label5.ForeColor = Color.Red
            Form1.Label14.ForeColor = Color.Red
            Form1.Label5.Text = QRZcom_Label5_Text_str
            Form1.Label5.Refresh()

            Form1.Label14.Text = QRZcom_Label14_Text_str
            Form1.Label14.Refresh()

            tmp2 = "QRZ.com Logbook 自動転送に失敗しました。" & vbCrLf
            tmp2 = tmp2 & vbCrLf
            tmp2 = tmp2 & buf & vbCrLf
            tmp2 = tmp2 & vbCrLf
            tmp2 = tmp2 & strPath & "QRZcomLogbook_error.txt　を" & vbCrLf       'created at 2020/09/10
            tmp2 = tmp2 & "メールで support@logbook.example 宛に連絡下さい。" & vbCrLf
            MsgBox(tmp2)

            ' OpenMode.Output replaces the previous error file, so only the latest failure is
            ' kept.
            FileOpen(fileNo13, strPath & "QRZcomLogbook_error.txt", OpenMode.Output)     'created at 2020/09/10
            PrintLine(fileNo13, "メールで support@logbook.example 宛に連絡下さい。")
            PrintLine(fileNo13, buf)
            FileClose(fileNo13)
        End If

        ' The colours follow the final string, so a STATUS= reply is coloured as NG.
        If send_num_str = "odd" Then
            If QRZcom_Label5_Text_str = " OK  " Then
                Form1.Label5.BackColor = Color.Lime
            ElseIf QRZcom_Label5_Text_str = " NG  " Then
                Form1.Label5.BackColor = Color.Red
            End If
        ElseIf send_num_str = "even" Then
            If QRZcom_Label5_Text_str = " OK  " Then
                Form1.Label5.BackColor = Color.Cyan
            ElseIf QRZcom_Label5_Text_str = " NG  " Then
                Form1.Label5.BackColor = Color.Orange
            End If
        End If

        Form1.Label5.Refresh()
        '======================================================================================================
        sw.Stop()
        lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")

        buff1 = Date.Now.ToString("yyyy年MM月dd日dddd")
        buff2 = Date.Now.ToString("HH時mm分ss秒")
        ' The log is opened for append, so it grows by one block per upload.
        FileOpen(fileNo7, strPath & "results\QRZcomLogbook_処理所要時間.txt", OpenMode.Append)
        PrintLine(fileNo7, buff1 & "  " & buff2)
        PrintLine(fileNo7, "処理所要時間  =  " & lbuf)
        PrintLine(fileNo7, QRZcom_Label14_Text_str)
        PrintLine(fileNo7, "---------------")
        PrintLine(fileNo7, "")
        FileClose(fileNo7)
    End Sub
End Module
