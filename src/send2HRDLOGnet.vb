Imports System.IO
Imports System.Text
Imports System.Net

Module send2HRDLOGnet
    ''' <summary>
    ''' Module-level copies of the last upload's ADIF record and credentials, refilled on every call
    ''' to send_to_HRDLOGnet_sub.
    ''' </summary>
    Public QSOADIF As String                        'for send to HRDLOGnet ver2
    Public Indicativo As String                     'for send to HRDLOGnet ver2
    Public UploadCode As String                     'for send to HRDLOGnet ver2

    Public HRDLOGnet_user As String
    Public HRDLOGnet_UploadCode As String


    '====================================================================================================
    ' Send QSO Record to HRDLOGnet Robot  for obroTra_s
    ' 参考 : http://www.hrdlog.net/newapi.aspx?kind=3
    '        http://www.hrdlog.net/PanelRobotNew.aspx
    '====================================================================================================
    Sub send_to_HRDLOGnet_sub()
        Dim AppInfo As String

        ' sw is shared with the other senders, so Reset clears their elapsed time and the timing
        ' file records only this upload.
        sw.Reset()
        sw.Start()
        '----------------------------------------------------------------
        AppInfo = "obroTra_s ver " & ver
        Dim postData As String
        Dim URL As String
        '----------------------------------------------------------------
        Indicativo = HRDLOGnet_user                 'for send to HRDLOGnet ver2
        UploadCode = HRDLOGnet_UploadCode           'for send to HRDLOGnet ver2
        'for send to HRDLOGnet ver2
        Dim tmp As String
        ' The ADIF length prefix is the character count of the callsign: a 6-character callsign
        ' gives <STATION_CALLSIGN:6>, then the callsign and a space.
        tmp = "<STATION_CALLSIGN:" & Len(HRDLOGnet_user).ToString & ">" & HRDLOGnet_user & " "
        QSOADIF = adif_head & tmp & adif_tail

        ' Fields are joined with & and each value is URL-encoded.
        postData = "Callsign=" & System.Web.HttpUtility.UrlEncode(HRDLOGnet_user) & _
                "&Code=" & System.Web.HttpUtility.UrlEncode(HRDLOGnet_UploadCode) & _
                "&App=" & System.Web.HttpUtility.UrlEncode(AppInfo) & _
                "&ADIFData=" & System.Web.HttpUtility.UrlEncode(QSOADIF)

        Dim cc As New CookieContainer
        Dim utf8enc As New UTF8Encoding()  'UTF8Encodingオブジェクトの生成
        ' ContentLength below must be this byte count, not the string length, because UTF-8 can
        ' take several bytes for one character.
        Dim byteData As Byte() = utf8enc.GetBytes(postData) 'データをバイト型配列へ

        URL = "https://robot.hrdLog.net/NewEntry.aspx"
        Dim wr As HttpWebRequest = DirectCast(WebRequest.Create(URL), HttpWebRequest) 'リクエストを送る先を指定してHttpWebRequest作成
        wr.Method = "POST"
        wr.KeepAlive = True
        wr.CookieContainer = cc
        wr.ContentType = "application/x-www-form-urlencoded"
        wr.Referer = URL
        wr.UserAgent = "obroTra_s ver " & ver

        wr.ContentLength = byteData.Length     '送信するデータの長さを指定

        Dim reqStream As Stream = wr.GetRequestStream       '送信するデータを書き込む
        reqStream.Write(byteData, 0, byteData.Length)
        reqStream.Close()

        Dim wresp As HttpWebResponse = DirectCast(wr.GetResponse, HttpWebResponse)
        cc.Add(wresp.Cookies) 'レスポンスを受信する

        Dim resStream As Stream = wresp.GetResponseStream
        Dim sr As New StreamReader(resStream)
        Dim resText As String = sr.ReadToEnd()
        sr.Close()
        wresp.Close()
        ' Line breaks are removed so the tag search below sees one continuous string.
        buf = Replace(resText, vbCrLf, "")
        ' The result starts as OK. Any reply containing <insert> turns it to NG, whether or not
        ' the closing tag is present.
        HRDLOGnet_Label8_Text_str = " OK  "                                             'for QSO-ADIF Send to HRDLOGnet
        HRDLOGnet_Label14_Text_str = "転送ＯＫ"
        If InStr(buf, "<insert>") > 0 Then
            If InStr(buf, "</insert") > 0 Then
                HRDLOGnet_Label8_Text_str = " NG  "                                     'for QSO-ADIF Send to HRDLOGnet
                HRDLOGnet_Label14_Text_str = "転送ＮＧ"
            Else
                HRDLOGnet_Label8_Text_str = " NG  "                                     'for QSO-ADIF Send to HRDLOGnet
                HRDLOGnet_Label14_Text_str = "転送ＮＧ"
            End If
        End If

        '<result>ng</result><error>既に登録されています</error></response>
        If InStr(HRDLOGnet_Label8_Text_str, "OK") > 0 Then
            ' On success OK shows for 2 seconds and the label is then cleared. The string is then
            ' empty, so the colour block below leaves the background as it was.
            Form1.Label8.Text = HRDLOGnet_Label8_Text_str
            Form1.Label8.Refresh()
            System.Threading.Thread.Sleep(2000)                                      'wait for 2000mS ; for ADIF label display
            HRDLOGnet_Label8_Text_str = ""
            Form1.Label8.Text = HRDLOGnet_Label8_Text_str
            Form1.Label8.Refresh()
        End If

        ' Colours alternate with send_num_str so that consecutive sends look different. Any other
        ' value keeps the current colour.
        If send_num_str = "odd" Then
            If HRDLOGnet_Label8_Text_str = " OK  " Then
                Form1.Label8.BackColor = Color.Lime
            ElseIf HRDLOGnet_Label8_Text_str = " NG  " Then
                Form1.Label8.BackColor = Color.Red
            End If
        ElseIf send_num_str = "even" Then
            If HRDLOGnet_Label8_Text_str = " OK  " Then
                Form1.Label8.BackColor = Color.Cyan
            ElseIf HRDLOGnet_Label8_Text_str = " NG  " Then
                Form1.Label8.BackColor = Color.Orange
            End If
        End If


        Form1.Label8.Text = HRDLOGnet_Label8_Text_str
        Form1.Label8.Refresh()

        Form1.Label14.Text = HRDLOGnet_Label14_Text_str & " : " & send_csv
        Form1.Label14.Refresh()

        Form1.Label8.Refresh()

        sw.Stop()
        ' Minutes, seconds and milliseconds, with hours dropped. 1 min 5 s 42 ms gives 01:05:42,
        ' and 250 ms gives three digits, as in 01:05:250.
        lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")

        Dim buff1 As String
        Dim buff2 As String
        buff1 = Date.Now.ToString("yyyy年MM月dd日dddd")
        buff2 = Date.Now.ToString("HH時mm分ss秒")
        ' Append keeps every run's timing. The results folder must already exist.
        FileOpen(fileNo7, strPath & "results\HRDLOHnet_処理所要時間.txt", OpenMode.Append)
        PrintLine(fileNo7, buff1 & "  " & buff2)
        PrintLine(fileNo7, "処理所要時間  =  " & lbuf)
        FileClose(fileNo7)


        '<response><result>ng</result><error>既に登録されています</error></response>
    End Sub

End Module
