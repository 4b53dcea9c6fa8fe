''' <summary>
''' The contact read from the logging program's window, and the ADIF fields built from it.
''' </summary>
Module Hamlog
    Public mode_c, freq_c, his_c, my_c, time_c, date_c, call_c, band_c As String
    Public ymd_utc, hhmm_utc As String
    Public CALL_a, QSO_DATE_a, TIME_ON_a, BAND_a, FREQ_a, MODE_a, RST_SENT_a, RST_RCVD_a As String
    ' The record's fields before a sender's STATION_CALLSIGN (call to mode) and after it (reports to <EOR>).
    Public adif_head, adif_tail As String
    Public send_csv As String

    ' The lower edge of each band in MHz and its ADIF name.
    Private ReadOnly band_edge() As Double = {1.8, 3.5, 5, 7, 10, 14, 18, 21, 24, 28, 50, 144, 420, 1200, 2300, 5600, 10000}
    Private ReadOnly band_name() As String = {"160m", "80m", "60m", "40m", "30m", "20m", "17m", "15m", "12m", "10m", "6m", "2m", "70cm", "23cm", "13cm", "6cm", "3cm"}

    ''' <summary>
    ''' Sets band_c to the band whose lower edge is the highest one not above freq_c; below 1.8 MHz,
    ''' or with no number, band_c is empty.
    ''' </summary>
    Sub freq_to_band()
        band_c = ""
        For i As Integer = 0 To band_edge.Length - 1
            If Val(freq_c) >= band_edge(i) Then band_c = band_name(i)
        Next
    End Sub
End Module
