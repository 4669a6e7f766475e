' The FlightCompanyDictionary list page through the running site; each test keeps to its own
' FlightCompany (data.sql: 25 rows of 1, 2 rows of 2, none of 3, 4 and 5)
Public Class ListPageTests
    Private Const Page As String = "FlightCompanyDictionarylist.aspx"

    Private Shared Function Master(ByVal s As Site, ByVal id As Integer, Optional ByVal more As String = "") As String
        ' showmaster selects the FlightCompany. Later requests to the page that omit it (start,
        ' order, RecPerPage, gridadd, the grid posts) still show only that master's rows, so the
        ' tests rely on the page remembering the master between requests.
        Return Site.Text(s.Get(Page & "?showmaster=FlightCompany&FlightCompanyID=" & id & more))
    End Function

    ' Grid post as the browser sends it; a row is {k_action, DictionaryID, LanguageID, Name}
    Private Shared Function GridPost(ByVal s As Site, ByVal id As Integer, ByVal list As String, ByVal ParamArray rows As String()()) As HttpResponseMessage
        ' key_count gives the number of posted rows, and the rows are numbered from 1.
        Dim f As New Dictionary(Of String, String) From {{"a_list", list}, {"key_count", CStr(rows.Length)}}
        For n As Integer = 1 To rows.Length
            Dim r As String() = rows(n - 1)
            ' An empty action or DictionaryID is left out of the post entirely, as it is for a
            ' plain new row.
            If r(0) <> "" Then f("k" & n & "_action") = r(0)
            If r(1) <> "" Then f("x" & n & "_DictionaryID") = r(1)
            ' Every row carries the master's id in both its x and o FlightCompanyID fields.
            f("x" & n & "_FlightCompanyID") = CStr(id)
            f("o" & n & "_FlightCompanyID") = CStr(id)
            f("x" & n & "_LanguageID") = r(2)
            f("x" & n & "_zName") = r(3)
        Next
        Return s.Post(Page, f)
    End Function

    ' The table row that holds the text
    Private Shared Function RowOf(ByVal html As String, ByVal text As String) As String
        ' Each side of the text uses a tempered dot that may not begin "</tr>", so the match stays
        ' inside one table row. Singleline lets the dot cross line breaks. When no row holds the
        ' text, the result is an empty string.
        Return Regex.Match(html, "<tr(?:(?!</tr>).)*" & Regex.Escape(text) & "(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
    End Function

    <Fact>
    Public Sub ListPagesAndSorts()
        Dim s As Site = Site.SignedIn()
        Dim html As String = Master(s, 1)
        ' Company 1 has 25 rows at the default 20 per page, so the first page ends at 20.
        Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;25", html)
        Dim row As String = RowOf(html, "Name 01")
        Assert.Contains("Ada Admin", row)
        Assert.Contains("01/02/2026 08:00:00", row)
        Assert.DoesNotContain("Name 21", html)
        ' The URL carries no master, yet the count is still 25 of 25, so the remembered master 1
        ' still applies.
        html = Site.Text(s.Get(Page & "?start=21"))
        Assert.Contains("Records&nbsp;21&nbsp;to&nbsp;25&nbsp;of&nbsp;25", html)
        Assert.DoesNotContain("Name 20", html)
        html = Site.Text(s.Get(Page & "?order=zName&ordertype=DESC"))
        Assert.Contains("sortdown.gif", html)
        ' InRange requires Name 25 to appear before Name 24. If Name 24 were missing, IndexOf
        ' would give -1 and the check would fail.
        Assert.InRange(html.IndexOf("Name 25"), 0, html.IndexOf("Name 24"))
        ' Sorted descending, the first page holds Name 25 down to Name 06 (20 rows), so Name 05
        ' falls on page 2.
        Assert.DoesNotContain("Name 05", html)
        ' The header link of the column sorted descending offers ascending as its next order.
        Assert.Contains("?order=zName&ordertype=ASC'", html)
        ' With 50 per page, all 25 rows fit, so Name 05 now appears.
        html = Site.Text(s.Get(Page & "?RecPerPage=50"))
        Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;25&nbsp;of&nbsp;25", html)
        Assert.Contains("Name 05", html)
    End Sub

    <Fact>
    Public Sub MasterShowsOnlyItsRows()
        Dim s As Site = Site.SignedIn()
        Dim html As String = Master(s, 2)
        Assert.Contains("<div>Airline 2</div>", html)
        Assert.Contains("href=""FlightCompanylist.aspx""", html)
        Assert.Contains("Second line two", html)
        Assert.DoesNotContain("Name 01", html)
        html = Site.Text(s.Get(Page & "?a=gridadd"))
        ' The gridadd page has at least five blank rows, each with the master's id filled in. The
        ' $rowindex$ template lets the browser add more.
        Assert.Contains("id=""x5_FlightCompanyID"" name=""x5_FlightCompanyID"" value=""2"">", html)
        Assert.Contains("x$rowindex$_LanguageID", html)
    End Sub

    <Fact>
    Public Sub GridInsertAddsTheNonBlankRows()
        Dim s As Site = Site.SignedIn()
        ' This visit makes master 3 the remembered one, which GridPost needs because its URL names
        ' no master.
        Master(s, 3, "&order=Date_Add&ordertype=DESC")
        ' A GUID in the name keeps it unique across runs, so counting its matches counts the
        ' inserts.
        Dim name As String = "Ins " & Guid.NewGuid().ToString("N")
        ' A blank row that was not skipped would fail validation (LanguageID required): no redirect
        Dim r As HttpResponseMessage = GridPost(s, 3, "gridinsert", {"", "", "7", name}, {"", "", "", ""})
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Dim html As String = Master(s, 3)
        ' Exactly one match shows that the valid row went in once and the blank row added nothing.
        Assert.Equal(1, Regex.Matches(html, name).Count)
        Assert.Contains("Ada Admin", RowOf(html, name))
        Assert.Contains("Add succeeded", html)
    End Sub

    <Fact>
    Public Sub GridUpdateChangesAndDeletes()
        Dim s As Site = Site.SignedIn()
        Master(s, 4, "&order=Date_Add&ordertype=DESC")
        Dim a As String = "Upd " & Guid.NewGuid().ToString("N"), b As String = "Del " & Guid.NewGuid().ToString("N")
        ' Both rows are inserted in one post for master 4, and that insert must itself redirect.
        Assert.Equal(HttpStatusCode.Found, GridPost(s, 4, "gridinsert", {"", "", "1", a}, {"", "", "2", b}).StatusCode)
        Dim html As String = Site.Text(s.Get(Page & "?a=gridedit"))
        ' gridedit renders each row with its hidden DictionaryID, and each id is taken from the
        ' row that holds its unique name.
        Dim idA As String = Regex.Match(RowOf(html, a), "_DictionaryID"" value=""(\d+)""").Groups(1).Value
        Dim idB As String = Regex.Match(RowOf(html, b), "_DictionaryID"" value=""(\d+)""").Groups(1).Value
        ' Row a gets language 3 and a new name, while row b is removed through its delete action
        ' in the same post.
        Dim r As HttpResponseMessage = GridPost(s, 4, "gridupdate", {"", idA, "3", a & " new"}, {"delete", idB, "2", b})
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        html = Master(s, 4)
        ' The changed row must show the user name twice, so the update fills the edit user
        ' alongside the add user.
        Assert.Equal(2, Regex.Matches(RowOf(html, a & " new"), "Ada Admin").Count)
        Assert.DoesNotContain(b, html)
    End Sub

    <Fact>
    Public Sub GridPostWithBadLanguageChangesNothing()
        Dim s As Site = Site.SignedIn()
        Master(s, 5)
        Dim name As String = "Bad " & Guid.NewGuid().ToString("N")
        ' Row 1 is valid, but row 2's "x9" is not an integer. The whole insert must therefore
        ' fail, and row 1 must not be saved either.
        Dim r As HttpResponseMessage = GridPost(s, 5, "gridinsert", {"", "", "8", name}, {"", "", "x9", "Other"})
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Dim html As String = Site.Text(r)
        Assert.Contains("ewErrorMessage"">Incorrect integer - Language", html)
        Assert.Contains(name, html)
        ' The failed response re-renders the posted rows, bad value included.
        Assert.Contains("value=""x9""", html)
        ' A fresh load of master 5 shows no trace of row 1, confirming that nothing was committed.
        Assert.DoesNotContain(name, Master(s, 5))
    End Sub
End Class
