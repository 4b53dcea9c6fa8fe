Imports System.IO

''' <summary>
''' Main window: a status label per service, and buttons to the contact reader (Form4), the member
''' lists (Form6) and the send of the record that Form4 built.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With no settings file every switch stays empty, so nothing is sent.
        If File.Exists(strPath & "obroTra_settings.ini") Then
            load_settings()
        End If
    End Sub

    Private Sub load_settings()
        fileName6 = strPath & "obroTra_settings.ini"
        FileOpen(fileNo6, fileName6, OpenMode.Input)
        Do Until EOF(fileNo6)
            ' Whole lines, since a value such as the QSL message may hold a comma.
            Dim kv() As String = LineInput(fileNo6).Split(New Char() {"="c}, 2)
            If kv.Length = 2 Then
                Select Case Trim(kv(0))
                    Case "login_id" : login_id = kv(1)
                    Case "login_password" : login_password = kv(1)
                    Case "qth_nickname" : qth_nickname = kv(1)
                    Case "Clublog_mailaddress" : Clublog_mailaddress = kv(1)
                    Case "Clublog_password" : Clublog_password = kv(1)
                    Case "Clublog_callsign" : Clublog_callsign = kv(1)
                    Case "HRDLOGnet_user" : HRDLOGnet_user = kv(1)
                    Case "HRDLOGnet_UploadCode" : HRDLOGnet_UploadCode = kv(1)
                    Case "QRZcomLogbook_API_key" : QRZcomLogbook_API_key = kv(1)
                    Case "QRZcomLogbook_callsign" : QRZcomLogbook_callsign = kv(1)
                    Case "tqslPath" : tqslPath = kv(1)
                    Case "eQScc_QSLMSG" : eQScc_QSLMSG = kv(1)
                    Case "QSLMSG_str" : QSLMSG_str = kv(1)
                    Case "auto_sent_to_eqsl" : auto_sent_to_eqsl = kv(1)
                    Case "auto_sent_to_LoTW" : auto_sent_to_LoTW = kv(1)
                    Case "auto_sent_to_ClubLog" : auto_sent_to_ClubLog = kv(1)
                    Case "auto_sent_to_HRDLOGnet" : auto_sent_to_HRDLOGnet = kv(1)
                    Case "auto_sent_to_QRZcomLogbook" : auto_sent_to_QRZcomLogbook = kv(1)
                End Select
            End If
        Loop
        FileClose(fileNo6)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Form4.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form6.Show()
    End Sub

    ''' <summary>
    ''' Sends the record that Form4 built to each service whose switch is "Yes".
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The senders alternate their label colours by odd and even sends.
        send_num += 1
        If send_num Mod 2 = 1 Then
            send_num_str = "odd"
        Else
            send_num_str = "even"
        End If
        send_csv = Hamlog.call_c & "," & Hamlog.ymd_utc & "," & Hamlog.hhmm_utc & "," & Hamlog.freq_c & "," & Hamlog.mode_c

        If auto_sent_to_eqsl = "Yes" Then
            send_to_eQSL_sub()
        End If
        If auto_sent_to_LoTW = "Yes" Then
            send_to_LoTW_sub()
            check_LoTW_results_sub()
        End If
        If auto_sent_to_ClubLog = "Yes" Then
            send_to_ClubLog_sub()
        End If
        If auto_sent_to_HRDLOGnet = "Yes" Then
            send_to_HRDLOGnet_sub()
        End If
        If auto_sent_to_QRZcomLogbook = "Yes" Then
            send_to_QRZcomLogbook_sub()
        End If
    End Sub
End Class
