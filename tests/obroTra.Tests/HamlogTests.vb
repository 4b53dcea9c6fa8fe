''' <summary>
''' Checks freq_to_band at each band's lower edge, just below an edge, inside bands, and on empty or
''' non-numeric input, where Val gives 0 and band_c stays empty. For example, 49.99 passes the 28
''' edge but not 50, so it gives 10m.
''' </summary>
Public Class HamlogTests

    <Theory>
    <InlineData("1.8", "160m"), InlineData("1.9", "160m"), InlineData("1.79", ""), InlineData("", ""), InlineData("CW", "")>
    <InlineData("3.5", "80m"), InlineData("5", "60m"), InlineData("7", "40m"), InlineData("7.025", "40m")>
    <InlineData("10", "30m"), InlineData("14.2", "20m"), InlineData("18", "17m"), InlineData("21", "15m")>
    <InlineData("24", "12m"), InlineData("28", "10m"), InlineData("49.99", "10m"), InlineData("50", "6m")>
    <InlineData("144", "2m"), InlineData("419", "2m"), InlineData("420", "70cm"), InlineData("430", "70cm")>
    <InlineData("1200", "23cm"), InlineData("2300", "13cm"), InlineData("2400", "13cm"), InlineData("5600", "6cm")>
    <InlineData("10000", "3cm")>
    Sub FreqToBandTakesTheHighestLowerEdge(freq As String, band As String)
        Hamlog.freq_c = freq
        Hamlog.freq_to_band()
        Assert.Equal(band, Hamlog.band_c)
    End Sub
End Class
