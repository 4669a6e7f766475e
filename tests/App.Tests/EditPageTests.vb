Imports Framework = AspNetMaker9_Travel_System_Centralized

' Company_Aboutedit.aspx through the running site (About 1 is shown, About 4 is changed)
Public Class EditPageTests

    Private Shared Function Form(ByVal title As String, ByVal sort As String) As List(Of KeyValuePair(Of String, String))
        ' The form targets About 4 of company 2 and leaves out x_Show, so a caller that needs it
        ' appends the field itself.
        Return New Dictionary(Of String, String) From {{"a_edit", "U"}, {"x_AboutID", "4"}, {"x_CompanyID", "2"}, {"x_Title_Unused", title}, {"x_Sort", sort}, {"x_ApplicationIDs", "2"}}.ToList()
    End Function

    Private Shared Function Stored() As OrderedDictionary
        Using conn As New Framework.cConnection()
            ' The stored row is read straight from the table, bypassing the page, so assertions
            ' compare against what was actually saved. (0) requires that AboutID 4 exists.
            Return conn.GetRows("SELECT * FROM [dbo].[Company_About] WHERE [AboutID] = 4")(0)
        End Using
    End Function

    <Fact>
    Public Sub FormShowsStoredValuesAndLookups()
        Dim html = Site.Text(Site.SignedIn().Get("Company_Aboutedit.aspx?AboutID=1"))
        Assert.Contains("<option value=""1"" selected=""selected"">" & vbCrLf & "Alpha Travel", html)
        ' Names that the company and application lookups filter out must not appear anywhere on
        ' the page, not only outside the selected options.
        Assert.DoesNotContain("Hidden", html)
        Assert.Contains("value=""About 1""", html)
        ' Each application listed in the stored ApplicationIDs is rendered as a checked checkbox.
        Assert.Contains("value=""1"" checked=""checked"" />Booking", html)
        Assert.Contains("value=""2"" checked=""checked"" />Hotels", html)
        Assert.DoesNotContain("Cars", html)
        Assert.DoesNotContain("Unpaid", html)
        Assert.Contains("name=""a_edit"" id=""a_edit"" value=""U""", html)
        Assert.Contains("name=""x_AboutID"" id=""x_AboutID"" value=""1""", html)
    End Sub

    <Fact>
    Public Sub MissingOrUnknownKeyGoesToTheList()
        Dim s = Site.SignedIn()
        ' Both a missing key and a key with no row answer with a redirect to the list page rather
        ' than an empty form.
        Assert.Equal("Company_Aboutlist.aspx", Site.Location(s.Get("Company_Aboutedit.aspx")))
        Assert.Equal("Company_Aboutlist.aspx", Site.Location(s.Get("Company_Aboutedit.aspx?AboutID=999")))
        Assert.Contains("No records found", Site.Text(s.Get("Company_Aboutedit.aspx?AboutID=2")))
    End Sub

    <Fact>
    Public Sub InvalidPostShowsMessagesAndChangesNothing()
        Dim before = Stored()
        ' The empty title and the non-integer sort fail together, and both messages appear in the
        ' same response. Validation therefore reports every error, not just the first.
        Dim html = Site.Text(Site.SignedIn().Post("Company_Aboutedit.aspx?AboutID=4", Form("", "4a")))
        Assert.Contains("Please enter required field - Title", html)
        Assert.Contains("Incorrect integer - Sort", html)
        Assert.Contains("value=""4a""", html)
        ' The stored title is compared with the snapshot taken before the post, which shows the
        ' invalid post wrote nothing.
        Assert.Equal(before("Title_Unused"), Stored()("Title_Unused"))
    End Sub

    <Fact>
    Public Sub ValidPostUpdatesTheRowAndItsAuditFields()
        Dim s = Site.SignedIn()
        Dim r = s.Post("Company_Aboutedit.aspx?AboutID=4", Form("Über uns", "7"))
        Assert.Equal("Company_Aboutlist.aspx", Site.Location(r))
        Dim row = Stored()
        Assert.Equal("Über uns", row("Title_Unused"))
        Assert.Equal(7, row("Sort"))
        ' CompanyID and ApplicationIDs are saved as posted, with ApplicationIDs kept as the text
        ' "2".
        Assert.Equal(2, row("CompanyID"))
        Assert.Equal("2", row("ApplicationIDs"))
        ' The form has no x_Show field, and the stored Show becomes False.
        Assert.Equal(False, row("Show"))
        ' The edit fields take the signed-in user (1) and a time within five minutes of now. The
        ' add user and add time keep their seeded values, so an update must leave them alone.
        Assert.Equal(1, row("UserID_Edit"))
        Assert.True(DateTime.Now.Subtract(CDate(row("Date_Edit"))).TotalMinutes < 5)
        Assert.Equal(2, row("UserID_Add"))
        Assert.Equal(New DateTime(2026, 1, 4, 10, 0, 0), row("Date_Add"))
        ' The success message is shown on the next load only and is gone on the load after it.
        Assert.Contains("Update succeeded", Site.Text(s.Get("Company_Aboutedit.aspx?AboutID=4")))
        Assert.DoesNotContain("Update succeeded", Site.Text(s.Get("Company_Aboutedit.aspx?AboutID=4")))
    End Sub

    <Fact>
    Public Sub ShowTakesTheYesAndNoOptionValues()
        Dim s = Site.SignedIn()
        ' Posting "1" and then "0" makes each post change the stored value, whatever Show held
        ' before the loop.
        For Each value In {"1", "0"}
            Dim posted = Form("About 4", "4")
            posted.Add(New KeyValuePair(Of String, String)("x_Show", value))
            s.Post("Company_Aboutedit.aspx?AboutID=4", posted)
            ' "1" must be stored as True and "0" as False.
            Assert.Equal(value = "1", Stored()("Show"))
        Next
    End Sub
End Class
