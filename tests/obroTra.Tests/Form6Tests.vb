''' <summary>
''' Drives Form6's list buttons: Button1 loads the eQSL member list and Button2 looks a call up in
''' it, Button3 counts the LoTW user lines, and Button5 downloads the member list into a folder
''' named by today's date. Lists go to Form6's fixed Windows paths through PlaceList. The form is
''' shown in the constructor and disposed after each test.
''' </summary>
Public Class Form6Tests
    Implements IDisposable
    Private ReadOnly form As New Form6()

    Public Sub New()
        UseOutDir()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    <Fact>
    Sub Button2LooksN0CallUpInTheListThatButton1Loaded()
        ' The member arrays are module-level and outlive the form, so they are emptied to give a
        ' known start.
        eQSLMember_ary.Clear() : eQSLMember_AG_ary.Clear()
        PlaceList("C:\eQSL2Thw\eQSLMemberList.csv", {"members", "Call,Since,Call with suffix", "K1ABC,2018,K1ABC (AG)"})
        form.Button1.PerformClick()
        ' Of the list's three lines, the first two are not counted, which gives 1.
        Assert.Equal("終了 ： 1", form.Label2.Text)
        form.Button2.PerformClick()
        Assert.Equal("N0CALL : not AG", form.Label3.Text)

        PlaceList("C:\eQSL2Thw\eQSLMemberList.csv", {"members", "Call,Since,Call with suffix", "N0CALL,2019,N0CALL (AG)"})
        form.Button1.PerformClick()
        form.Button2.PerformClick()
        Assert.Equal("N0CALL (AG)", form.Label3.Text)
    End Sub

    <Fact>
    Sub Button3CountsTheLotwUsers()
        PlaceList("C:\ARRL\lotw-user-activity.csv", {"JA1ABC,2026-11-30,12:01:02", "K1ABC,2025-07-19,03:30:44", "N0CALL,2026-12-01,22:45:10"})
        form.Button3.PerformClick()
        Assert.Equal("終了 ： 3", form.Label2.Text)
    End Sub

    <Fact>
    Sub Button5DownloadsTheMemberListIntoTodaysFolder()
        Dim saved As String = Path.Combine(OutDir, Now.ToString("yyyyMMdd"), "eQSLMemberList.csv")
        File.Delete(saved)
        form.Button5.PerformClick()
        Assert.Equal(File.ReadAllLines(Path.Combine(StubsDir(), "eQSLMemberList.csv")), File.ReadAllLines(saved))
        Assert.Equal("件数：5", form.Label4.Text)
    End Sub
End Class
