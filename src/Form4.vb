' Keeps this window's position and size in an ini file under strPath, and on a button press turns
' the texts of another program's windows into one ADIF contact record. Load restores the four
' values only when the file exists, and the Back menu item writes them out before ending the
' application. Button1 lists the windows from GetAllWindows and numbers the entries of each group
' after its first. It writes those numbered lines to a temporary file, reads it back and copies
' entries 16 to 22 into Hamlog fields. It then reformats them and leaves the finished record in
' send2eQSL.last_qso_data_adif.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Public Class Form4
    Private Declare Auto Function FindWindow Lib "user32.dll" _
       Alias "FindWindow" (ByVal lpClassName As String, _
                           <MarshalAs(UnmanagedType.LPTStr)> ByVal lpWindowName As String) As IntPtr

    ''' <summary>
    ''' Position and size held as text between the ini file and the form; Load turns them into
    ''' numbers with Val.
    ''' </summary>
    Public Form4_Top As String
    Public Form4_Left As String
    Public Form4_Height As String
    Public Form4_Width As String

    Private Sub Form4_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If File.Exists(strPath & "obroTra_form4_posi.ini") Then   'ファイルの存在をチェック

            load_posi_form4()  'form4 の位置、大きさを読み込む

            Me.Top = Val(Form4_Top)
            Me.Left = Val(Form4_Left)
            Me.Height = Val(Form4_Height)
            Me.Width = Val(Form4_Width)
        End If

    End Sub
    ''' <summary>
    ''' Reads the ini line by line and finds each key by substring, so a line holding a key loses
    ''' only the key text; if a key appears twice, the later line wins.
    ''' </summary>
    Private Sub load_posi_form4()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub load_posi_form4()")

        End If
        fileName5 = strPath & "obroTra_form4_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Input)          'ファイルをオープン
        Do Until EOF(fileNo5)
            ' Input reads one comma-delimited field, which is a whole line when the line holds no
            ' comma.
            Input(fileNo5, tmp)
            If InStr(tmp, "form4_Top=") > 0 Then
                Form4_Top = Replace(tmp, "form4_Top=", "")
            End If

            If InStr(tmp, "form4_Left=") > 0 Then
                Form4_Left = Replace(tmp, "form4_Left=", "")
            End If

            If InStr(tmp, "form4_Height=") > 0 Then
                Form4_Height = Replace(tmp, "form4_Height=", "")
            End If

            If InStr(tmp, "form4_Width=") > 0 Then
                Form4_Width = Replace(tmp, "form4_Width=", "")
            End If
        Loop
        FileClose(fileNo5)                                  'ファイルをクローズ

    End Sub
    ''' <summary>
    ''' Output mode replaces the whole file, writing the key=value lines that load_posi_form4 looks
    ''' for.
    ''' </summary>
    Private Sub save_posi_form4()
        If error_log_flag = 1 Then

        End If
        Form4_Top = Me.Top.ToString
        Form4_Left = Me.Left.ToString
        Form4_Height = Me.Height.ToString
        Form4_Width = Me.Width.ToString

        fileName5 = strPath & "obroTra_form4_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Output)       'ファイルをオープン

        PrintLine(fileNo5, "form4_Top=" & Form4_Top)
        PrintLine(fileNo5, "form4_Left=" & Form4_Left)
        PrintLine(fileNo5, "form4_Height=" & Form4_Height)
        PrintLine(fileNo5, "form4_Width=" & Form4_Width)

        FileClose(fileNo5)                                  'ファイルをクローズ
    End Sub

    Private Sub BackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackToolStripMenuItem.Click
        Form4_Top = Me.Top
        Form4_Left = Me.Left
        Form4_Height = Me.Height
        Form4_Width = Me.Width

        ' The save has to come before Application.Exit, or the position is lost on shutdown.
        save_posi_form4()  'formの位置、大きさを保存する

        Application.Exit()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Label1.Text = ""

        Dim pClassName() As Byte
        Dim pWinText() As Byte
        Dim pSpace() As Byte
        Dim sbuf As String
        Dim f As Collection
        Dim sr As StreamReader
        Dim pClassNameString As String
        Dim pWinTextString As String

        ' FindWindow matches the top-level window by class name alone, since the window name is
        ' Nothing; it returns IntPtr.Zero when there is no match.
        hWnd_top = FindWindow("TForm_A", Nothing)

        fileName = strPath & "tmp\Hamlog_TForm_A1.txt"
        fileName2 = strPath & "tmp\Hamlog_TForm_A2.txt"
        ' Output mode empties both temporary files on every click, so stale entries from an
        ' earlier run are not read back.
        FileOpen(fileNo, fileName, OpenMode.Output)
        FileOpen(fileNo2, fileName2, OpenMode.Output)

        ' fp4 restarts at 1 on every click but is not reset between groups, so an entry's number
        ' is its position among all non-first entries in enumeration order; groups with only one
        ' entry add nothing.
        fp4 = 0
        f = GetAllWindows()
        For k As Integer = 1 To f.Count
            Dim wnd As Collection = f(k)
            If wnd.Count > 1 Then
                Dim parentNode As TreeNode = Nothing
                For p As Integer = 1 To wnd.Count
                    pSpace = Encoding.GetEncoding("SHIFT-JIS").GetBytes(New String(" "c, 50))

                    ' The first item of each entry is padded in Shift-JIS bytes: below 30 bytes,
                    ' 50 spaces are added and the result cut to 30. A 4-byte name becomes the name
                    ' plus 26 spaces, while a name of 30 bytes or more stays as it is.
                    pClassName = Encoding.GetEncoding("SHIFT-JIS").GetBytes(wnd(p)(1))
                    If pClassName.Length < 30 Then
                        Dim lenA As Integer = pClassName.Length
                        ReDim Preserve pClassName(pClassName.Length + pSpace.Length - 1)
                        Array.Copy(pSpace, 0, pClassName, lenA, pSpace.Length)
                        ReDim Preserve pClassName(29)
                    End If
                    pClassNameString = Encoding.GetEncoding("SHIFT-JIS").GetString(pClassName)

                    ' The second item is padded the same way to 50 bytes; Trim removes this
                    ' padding when the line is read back.
                    pWinText = Encoding.GetEncoding("SHIFT-JIS").GetBytes(wnd(p)(2))
                    If pWinText.Length < 50 Then
                        Dim lenB As Integer = pWinText.Length
                        ReDim Preserve pWinText(pWinText.Length + pSpace.Length - 1)
                        Array.Copy(pSpace, 0, pWinText, lenB, pSpace.Length)
                        ReDim Preserve pWinText(49)
                    End If
                    pWinTextString = Encoding.GetEncoding("SHIFT-JIS").GetString(pWinText)

                    ' The first item of a group only becomes parentNode and is never written; only
                    ' the later items get a number and a line in the file.
                    If p = 1 Then
                        parentNode = New TreeNode(pClassNameString & " - " & pWinTextString)
                    Else
                        Dim childNode As New TreeNode(pClassNameString & " - " & pWinTextString)
                        fp4 = fp4 + 1
                        sbuf = fp4.ToString() & " strTitle : " & pWinTextString
                        PrintLine(fileNo, sbuf)
                    End If
                Next
            End If
        Next

        FileClose(fileNo)
        FileClose(fileNo2)

        fileName1 = strPath & "tmp\Hamlog_TForm_A1.txt"
        sr = New StreamReader(fileName1, Encoding.Default)
        fp1 = 0
        Do Until sr.Peek() = -1
            tmp1 = sr.ReadLine()
            ' Matching is by substring, so a later line that also contains the key overwrites the
            ' value. The value is the text between the first and second colon; for the time, which
            ' holds a colon itself, all the text after the first.
            If InStr(tmp1, "16 strTitle : ") > 0 Then
                Hamlog.mode_c = Trim(tmp1.Split(New String() {":"}, StringSplitOptions.None)(1))
            End If
            If InStr(tmp1, "17 strTitle : ") > 0 Then
                Hamlog.freq_c = Trim(tmp1.Split(New String() {":"}, StringSplitOptions.None)(1))
            End If
            If InStr(tmp1, "18 strTitle : ") > 0 Then
                Hamlog.his_c = Trim(tmp1.Split(New String() {":"}, StringSplitOptions.None)(1))
            End If
            If InStr(tmp1, "19 strTitle : ") > 0 Then
                Hamlog.my_c = Trim(tmp1.Split(New String() {":"}, StringSplitOptions.None)(1))
            End If
            If InStr(tmp1, "20 strTitle : ") > 0 Then
                Hamlog.time_c = Trim(tmp1.Split(New String() {":"}, 2, StringSplitOptions.None)(1))
            End If
            If InStr(tmp1, "21 strTitle : ") > 0 Then
                Hamlog.date_c = Trim(tmp1.Split(New String() {":"}, StringSplitOptions.None)(1))
            End If
            If InStr(tmp1, "22 strTitle : ") > 0 Then
                Hamlog.call_c = Trim(tmp1.Split(New String() {":"}, StringSplitOptions.None)(1))
            End If
        Loop
        sr.Close()

        ' A two-digit year above 50 gets the prefix 19, and one of 50 or below gets 20. The
        ' slashes are then removed, so a date of the form yy/mm/dd becomes eight digits.
        If Val(Strings.Left(Hamlog.date_c, 2)) > 50 Then
            Hamlog.ymd_utc = Replace("19" & Hamlog.date_c, "/", "")
        Else
            Hamlog.ymd_utc = Replace("20" & Hamlog.date_c, "/", "")
        End If
        ' Removing the colon and the letter U turns 12:34U into 1234.
        Hamlog.hhmm_utc = Replace(Hamlog.time_c, ":", "")
        Hamlog.hhmm_utc = Replace(Hamlog.hhmm_utc, "U", "")

        ' Run before the BAND field is built from band_c.
        Hamlog.freq_to_band()

        ' Each field follows the ADIF form <NAME:length>value with a trailing space; Len counts
        ' characters, so a 5-character call gives <CALL:5>.
        Hamlog.CALL_a = "<CALL:" & Len(Hamlog.call_c).ToString() & ">" & Hamlog.call_c & " "
        ' The lengths 8 and 4 are fixed, so they match only if the date and time reduced to that
        ' many characters above.
        Hamlog.QSO_DATE_a = "<QSO_DATE:8>" & Hamlog.ymd_utc & " "
        Hamlog.TIME_ON_a = "<TIME_ON:4>" & Hamlog.hhmm_utc & " "
        Hamlog.BAND_a = "<BAND:" & Len(Hamlog.band_c).ToString() & ">" & Hamlog.band_c & " "
        Hamlog.FREQ_a = "<FREQ:" & Len(Hamlog.freq_c).ToString() & ">" & Hamlog.freq_c & " "
        Hamlog.MODE_a = "<MODE:" & Len(Hamlog.mode_c).ToString() & ">" & Hamlog.mode_c & " "
        Hamlog.RST_SENT_a = "<RST_SENT:" & Len(Hamlog.his_c).ToString() & ">" & Hamlog.his_c & " "
        Hamlog.RST_RCVD_a = "<RST_RCVD:" & Len(Hamlog.my_c).ToString() & ">" & Hamlog.my_c & " "

        Hamlog.adif_head = Hamlog.CALL_a & Hamlog.QSO_DATE_a & Hamlog.TIME_ON_a & Hamlog.BAND_a & Hamlog.FREQ_a & Hamlog.MODE_a
        ' The QSL message field is added only when the setting is exactly "Yes"; otherwise the
        ' record ends with the two reports and <EOR>.
        If eQScc_QSLMSG = "Yes" Then
            QSLMSG_a = "<QSLMSG:" & Len(QSLMSG_str).ToString() & ">" & QSLMSG_str & " "
            Hamlog.adif_tail = Hamlog.RST_SENT_a & Hamlog.RST_RCVD_a & QSLMSG_a & "<EOR>"
        Else
            QSLMSG_a = ""
            Hamlog.adif_tail = Hamlog.RST_SENT_a & Hamlog.RST_RCVD_a & "<EOR>"
        End If

        ' The finished record is left here for send2eQSL to use.
        send2eQSL.last_qso_data_adif = Hamlog.adif_head & Hamlog.adif_tail

        Label1.Text = "終了"
    End Sub
End Class
