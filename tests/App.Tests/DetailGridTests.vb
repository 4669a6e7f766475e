' The About entry's edit page with its translation grid: the entry and its rows are saved in one transaction
Public Class DetailGridTests
    ''' <summary>
    ''' {0} takes the AboutID; showdetail makes the page render and accept the translation grid
    ''' together with the entry.
    ''' </summary>
    Private Const EditPage As String = "Company_Aboutedit.aspx?AboutID={0}&showdetail=Company_AboutDictionary"

    ' The edit form's master fields, then the grid fields given as name, value, name, value ...
    Private Shared Function Form(ByVal aboutId As Integer, ByVal title As String, ByVal ParamArray grid As String()) As List(Of KeyValuePair(Of String, String))
        Dim f As New List(Of KeyValuePair(Of String, String))
        ' a_edit=U asks the page to save, and Sort reuses the AboutID. The other master fields are
        ' fixed, so only the title and the grid vary between tests.
        Dim pairs As String() = {"a_edit", "U", "x_AboutID", CStr(aboutId), "x_CompanyID", "1", "x_Title_Unused", title, "x_Sort", CStr(aboutId), "x_Show", "1", "x_ApplicationIDs", "1"}
        For Each a As String() In {pairs, grid}
            ' Each array is read in name/value pairs, so the grid arguments must come in an even
            ' count or a(i + 1) runs past the end.
            For i As Integer = 0 To a.Length - 1 Step 2
                f.Add(New KeyValuePair(Of String, String)(a(i), a(i + 1)))
            Next
        Next
        Return f
    End Function

    ' The edit page, and the key of the entry's first translation row in its grid
    Private Shared Function Show(ByVal s As Site, ByVal aboutId As Integer, ByRef key As String) As String
        Dim html As String = Site.Text(s.Get(String.Format(EditPage, aboutId)))
        ' The key is taken from the first grid row's hidden DictionaryID input. When the input is
        ' missing, the group does not match and key is left empty.
        key = Regex.Match(html, "name=""x1_DictionaryID""[^>]*value=""(\d+)""").Groups(1).Value
        Return html
    End Function

    <Fact>
    Public Sub SavesEntryChangedRowAndAddedRow()
        Dim s As Site = Site.SignedIn()
        Dim key As String = Nothing
        Show(s, 2, key)
        Assert.NotEmpty(key)
        ' key_count tells the page to read two rows. Row 1, with an empty action and an existing
        ' DictionaryID, changes that translation. Row 2, with action insert and no DictionaryID,
        ' adds a new one.
        Dim r As HttpResponseMessage = s.Post(String.Format(EditPage, 2), Form(2, "About 2 saved", "key_count", "2",
            "k1_action", "", "x1_DictionaryID", key, "x1_LanguageID", "1", "x1_Title", "Title 2 saved",
            "k2_action", "insert", "x2_LanguageID", "2", "x2_Title", "Title 2 added"))
        ' A successful save answers with a redirect, and only then does the reload have to show
        ' the entry and both rows.
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Dim html As String = Show(s, 2, key)
        Assert.Contains("value=""About 2 saved""", html)
        Assert.Contains("value=""Title 2 saved""", html)
        Assert.Contains("value=""Title 2 added""", html)
    End Sub

    <Fact>
    Public Sub BadLanguageIDInOneRowChangesNothing()
        Dim s As Site = Site.SignedIn()
        Dim key As String = Nothing
        Show(s, 3, key)
        ' Only row 2 is wrong, because "x7" is not an integer, while the master fields and row 1
        ' are valid. This proves that one bad row stops every part of the save.
        Dim r As HttpResponseMessage = s.Post(String.Format(EditPage, 3), Form(3, "About 3 lost", "key_count", "2",
            "k1_action", "", "x1_DictionaryID", key, "x1_LanguageID", "1", "x1_Title", "Title 3 lost",
            "k2_action", "insert", "x2_LanguageID", "x7", "x2_Title", "Title 3 other"))
        Dim html As String = Site.Text(r)
        ' On a failed validation the page answers 200 with the messages instead of redirecting.
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Assert.Contains("Incorrect integer - Language", html)
        Assert.Contains("value=""x7""", html) ' The form comes back with the posted rows
        ' Reloading from the database still shows the seeded English title and none of the posted
        ' text, so nothing from the failed post was committed.
        html = Show(s, 3, key)
        Assert.DoesNotContain("About 3 lost", html)
        Assert.DoesNotContain("Title 3 lost", html)
        Assert.DoesNotContain("Title 3 other", html)
        Assert.Contains("value=""Title 3 EN""", html)
    End Sub
End Class
