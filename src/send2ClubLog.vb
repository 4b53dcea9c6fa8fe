Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Net.Mail

Module send2ClubLog
    Public Clublog_mailaddress As String
    Public Clublog_API_key As String = "YOUR_CLUBLOG_API_KEY"
    Public Clublog_callsign As String
    Public Clublog_password As String
    Private strUrl, postData As String
    Public PostDataADIF As String

    ''' <summary>
    ''' Posts one QSO record to the Club Log realtime interface, turns the reply or the error text
    ''' into label strings and Form1 colors, then appends the elapsed time and the outcome to a log
    ''' under results. The outer Try discards any exception, so a failure after the request, such as
    ''' the log file failing to open, leaves the labels as they were already set.
    ''' </summary>
    Sub send_to_ClubLog_sub()
        sw.Reset()
        sw.Start()

        ' A process-wide setting, applied before the request is created so the HTTPS connection
        ' can negotiate TLS 1.0, 1.1 or 1.2.
        System.Net.ServicePointManager.SecurityProtocol =
            System.Net.SecurityProtocolType.Tls Or
            System.Net.SecurityProtocolType.Tls11 Or
            System.Net.SecurityProtocolType.Tls12

        Dim result As String
        Dim my_api As String = "YOUR_CLUBLOG_API_KEY"

        Try
            Try
                ' The body is sent at once, without first waiting for a 100-Continue reply.
                ServicePointManager.Expect100Continue = False
                Dim request As HttpWebRequest = CType(HttpWebRequest.Create("https://clublog.org/realtime.php"), HttpWebRequest)

                Dim my_email As String = "email=" & HttpUtility.UrlEncode(Clublog_mailaddress) & "&"
                Dim my_pswd As String = "password=" & HttpUtility.UrlEncode(Clublog_password) & "&"
                Dim my_callsign As String = "callsign=" & HttpUtility.UrlEncode(Clublog_callsign) & "&"
                Dim my_api_key As String = "api=" & HttpUtility.UrlEncode(my_api) & "&"

                ' ADIF fields take the form <NAME:length>value, with the length from Len; a
                ' five-character callsign becomes <STATION_CALLSIGN:5>, those five characters and
                ' a space.
                tmp3 = "<STATION_CALLSIGN:" & Len(Clublog_callsign).ToString & ">" & Clublog_callsign & " "
                ' adif_head and adif_tail wrap this field, and the whole record is URL-encoded as
                ' one form value.
                PostDataADIF = "adif=" & HttpUtility.UrlEncode(adif_head & tmp3 & adif_tail)

                postData = my_email & my_pswd & my_callsign & my_api_key & PostDataADIF & vbCrLf  '" & vbCrLf"を最後に入れなくてはならない


                ' Every value was URL-encoded, so ASCII carries it without loss, and ContentLength
                ' must equal this byte count.
                Dim PostDataBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(postData)
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                request.ContentLength = PostDataBytes.Length

                Using requestStream As Stream = request.GetRequestStream()
                    requestStream.Write(PostDataBytes, 0, PostDataBytes.Length)
                End Using

                ' レスポンスの取得
                Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                result = New StreamReader(response.GetResponseStream()).ReadToEnd()
                response.Close()

                request = Nothing
                response = Nothing
                postData = ""

                ' Set whenever a reply arrives without an exception; the keyword scan below can
                ' still overwrite these labels.
                Clublog_Label9_Text_str = "転送ＯＫ"
                Clublog_Label14_Text_str = "転送ＯＫ"

            Catch excpt As Exception
                '投稿エラーの場合
                result = excpt.Message
                Clublog_Label9_Text_str = " NG  "
                Clublog_Label14_Text_str = "転送ＮＧ"
            End Try

            ' result holds either the reply body or the exception message. The checks run in order
            ' and the first match wins, so text containing both OK and Dupe counts as OK. If
            ' nothing matches, the labels set in the Try or Catch stand. An error message
            ' containing (403) yields Err.
            If InStr(result, "OK", CompareMethod.Binary) > 0 Then
                Clublog_Label9_Text_str = "転送ＯＫ"
                Clublog_Label14_Text_str = "転送ＯＫ"
            ElseIf InStr(result, "Dupe", CompareMethod.Binary) > 0 Then
                Clublog_Label9_Text_str = "Dupej"
                Clublog_Label14_Text_str = "転送ＮＧ"
            ElseIf InStr(result, "400", CompareMethod.Binary) > 0 Then
                Clublog_Label9_Text_str = "Rej"
                Clublog_Label14_Text_str = "転送ＮＧ"
            ElseIf InStr(result, "403", CompareMethod.Binary) > 0 Then
                Clublog_Label9_Text_str = "Err"
                Clublog_Label14_Text_str = "転送ＮＧ"
            ElseIf InStr(result, "500", CompareMethod.Binary) > 0 Then
                Clublog_Label9_Text_str = "Int.err"
                Clublog_Label14_Text_str = "転送ＮＧ"
            End If

            ' odd selects Lime or Red and even selects Cyan or Orange; any other value of
            ' send_num_str leaves the back color as it was.
            If send_num_str = "odd" Then
                If Clublog_Label14_Text_str = "転送ＯＫ" Then
                    Form1.Label9.BackColor = Color.Lime
                ElseIf Clublog_Label14_Text_str = "転送ＮＧ" Then
                    Form1.Label9.BackColor = Color.Red
                End If
            ElseIf send_num_str = "even" Then
                If Clublog_Label14_Text_str = "転送ＯＫ" Then
                    Form1.Label9.BackColor = Color.Cyan
                ElseIf Clublog_Label14_Text_str = "転送ＮＧ" Then
                    Form1.Label9.BackColor = Color.Orange
                End If
            End If

            Form1.Label9.Text = Clublog_Label9_Text_str
            Form1.Label9.Refresh()

            Form1.Label14.Text = Clublog_Label14_Text_str & " : " & send_csv
            Form1.Label14.Refresh()

            Form1.Label9.Refresh()

            sw.Stop()
            ' Milliseconds can have three digits, so 1.234 s prints as 00:01:234.
            lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")
            Dim today_str As String = Date.Now.ToString("yyyy年MM月dd日dddd")
            Dim time_str As String = Date.Now.ToString("HH時mm分ss秒")

            ' Append mode keeps earlier runs; each run adds the date and time, the elapsed time,
            ' the status and a separator followed by a blank line.
            FileOpen(fileNo7, strPath + "results\ClubLog_処理所要時間.txt", OpenMode.Append)
            PrintLine(fileNo7, today_str & "  " & time_str)
            PrintLine(fileNo7, "処理所要時間  =  " & lbuf)
            PrintLine(fileNo7, Clublog_Label14_Text_str)
            PrintLine(fileNo7, "---------------")
            PrintLine(fileNo7, "")
            FileClose(fileNo7)
        Catch ex As Exception
        End Try
    End Sub

End Module
