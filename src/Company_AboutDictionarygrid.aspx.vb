' Detail grid of an About entry's translations (~/Admin/Company_AboutDictionarygrid.aspx). The edit page
' runs it in place with Server.Execute, so it writes table rows into the edit form (no html or form tags)
' and shares the request's Conn, Security and ObjForm with that page.
Public Class Company_AboutDictionarygrid
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' True only when this page created Conn, which Page_Unload then closes.
    ''' </summary>
    Private m_OwnsConn As Boolean
    Private m_Show As Boolean

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Language and Conn are made only when absent, that is when no edit page set them earlier
        ' in the request.
        If Language Is Nothing Then Language = New cLanguage(Nothing)
        If Conn Is Nothing Then
            Conn = New cConnection()
            m_OwnsConn = True
        End If
        If Security Is Nothing Then ' Requested by itself, not from the edit page
            Security = New cAdvancedSecurity(Nothing)
            ' A standalone request goes through auto-login and needs list rights; a request run
            ' from the edit page uses that page's Security as it is.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            Security.LoadCurrentUserLevel("Company_AboutDictionary")
            If Not Security.CanList Then Exit Sub
        End If
        ' Both paths still need a signed-in user; otherwise m_Show stays False and Render writes
        ' nothing.
        If Not Security.IsLoggedIn() Then Exit Sub
        ' Reusing the edit page's ObjForm lets Page_Main read the rows that page's form posted.
        If ObjForm Is Nothing Then ObjForm = New cFormObj()
        Company_AboutDictionary_grid = New cCompany_AboutDictionary_grid(Me)
        Company_AboutDictionary_grid.Page_Main()
        ' Set only after Rows has been filled, so Render never draws a half-loaded grid.
        m_Show = True
    End Sub

    ' The connection is closed only when this page opened it; the edit page goes on using its own
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_OwnsConn Then Conn.Dispose()
    End Sub

    Protected Overrides Sub Render(ByVal w As HtmlTextWriter)
        If Not m_Show Then Exit Sub
        Dim t As cCompany_AboutDictionary = Company_AboutDictionary
        w.Write("<p class=""aspnetmaker ewTitle"">" & Language.Phrase("TblTypeTABLE") & t.TableCaption & "</p>" & vbCrLf)
        w.Write("<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div id=""gmp_Company_AboutDictionary"" class=""ewGridMiddlePanel"">" & vbCrLf)
        w.Write("<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
        w.Write("<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td>&nbsp;</td>")
        For Each fld As cField In New cField() {t.LanguageID, t.Title, t.UserID_Add, t.Date_Add, t.UserID_Edit, t.Date_Edit}
            w.Write("<td>" & fld.FldCaption & "</td>")
        Next
        w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody>" & vbCrLf)
        ' Rows are numbered from 1 so their field names match the x<n>_ names that GridUpdate
        ' reads back.
        Dim rows As ArrayList = Company_AboutDictionary_grid.Rows
        For i As Integer = 0 To rows.Count - 1
            WriteRow(w, rows(i), i + 1)
        Next
        WriteRow(w, New OrderedDictionary(), "$rowindex$") ' Template row, copied by ew_AddGridRow
        w.Write("</tbody>" & vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf)
        ' key_count is the number of rows written from Rows; the template row is not counted.
        w.Write("<input type=""hidden"" name=""key_count"" id=""key_count"" value=""" & rows.Count & """ />" & vbCrLf)
        w.Write("<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">" & Language.Phrase("AddBlankRow") & "</a>" & vbCrLf)
        w.Write("</td></tr></table>" & vbCrLf)
    End Sub

    ' One row: new rows (k_action insert) post no key; rows deleted in the browser stay hidden
    Private Sub WriteRow(ByVal w As HtmlTextWriter, ByVal row As OrderedDictionary, ByVal idx As Object)
        Dim t As cCompany_AboutDictionary = Company_AboutDictionary
        Dim act As String = Convert.ToString(row("k_action"))
        Dim isNew As Boolean = ew_Empty(row("DictionaryID"))
        ' Attributes are reset for each row so one row's class or hidden style does not carry into
        ' the next.
        t.ResetAttrs()
        ew_SetAttr(t.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
        t.RowAttrs("data-rowindex") = idx
        t.RowAttrs("id") = "r" & idx & "_Company_AboutDictionary"
        ' Only the template row passes a string index, so only it gets the ewTemplate class.
        If TypeOf idx Is String Then t.RowAttrs("class") = "ewTemplate"
        If act = "delete" OrElse act = "insertdelete" Then t.CssStyle = "display: none;"
        w.Write(vbTab & "<tr" & t.RowAttributes & ">" & vbCrLf & vbTab & vbTab & "<td style=""white-space: nowrap;"">")
        w.Write("<input type=""hidden"" name=""k" & idx & "_action"" id=""k" & idx & "_action"" value=""" & ew_HtmlEncode(act) & """ />")
        w.Write("<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""return ew_DeleteGridRow(this, " & idx & ");"">" & Language.Phrase("DeleteLink") & "</a></td>" & vbCrLf)
        w.Write(vbTab & vbTab & "<td><input type=""text"" name=""x" & idx & "_LanguageID"" id=""x" & idx & "_LanguageID"" size=""30"" value=""" & ew_HtmlEncode(row("LanguageID")) & """ />")
        ' A new row posts no x<n>_DictionaryID, so PostedRowAction keeps it only through an insert
        ' action and skips it otherwise.
        If Not isNew Then w.Write("<input type=""hidden"" name=""x" & idx & "_DictionaryID"" id=""x" & idx & "_DictionaryID"" value=""" & ew_HtmlEncode(row("DictionaryID")) & """ />")
        w.Write("</td>" & vbCrLf)
        w.Write(vbTab & vbTab & "<td><input type=""text"" name=""x" & idx & "_Title"" id=""x" & idx & "_Title"" size=""30"" maxlength=""500"" value=""" & ew_HtmlEncode(row("Title")) & """ /></td>" & vbCrLf)
        ' Audit columns: read-only, set by the server
        w.Write(vbTab & vbTab & "<td>" & UserName(row("UserID_Add")) & "</td><td>" & ew_FormatDateTime(row("Date_Add"), 11) & "</td>")
        w.Write("<td>" & UserName(row("UserID_Edit")) & "</td><td>" & ew_FormatDateTime(row("Date_Edit"), 11) & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
    End Sub

    ' Full name of a user (&nbsp; when none)
    Private Function UserName(ByVal id As Object) As String
        ' &nbsp; keeps an empty audit cell visible.
        If ew_Empty(id) Then Return "&nbsp;"
        Dim values As New OrderedDictionary()
        values("UserID") = id
        ' The id goes in as a parameter, and each audit cell runs its own query, two per row.
        Dim name As Object = Conn.ExecuteScalar("SELECT [FullName] FROM [dbo].[Users] WHERE [UserID] = @p0", values)
        ' A user with no FullName, or no such user, shows the id itself, HTML-encoded like a name.
        Return ew_HtmlEncode(If(ew_Empty(name), id, name))
    End Function
End Class
