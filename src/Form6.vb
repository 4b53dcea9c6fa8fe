' Loads two comma-separated call-sign lists into shared lists, looks up fixed call signs in them,
' and downloads fresh copies of both lists into a folder named for today's date. Button1 fills two
' parallel lists from one file and Button3 fills a third list from another. Button2 and Button4
' can only find a match after Button1 has run. The downloads write to the dated folder and only
' report line counts, while the loaders read fixed paths, so a downloaded file is not loaded from
' where it was saved. Every handler times itself with the shared stopwatch and shows the elapsed
' time in Label1.
Imports System.IO
Public Class Form6

    Private Sub Form6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = "" : Label2.Text = ""
        Label3.Text = "" : Label4.Text = ""
        Label5.Text = ""
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        sw.Reset() : sw.Start()   '処理速度測定用
        Label1.Text = "" : Label2.Text = ""
        Label3.Text = "" : Label4.Text = ""
        Label5.Text = ""

        fileName4 = "C:\eQSL2Thw\eQSLMemberList.csv"

        ' If the file is missing nothing is read and fp keeps its previous value, so Label2 shows
        ' the count from an earlier run.
        If File.Exists(fileName4) Then
            Dim sr As New StreamReader(fileName4, System.Text.Encoding.Default)
            fp = 0
            ' The second line is also read and dropped, so data starts on the third line; Button5
            ' subtracts the same two lines from its count.
            buf = sr.ReadLine   '先頭行スキップ
            buf = sr.ReadLine   '２行目
            Do Until sr.Peek = -1
                buf = sr.ReadLine
                Dim result() As String = buf.Split(","c)
                tmp1 = Trim(result(0))


                ' Both lists must stay index-aligned, because Button2 and Button4 read the suffix
                ' at the index found for the call sign. A line with fewer than three comma fields
                ' is skipped. The lists are not cleared here, so every click appends the file again.
                If result.Length < 3 Then Continue Do
                eQSLMember_ary.Add(result(0))     'コールサイン（大文字）
                eQSLMember_AG_ary.Add(result(2))  'コールサイン + サフィックス

                ' fp counts only the lines actually added, so lines skipped for having too few
                ' fields are not included.
                fp += 1
            Loop
            sr.Close()
        End If

        sw.Stop()
        ' Each part is padded to at least two digits, but Milliseconds runs from 0 to 999, so 7 ms
        ' shows as "07" and 123 ms as "123"; for example, 1 min 5 s 123 ms becomes "01:05:123".
        lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")
        Label1.Text = lbuf
        Label1.ForeColor = Color.Green : Label1.Refresh()
        Label2.Text = "終了 ： " & fp.ToString

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        sw.Reset() : sw.Start()   '処理速度測定用
        Label1.Text = "" : Label2.Text = ""
        Label3.Text = "" : Label4.Text = ""
        Label5.Text = ""

        tmp2 = "N0CALL"
        ' IndexOf returns the first matching position or a negative value, so after repeated
        ' Button1 clicks have added duplicates, the first copy is the one found.
        index = eQSLMember_ary.IndexOf(tmp2)
        If index >= 0 Then
            tmp3 = eQSLMember_AG_ary(index)
            Label3.Text = tmp3
        Else
            Label3.Text = tmp2 & " : not AG"
        End If


        sw.Stop()
        lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")
        Label1.Text = lbuf
        Label1.ForeColor = Color.Green : Label1.Refresh()
        ' fp here is whatever the last load or download left, not a result of this lookup.
        Label2.Text = "終了 ： " & fp.ToString

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        sw.Reset() : sw.Start()   '処理速度測定用
        Label1.Text = "" : Label2.Text = ""
        Label3.Text = "" : Label4.Text = ""
        Label5.Text = ""
        fileName4 = "C:\ARRL\lotw-user-activity.csv"
        If File.Exists(fileName4) Then
            Dim sr As New StreamReader(fileName4, System.Text.Encoding.Default)
            fp = 0
            ' Unlike Button1, no lines are skipped, so a header line, if present, is stored and
            ' counted too.
            Do Until sr.Peek = -1
                buf = sr.ReadLine
                Dim result() As String = buf.Split(","c)
                tmp1 = Trim(result(0))

                ' Only the first field is kept, and the list is not cleared, so each click appends
                ' the whole file again.
                LoTW_user_ary.Add(result(0))
                fp += 1
            Loop
            sr.Close()
        End If

        sw.Stop()
        lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")
        Label1.Text = lbuf
        Label1.ForeColor = Color.Green : Label1.Refresh()
        Label2.Text = "終了 ： " & fp.ToString

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        sw.Reset() : sw.Start()   '処理速度測定用
        Label1.Text = "" : Label2.Text = ""
        Label3.Text = "" : Label4.Text = ""
        Label5.Text = ""

        tmp2 = "ZZ90IARU"
        index = eQSLMember_ary.IndexOf(tmp2)
        ' When the call sign is not found, Label3 stays empty.
        If index >= 0 Then
            tmp3 = eQSLMember_AG_ary(index)
            Label3.Text = tmp3
        Else

        End If


        sw.Stop()
        lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")
        Label1.Text = lbuf
        Label1.ForeColor = Color.Green : Label1.Refresh()
        Label2.Text = "終了"
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        sw.Reset() : sw.Start()   '処理速度測定用
        Label1.Text = "" : Label2.Text = "" : Label3.Text = ""
        Label4.Text = "" : Label5.Text = ""

        web_url = "http://www.eqsl.cc/DownloadedFiles/eQSLMemberList.csv"

        ' Month and day are padded by prefixing "0" and keeping the last two characters: 3 gives
        ' "03", and 12 gives "012" and then "12".
        buf1 = Now.Year : buf2 = Strings.Right("0" & Now.Month, 2) : buf3 = Strings.Right("0" & Now.Day, 2)
        buf0 = strPath & buf1 & buf2 & buf3 & "\"
        ' CreateDirectory does nothing when the folder already exists, so repeated clicks on the
        ' same day reuse the folder.
        System.IO.Directory.CreateDirectory(buf0)
        save_fileName = buf0 & "eQSLMemberList.csv"

        ' URLDownloadToFile returns zero on success; any other result leaves the labels cleared
        ' and the stopwatch running.
        Ret = URLDownloadToFile(0, web_url, save_fileName, 0, 0)
        If Ret = 0 Then
            Dim allLines As String() = File.ReadAllLines(save_fileName, System.Text.Encoding.Default)
            Dim count As Integer = allLines.Count
            ' The two lines subtracted match the two that Button1 skips, so a file of 1002 lines
            ' reports 1000 entries.
            fp = count - 2
            Label4.Text = "件数：" & fp.ToString

            sw.Stop()
            lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")
            Label1.Text = lbuf
            Label1.ForeColor = Color.Green : Label1.Refresh()
            Label2.Text = "終了"

        Else

        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        sw.Reset() : sw.Start()   '処理速度測定用
        Label1.Text = "" : Label2.Text = "" : Label3.Text = ""
        Label4.Text = "" : Label5.Text = ""

        web_url = "https://lotw.arrl.org/lotw-user-activity.csv"

        buf1 = Now.Year : buf2 = Strings.Right("0" & Now.Month, 2) : buf3 = Strings.Right("0" & Now.Day, 2)
        buf0 = strPath & buf1 & buf2 & buf3 & "\"
        System.IO.Directory.CreateDirectory(buf0)
        save_fileName = buf0 & "lotw-user-activity.csv"
        Ret = URLDownloadToFile(0, web_url, save_fileName, 0, 0)
        If Ret = 0 Then
            Dim allLines As String() = File.ReadAllLines(save_fileName, System.Text.Encoding.Default)
            Dim count As Integer = allLines.Count
            ' Every line is counted here, matching Button3, which skips none.
            fp = count
            Label5.Text = "件数：" & fp.ToString

            sw.Stop()
            lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")
            Label1.Text = lbuf
            Label1.ForeColor = Color.Green : Label1.Refresh()
            Label2.Text = "終了"

        Else

        End If
    End Sub
End Class
