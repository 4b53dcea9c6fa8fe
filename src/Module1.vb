Imports System.IO
Imports System.Text

Module Module1
    Public send_num_str As String
    Public send_num As Integer
    Public thw_last_QSO_str As String
    Public QSL_HowTo_str As String
    Public qsl_q As String
    Public qsl_s As String
    Public qsl_l As String
    Public qsl_sent_mark As String
    Public qsl_sent_mark_flag As String
    Public qsl_sent_c As String
    Public thw_qsl_q As String
    Public thw_qsl_s As String
    Public thw_qsl_l As String
    Public QSL_adi As String
    Public QSL_VIA_adi As String
    Public QSL_Rcvd_adi As String
    Public QSL_Sent_adi As String
    Public get_call As String
    Public get_code As String
    Public get_qth As String
    Public thw_call As String
    Public thw_date As String
    Public thw_date_flag As Integer
    Public thw_code As String
    Public thw_qth As String
    Public LineCount As Integer = 0
    ''' <summary>
    ''' Each FreeFile() in these initializers runs when the module's fields are set up and returns
    ''' the lowest file number not open at that moment, so the fixed offsets are what keep the
    ''' numbers apart; fileNo at +21 sits between fileNo20 (+20) and fileNo40 (+40).
    ''' </summary>
    Public fileNo As Integer = FreeFile() + 21
    Public WndProc_str As String
    Public get_from_thw_code_mae As String
    Public get_from_thw_call_mae As String
    Public disp_Form1_flag As Integer
    Public disp_Form5_flag As Integer

    Public fileNo1 As Integer = FreeFile()
    Public fileNo2 As Integer = FreeFile() + 1
    Public fileNo3 As Integer = FreeFile() + 2
    Public fileNo4 As Integer = FreeFile() + 3
    Public fileNo5 As Integer = FreeFile() + 4
    Public fileNo6 As Integer = FreeFile() + 5
    Public fileNo7 As Integer = FreeFile() + 6
    Public fileNo8 As Integer = FreeFile() + 7
    Public fileNo9 As Integer = FreeFile() + 8
    Public fileNo10 As Integer = FreeFile() + 9
    Public fileNo11 As Integer = FreeFile() + 10
    Public fileNo12 As Integer = FreeFile() + 11
    Public fileNo13 As Integer = FreeFile() + 12
    Public fileNo20 As Integer = FreeFile() + 20
    Public fileNo40 As Integer = FreeFile() + 40
    Public lbuf As String
    Public eQSLcc_Label13_Text_str As String
    Public eQSLcc_Label14_Text_str As String
    Public LineCount_fp As String
    Public QRZcom_Label5_Text_str As String
    Public QRZcom_Label14_Text_str As String
    Public HRDLOGnet_Label8_Text_str As String
    Public HRDLOGnet_Label14_Text_str As String
    Public Clublog_Label9_Text_str As String
    Public Clublog_Label14_Text_str As String
    Public LoTW_Label6_Text_str As String
    Public LoTW_Label14_Text_str As String
    Public web_url As String
    Public save_fileName As String
    Public Ret As Integer
    Public auto_sent_to_QRZcomLogbook As String
    Public QRZcomLogbook_API_key As String
    Public QRZcomLogbook_callsign As String
    Public QRZcomLogbook_last_qso_data_adif As String
    Public QSLMSG_str_Nr As String
    Public QSLMSG_str As String
    Public QSLMSG_a As String
    Public eQScc_QSLMSG As String
    Public QSLMSG_str_1 As String
    Public QSLMSG_str_2 As String
    Public QSLMSG_str_3 As String
    Public QSLMSG_str_4 As String
    Public QSLMSG_str_5 As String
    Public get_ver As String
    Public ver As String = "1.04"
    ''' <summary>
    ''' Ends with a backslash so callers can append relative names directly, as in strPath +
    ''' "results\ClubLog_処理所要時間.txt".
    ''' </summary>
    Public strPath As String = Application.StartupPath & "\"
    Public start_rec As String
    Public end_rec As String
    Public Zenkai_saisyu_rec As String
    Public tensou_jyogai_mode As String
    Public auto_sent_to_eqsl As String
    Public auto_sent_to_HRDLOGnet As String
    Public auto_sent_to_ClubLog As String
    ''' <summary>
    ''' A single Stopwatch is reset, started and stopped by both send_to_ClubLog_sub and
    ''' send_to_eQSL_sub, so their timings are only meaningful when the two do not run at the same
    ''' time.
    ''' </summary>
    Public sw As New Stopwatch()
    Public eQSLMember_ary As New List(Of String)()
    Public eQSLMember_AG_ary As New List(Of String)()
    Public LoTW_user_ary As New List(Of String)()
    Public Sts As Short
    Public Param As String
    Public in_file As String
    Public in_file_hdb As String
    Public in_file_adi As String
    Public in_file_disp As String
    Public out_filename As String
    Public Pending_flag As Integer
    Public today_str As String
    Public dx_out_flag As String

    Public in_file_hdb_rec As Integer
    Public in_file_adi_rec As Integer
    Public rec As Integer
    ''' <summary>
    ''' Upper bounds are inclusive in VB, so this array is 346 rows by 26 columns and
    ''' LoTW_app_mas_ary below is 346 by 6.
    ''' </summary>
    Public Matrix_ary(345, 25) As String
    Public LoTW_app_mas_ary(345, 5) As String
    Public hamlogpath As String
    Public sakini_hamlog_kidou_flag As Integer
    Public sTime0 As DateTime
    Public sTime1 As Single
    Public eTime0 As DateTime
    Public eTime1 As Single
    Public s_Time0 As DateTime
    Public s_Time1 As Single
    Public e_Time0 As DateTime
    Public e_Time1 As Single
    Public count_file_rec As Integer
    Public buf As String
    Public key_mae, tmp_mae, cty, dxcc As String
    Public index As Integer
    Public Calls_c As String
    Public ymd_c As String
    Public hhmm_c As String
    Public yy_c As String
    Public qsl_rcvd_c As String
    Public dxcc_c As String
    Public band_fp_ary(20) As String
    Public mode_fp_ary(10) As String

    Public fileName, fileName1, fileName2, fileName3 As String
    Public fileName4 As String
    Public fileName5, fileName6, fileName7 As String
    Public fileName8, fileName9, fileName10 As String
    Public fileName11, fileName12, fileName13 As String
    Public fileName20 As String
    Public fileName40 As String
    Public tmp, tmp0, tmp1, tmp2, tmp3, tmp4 As String
    Public tmp5, tmp6, tmp7, tmp8, tmp9 As String
    Public freq_thw As String

    Public buf0, buf1, buf2, buf3, buf4, buf5, buf6 As String
    Public fp As Integer
    Public fp1 As Integer
    Public fp2 As Integer
    Public fp3 As Integer
    Public fp4 As Integer
    Public ffp5 As Integer

    Public Matrix_ary_rec As Integer
    Public LoTW_app_mas_ary_rec As Integer
    Public error_log_flag As Integer
    ''' <summary>
    ''' Typed as Object so it can take the Boolean result of each Like test in JA_or_DX_check_sub.
    ''' </summary>
    Public MyCheck As Object
    Public MyCheck_fp As Integer
    Public calls_chk As String
    Public dx_ja_str As String
    ''' <summary>
    ''' Returns Mystring cut or padded to exactly nLen Shift_JIS bytes, so text mixing half-width
    ''' and full-width characters lines up in fixed-width columns.
    ''' </summary>
    Public Function fStrCut(Mystring As String, nLen As Integer) As String
        'Mystring:切りたい文字列、nLen:バイト数で切りたい所まで（半角１バイト、全角２バイト）
        If Mystring Is Nothing Then Mystring = "---- "
        ' A width below 1 also falls back to "---- "; with nLen 0 those five bytes go down the cut
        ' path and an empty string is returned.
        If nLen < 1 Or Mystring.Length < 1 Then Mystring = "---- "
        'バイト数を計算するためにShift JISで
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ' len - Mystring.Length is the number of characters that take two bytes.
        Dim len As Integer = enc.GetByteCount(Mystring)

        ' PadRight counts characters, so the target is lowered by the two-byte count: "あA" has
        ' Length 2 and 3 bytes, and nLen 6 gives PadRight(5), adding three spaces for 6 bytes in
        ' all.
        If len <= nLen Then
            '文字区切りの必要なし
            Return Mystring.PadRight(nLen - (len - Mystring.Length), " "c)
        End If

        'バイト型配列にする
        Dim bs As Byte() = enc.GetBytes(Mystring)

        'バイト単位で切り取る
        Dim result As String = enc.GetString(bs, 0, nLen)

        '終端のNull文字は削除
        If result.EndsWith(Chr(0)) Or result.EndsWith("・") Then
            '終端がNullだった時
            result = enc.GetString(bs, 0, nLen - 1) + " "
        End If

        ' A cut at nLen bytes can split a two-byte character; when the decoded tail is Chr(0) or
        ' "・", one byte fewer is decoded and a space is appended, so the width is still nLen
        ' bytes.
        Return result
    End Function
    ''' <summary>
    ''' InStr is 1-based and returns 0 when there is no Chr(0), so the whole string comes back
    ''' unchanged; "ABC" &amp; Chr(0) &amp; "xy" gives n = 4 and "ABC". myString is ByRef but is
    ''' never assigned.
    ''' </summary>
    Public Function fNullCut(ByRef myString As String) As String
        '区切り文字のNullが出てくるまでの間を返す
        Dim n As Integer = InStr(myString, Chr(0))
        If n > 0 Then
            Return Left(myString, n - 1)
        Else
            Return myString
        End If
    End Function
    ''' <summary>
    ''' The ANSI entry point, so the URL and the target file name are marshalled as single-byte
    ''' strings; a return of 0 means success.
    ''' </summary>
    Public Declare Function URLDownloadToFile Lib "urlmon" Alias "URLDownloadToFileA" ( _
        ByVal pCaller As Integer, _
        ByVal szURL As String, _
        ByVal szFileName As String, _
        ByVal dwReserved As Integer, _
        ByVal lpfnCB As Integer) As Integer

    ''' <summary>
    ''' MyCheck_fp counts how many of three Like patterns calls_chk matches; one or more gives "ja".
    ''' </summary>
    Public Sub JA_or_DX_check_sub()
        'ja か dx かを判定するサブルーチン
        calls_chk = "FP/K0XYZ"
        MyCheck_fp = 0
        ' A literal 7, one letter from J to N, one digit (#), then anything (*); the next two
        ' tests work the same way with 8 and with J followed by A to S.
        MyCheck = calls_chk Like "7[J-N]#*"
        If (MyCheck = True) Then
            MyCheck_fp += 1
        End If
        MyCheck = calls_chk Like "8[J-N]#*"
        If (MyCheck = True) Then
            MyCheck_fp += 1
        End If
        MyCheck = calls_chk Like "J[A-S]#*"
        If (MyCheck = True) Then
            MyCheck_fp += 1
        End If
        ' With calls_chk set to "FP/K0XYZ", the leading F fits none of the patterns, so MyCheck_fp
        ' stays 0 and the result is "dx".
        If MyCheck_fp > 0 Then
            dx_ja_str = "ja"
        Else
            dx_ja_str = "dx"
        End If
    End Sub

    ''' <summary>
    ''' Reads lines until Peek returns -1, so an empty file gives 0 and a last line with no newline
    ''' still counts. The count is returned and also stored as text in the String LineCount_fp.
    ''' </summary>
    Public Function GetLinesOfTextFile(ByVal FileName As String) As Integer
        Dim i As Integer
        Dim cReader As System.IO.StreamReader
        cReader = New System.IO.StreamReader(FileName)

        Do While cReader.Peek >= 0
            cReader.ReadLine()
            i = i + 1
        Loop
        cReader.Close()
        LineCount_fp = i
        Return i
    End Function
End Module
