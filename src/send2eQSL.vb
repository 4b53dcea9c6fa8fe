''' <summary>
''' Uploads the latest QSO to eQSL.cc as an ADIF file and shows the outcome on Form1.
''' send_to_eQSL_sub builds an ADIF header from login_id, login_password and qth_nickname and writes
''' it, together with last_qso_data_adif, to send_to_eQSLcc.adi in the startup folder. It then posts
''' that file over HTTP, with the same fields also URL-encoded into the request address. The reply
''' sets the OK/NG label strings and colors, and the elapsed time from the shared Stopwatch is
''' appended to a log under results. No exception is caught here, so a failed upload or file write
''' reaches the caller.
''' </summary>
Module send2eQSL
    Public login_id As String    '//ログインID
    Public login_password As String    '//ログインパスワード
    Public qth_nickname As String    '//QTHニックネーム

    Dim to_send_str As String
    Dim to_from_str As String    '//送信者のアカウント名またはメールアドレス
    Dim Cc_str As String    '//CCする送信先
    Dim Bcc_str As String    '//BCCする送信先
    Dim Subject_str As String    '//メールの件名
    Dim Body_str As String    '//メール本文
    Dim Attachments_str As String    '//添付するファイル情報
    Public last_qso_data_adif As String
    Dim wsjtx_n1mm_port As String
    ''' <summary>
    ''' Inside send2eQSL, this module-level field hides the public error_log_flag of Module1.
    ''' </summary>
    Dim error_log_flag As Integer
    Dim msg_mae As String = ""
    Dim udpClient As System.Net.Sockets.UdpClient = Nothing
    Private str_adi As String = ""
    Public my_gridsquare As String

    Sub send_to_eQSL_sub()
        sw.Reset()
        sw.Start()

        Dim importADIF_upload_adi_file_fullname As String = strPath + "send_to_eQSLcc.adi"    'eQSL.ccサーバーにアップロードするadifファイル名
        Dim WebSiteURL_str As String = "http://www.eqsl.cc/qslcard/importADIF.cfm?ADIFData=upload "
        Dim login_id_Length As Integer = Len(login_id)
        Dim login_password_Length As Integer = Len(login_password)
        Dim qth_nickname_Length As Integer = Len(qth_nickname)
        ' Each field is <NAME:length>value, with the length from Len; an 8-character id gives
        ' <EQSL_USER:8> followed by the id.
        Dim my_login As String = "<EQSL_USER:" & login_id_Length.ToString & ">" & login_id
        Dim my_pass As String = "<EQSL_PSWD:" & login_password_Length.ToString & ">" & login_password
        Dim my_qth_nickname_str = "<APP_EQSL_QTH_NICKNAME:" & qth_nickname_Length.ToString & ">" & qth_nickname
        ' <eoh> closes the header line written to the file; the copy in eqsl_qso_data_adif has no
        ' <eoh> and is sent in the request address.
        Dim my_login_for_eoh_g As String = my_login & my_pass & my_qth_nickname_str & " <eoh>"
        Dim eqsl_qso_data_adif As String = my_login & my_pass & my_qth_nickname_str & last_qso_data_adif    '最後のレコードのeQSL.cc用adifデータ
        Dim to_send As String = System.Web.HttpUtility.UrlEncode(eqsl_qso_data_adif)
        Dim api_request As String = WebSiteURL_str & " " & to_send

        ' Output mode replaces the file, so it holds only this run's header and record.
        FileOpen(fileNo5, importADIF_upload_adi_file_fullname, OpenMode.Output)
        PrintLine(fileNo5, my_login_for_eoh_g)
        PrintLine(fileNo5, last_qso_data_adif)
        FileClose(fileNo5)

        '投稿するadifファイルをアップロードする
        Dim client As New System.Net.WebClient With {.Credentials = New System.Net.NetworkCredential(login_id, login_password)}
        ' UploadFile posts the file as multipart form data, with the NetworkCredential carrying
        ' the same login, and the reply bytes are read as UTF-8.
        Dim reply As String = System.Text.Encoding.UTF8.GetString(client.UploadFile(api_request, importADIF_upload_adi_file_fullname))

        ' Any reply containing Error counts as NG; every other reply, including an empty one,
        ' counts as OK.
        If InStr(reply, "Error") > 0 Then
            eQSLcc_Label13_Text_str = " NG  "
            eQSLcc_Label14_Text_str = "転送ＮＧ"
        Else
            eQSLcc_Label13_Text_str = " OK  "
            eQSLcc_Label14_Text_str = "転送ＯＫ"
        End If

        ' Uses the same color pairs as the Club Log sender: Lime or Red for odd, Cyan or Orange
        ' for even.
        If send_num_str = "odd" Then
            If eQSLcc_Label13_Text_str = " OK  " Then
                Form1.Label13.BackColor = Color.Lime
            ElseIf eQSLcc_Label13_Text_str = " NG  " Then
                Form1.Label13.BackColor = Color.Red
            End If
        ElseIf send_num_str = "even" Then
            If eQSLcc_Label13_Text_str = " OK  " Then
                Form1.Label13.BackColor = Color.Cyan
            ElseIf eQSLcc_Label13_Text_str = " NG  " Then
                Form1.Label13.BackColor = Color.Orange
            End If
        End If

        Form1.Label13.Text = eQSLcc_Label13_Text_str
        Form1.Label13.Refresh()
        Form1.Label14.Text = eQSLcc_Label14_Text_str & " : " & send_csv
        Form1.Label14.Refresh()
        Form1.Label13.Refresh()

        sw.Stop()
        lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")
        Dim today_str As String = Date.Now.ToString("yyyy年MM月dd日dddd")
        Dim time_str As String = Date.Now.ToString("HH時mm分ss秒")

        ' Uses the same append-only timing log format as the Club Log sender, in a file of its
        ' own.
        FileOpen(fileNo7, strPath + "results\eQSL.cc_処理所要時間.txt", OpenMode.Append)
        PrintLine(fileNo7, today_str & "  " & time_str)
        PrintLine(fileNo7, "処理所要時間  =  " & lbuf)
        PrintLine(fileNo7, eQSLcc_Label14_Text_str)
        PrintLine(fileNo7, "---------------")
        PrintLine(fileNo7, "")
        FileClose(fileNo7)
    End Sub

End Module
