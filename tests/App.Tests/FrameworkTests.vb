Imports Framework = AspNetMaker9_Travel_System_Centralized

' The framework rules that the pages rest on
Public Class FrameworkTests

    <Fact>
    Public Sub PagerOnTheLastPageBoundary()
        ' The assertions read the arguments as start 21, 20 per page and 40 records. Record 21
        ' lies on page 2, which is the last page, so Next is off, Prev starts at 1 and Last starts
        ' at 21.
        Dim pager As New Framework.cPrevNextPager(21, 20, 40)
        Assert.Equal(2, pager.CurrentPage)
        Assert.Equal(2, pager.PageCount)
        Assert.Equal(21, pager.FromIndex)
        Assert.Equal(40, pager.ToIndex)
        Assert.False(pager.NextButton.Enabled)
        Assert.True(pager.PrevButton.Enabled)
        Assert.Equal(1, pager.PrevButton.Start)
        Assert.Equal(21, pager.LastButton.Start)
        ' With 41 records the page count rounds up to 3, and the last page starts at record 41.
        ' Starting at record 1 disables First.
        Dim first As New Framework.cPrevNextPager(1, 20, 41)
        Assert.Equal(3, first.PageCount)
        Assert.Equal(41, first.LastButton.Start)
        Assert.False(first.FirstButton.Enabled)
    End Sub

    <Fact>
    Public Sub DateFormat11RoundTrips()
        ' Format 11 reads the first field as the day and the second as the month, with a 24-hour
        ' time. Formatting the parsed value with the same format gives back the original text.
        Dim value As Object = Framework.ew_UnformatDateTime("05/01/2026 14:03:09", 11)
        Assert.Equal(New DateTime(2026, 1, 5, 14, 3, 9), value)
        Assert.Equal("05/01/2026 14:03:09", Framework.ew_FormatDateTime(value, 11))
        ' Text that cannot be parsed comes back unchanged rather than as Nothing or an exception.
        Assert.Equal("not a date", Framework.ew_UnformatDateTime("not a date", 11))
    End Sub

    <Fact>
    Public Sub AddMessageJoinsMessages()
        Dim msg As String = ""
        Framework.ew_AddMessage(msg, "First")
        ' An empty message is skipped, so no extra separator appears; non-empty messages are
        ' joined with <br />.
        Framework.ew_AddMessage(msg, "")
        Framework.ew_AddMessage(msg, "Second")
        Assert.Equal("First<br />Second", msg)
    End Sub
End Class
