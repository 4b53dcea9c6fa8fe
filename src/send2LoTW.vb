' Uploads the last QSO through an external program and records its result. send_to_LoTW_sub writes
' send2eQSL.last_qso_data_adif to send2LoTW.adi, runs the program at tqslPath on it, stores the
' program's error output in results\send2LoTW_results.txt and marks Label6 OK.
' check_LoTW_results_sub must run afterwards, because it reads that results file to set the final
' OK or NG strings. Both methods share fileName1, tmp and the LoTW label strings with the wider
' program.
Imports System.IO
Imports System.Diagnostics

Module send2LoTW
    ''' <summary>
    ''' Written with OpenMode.Output on each run, so the file only ever holds the latest QSO.
    ''' </summary>
    Public filePathAdidata As String
    ''' <summary>
    ''' If this path is wrong, Proc1.Start throws and the exception reaches the caller.
    ''' </summary>
    Public tqslPath As String
    Public auto_sent_to_LoTW As String

    'for Send Contact Data to LoTW
    Private resText As String

    '==========================================================================================================================================================================================
    ' for Send Contact Data to LoTW   at QSO-Log  by w2LogBook_s
    '==========================================================================================================================================================================
    Sub send_to_LoTW_sub()
        sw.Reset()
        sw.Start()

        tmp = send2eQSL.last_qso_data_adif
        filePathAdidata = strPath & "send2LoTW.adi"
        FileOpen(fileNo5, filePathAdidata, OpenMode.Output)
        PrintLine(fileNo5, send2eQSL.last_qso_data_adif)
        FileClose(fileNo5)

        fileName1 = strPath & "results\send2LoTW_results.txt"
        ' This file is overwritten on every run. check_LoTW_results_sub scans it for the tool's
        ' final status.
        FileOpen(fileNo2, fileName1, OpenMode.Output)

        Dim Proc1 As New System.Diagnostics.Process()
        Proc1.StartInfo.FileName = tqslPath
        Proc1.StartInfo.UseShellExecute = False
        Proc1.StartInfo.RedirectStandardOutput = True
        Proc1.StartInfo.RedirectStandardInput = True
        Proc1.StartInfo.RedirectStandardError = True
        Proc1.StartInfo.CreateNoWindow = True

        Dim options As String = " -d -u -a all -q "     ' at  2020/10/06

        ' The quotes keep a strPath that contains spaces as one argument.
        Proc1.StartInfo.Arguments = options & _
                                     """" & filePathAdidata & """"

        ' When the start fails, the results file is closed before the rethrow, so fileNo2 is not
        ' left open.
        Try
            Proc1.Start()
        Catch
            FileClose(fileNo2)
            Throw
        End Try
        ' Both streams are read to the end before WaitForExit, so the wait starts only after the
        ' tool has closed them. The error stream is read alongside, so neither pipe fills.
        Dim error1Task = Proc1.StandardError.ReadToEndAsync()
        Dim input1 As String = Proc1.StandardOutput.ReadToEnd
        Dim error1 As String = error1Task.Result
        Proc1.WaitForExit()
        Proc1.Close()

        ' Only the error stream goes into the results file, so check_LoTW_results_sub can see the
        ' success line only if the program writes it there.
        PrintLine(fileNo2, error1)
        PrintLine(fileNo2, "--------------------------------------------------------")
        PrintLine(fileNo2, "Using obroTra_s.exe  ver " & ver & "  @EVVOTEC")
        PrintLine(fileNo2, "")
        PrintLine(fileNo2, filePathAdidata)
        PrintLine(fileNo2, "")
        PrintLine(fileNo2, send2eQSL.last_qso_data_adif)
        FileClose(fileNo2)

        ' This is set to OK without looking at the tool's output. Parsing the results file is left
        ' to check_LoTW_results_sub.
        LoTW_Label6_Text_str = " OK  "                                              'for adi_send - LoTW
        LoTW_Label14_Text_str = "転送ＯＫ"                                            'for adi_send - LoTW
        ' The label was just set to OK, so only Lime (odd runs) or Cyan (even runs) can be reached
        ' here.
        If send_num_str = "odd" Then
            If LoTW_Label6_Text_str = " OK  " Then
                Form1.Label6.BackColor = Color.Lime
            ElseIf LoTW_Label6_Text_str = " NG  " Then
                Form1.Label6.BackColor = Color.Red
            End If
        ElseIf send_num_str = "even" Then
            If LoTW_Label6_Text_str = " OK  " Then
                Form1.Label6.BackColor = Color.Cyan
            ElseIf LoTW_Label6_Text_str = " NG  " Then
                Form1.Label6.BackColor = Color.Orange
            End If
        End If

        Form1.Label6.Text = LoTW_Label6_Text_str                                    'for adi_send - LoTW
        Form1.Label6.Refresh()

        Form1.Label14.Text = LoTW_Label14_Text_str & " : " & send_csv              'for adi_send - LoTW
        Form1.Label14.Refresh()

        Form1.Label6.Refresh()

        sw.Stop()
        ' The format is minutes:seconds:milliseconds, and milliseconds keep three digits from 100
        ' up. For example, 1 min 5 s 42 ms gives 01:05:42, and 345 ms ends the string with 345.
        lbuf = sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00") & ":" & sw.Elapsed.Milliseconds.ToString("00")

        Dim buff1 As String
        Dim buff2 As String
        buff1 = Date.Now.ToString("yyyy年MM月dd日dddd")
        buff2 = Date.Now.ToString("HH時mm分ss秒")
        FileOpen(fileNo7, strPath & "results\LoTW_処理所要時間.txt", OpenMode.Append)
        PrintLine(fileNo7, buff1 & "  " & buff2)
        PrintLine(fileNo7, "処理所要時間  =  " & lbuf)
        PrintLine(fileNo7, LoTW_Label14_Text_str)                                   'for adi_send - LoTW
        PrintLine(fileNo7, "---------------")
        PrintLine(fileNo7, "")
        FileClose(fileNo7)
    End Sub

    Sub check_LoTW_results_sub()
        fileName1 = strPath & "results\send2LoTW_results.txt"
        ' fp1 becomes 1 only when a line containing Final Status: Success(0) is found. A missing
        ' file, or a LineCount_fp of zero after GetLinesOfTextFile, leaves fp1 at 0 and gives NG.
        fp1 = 0
        If File.Exists(fileName1) Then
            GetLinesOfTextFile(fileName1)
            If LineCount_fp > 0 Then
                ' The file is read with Encoding.Default, the system's ANSI code page.
                Using sr1 As New StreamReader(fileName1, System.Text.Encoding.Default)
                    Do While sr1.Peek() <> -1                                          ': 最後の行ではない限り
                        tmp = sr1.ReadLine()                               'データを1行読み込む
                        ' On the first match the form shows 転送完了 at once, and reading stops.
                        If InStr(tmp, "Final Status: Success(0)") > 0 Then
                            LoTW_Label6_Text_str = " OK  "
                            LoTW_Label14_Text_str = "転送完了"
                            Form1.Label6.Text = LoTW_Label6_Text_str
                            Form1.Label6.Refresh()
                            Form1.Label14.Text = LoTW_Label14_Text_str & " : " & send_csv
                            Form1.Label14.Refresh()

                            fp1 = 1
                            Exit Do
                        End If
                    Loop
                    sr1.Close()
                End Using
            End If
        End If

        ' These assignments change only the strings. On success Label14 keeps showing 転送完了 while
        ' the string becomes 転送ＯＫ, and on failure the NG text is not put on the form here.
        If fp1 = 1 Then
            LoTW_Label6_Text_str = " OK  "
            LoTW_Label14_Text_str = "転送ＯＫ"
        Else
            LoTW_Label6_Text_str = " NG  "
            LoTW_Label14_Text_str = "転送失敗"
        End If
    End Sub

End Module
