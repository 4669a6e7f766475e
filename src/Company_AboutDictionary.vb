Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Table Company_AboutDictionary (detail of Company_About: the entry's translations)
    Public Class cCompany_AboutDictionary
        Inherits cTable

        ''' <summary>
        ''' AboutID ties a translation to its Company_About entry; the grid object below reads and
        ''' writes rows of one AboutID at a time.
        ''' </summary>
        Public DictionaryID, AboutID, LanguageID, Title, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField
        Public DetailEdit As Boolean = True

        Public Sub New(ByVal page As AspNetMakerPage)
            MyBase.New("Company_AboutDictionary", "Translations")
            DictionaryID = AddField("DictionaryID", "Dictionary ID")
            KeyFields.Add(DictionaryID)
            AboutID = AddField("AboutID", "About ID")
            LanguageID = AddField("LanguageID", "Language")
            LanguageID.FldErrMsg = "Incorrect integer - Language"
            Title = AddField("Title", "Title")
            UserID_Add = AddField("UserID_Add", "Added By")
            Date_Add = AddField("Date_Add", "Date Added")
            UserID_Edit = AddField("UserID_Edit", "Edited By")
            Date_Edit = AddField("Date_Edit", "Date Edited")
        End Sub

        ' Query string for the detail grid page
        Public ReadOnly Property DetailParms() As String
            Get
                ' Only the master is named; without AboutID in the query the grid falls back to
                ' the field's session value.
                Return "showmaster=Company_About"
            End Get
        End Property
    End Class

    ' Grid page object of Company_AboutDictionarygrid.aspx: the translation rows of one About entry,
    ' posted in the edit form as x<n>_LanguageID, x<n>_Title, x<n>_DictionaryID and k<n>_action (n = 1 to key_count)
    Public Class cCompany_AboutDictionary_grid
        Inherits AspNetMakerPage

        ' Rows to show (column name/value pairs plus "k_action")
        Public Rows As New ArrayList()

        ''' <summary>
        ''' Backed by the parent page's field, so the table object belongs to that page and is
        ''' shared with everything using it.
        ''' </summary>
        Public Property Company_AboutDictionary() As cCompany_AboutDictionary
            Get
                Return ParentPage.Company_AboutDictionary
            End Get
            Set(ByVal Value As cCompany_AboutDictionary)
                ParentPage.Company_AboutDictionary = Value
            End Set
        End Property

        ' The table objects are the parent page's fields
        Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "grid"
            m_PageObjName = "Company_AboutDictionary_grid"
            m_PageObjTypeName = "cCompany_AboutDictionary_grid"
            m_TableName = "Company_AboutDictionary"
            ' Created only when the parent page has none, so an existing object keeps its current
            ' field values.
            If Company_AboutDictionary Is Nothing Then Company_AboutDictionary = New cCompany_AboutDictionary(Me)
            m_Table = Company_AboutDictionary
        End Sub

        ' Failure message (the edit page's, kept in the session)
        Public WriteOnly Property FailureMessage() As String
            Set(ByVal v As String)
                ' Appends instead of replacing: a message already queued in the session is kept
                ' and joined to this one with <br />.
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sv
            End Set
        End Property

        ' The master's AboutID (Nothing unless an integer)
        Private Function MasterKey() As Object
            Dim n As Integer
            ' Trimmed and read with the invariant culture, so " 12" gives 12 while "", "abc" or
            ' "1.5" give Nothing, and the callers then load or change nothing.
            If Integer.TryParse(Convert.ToString(Company_AboutDictionary.AboutID.CurrentValue).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then Return n
            Return Nothing
        End Function

        ' Stored row of key id, only if it belongs to About aboutId
        Private Function LoadRow(ByVal id As Object, ByVal aboutId As Object) As OrderedDictionary
            Dim n As Integer
            ' A non-integer id returns Nothing before any query, so a new row's missing id never
            ' reaches the database.
            If Not Integer.TryParse(Convert.ToString(id).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then Return Nothing
            Dim values As New OrderedDictionary()
            values("DictionaryID") = n
            values("AboutID") = aboutId
            ' Matching AboutID as well as the key means an id belonging to another entry finds
            ' nothing; the values are added in the order of @p0 and @p1, and Using closes the
            ' reader also when Return leaves the block.
            Using dr As SqlDataReader = Conn.GetDataReader("SELECT * FROM [dbo].[Company_AboutDictionary] WHERE [DictionaryID] = @p0 AND [AboutID] = @p1", values)
                If dr.Read() Then Return Conn.GetRow(dr)
            End Using
            Return Nothing
        End Function

        ' Posted key_count
        Private Function PostedKeyCount() As Integer
            ' key_count is posted without a row prefix, so it is read at Index 0; a missing count
            ' gives 0 and the row loops do not run, and Index is left at 0.
            ObjForm.Index = 0
            Return ew_ConvertToInt(ObjForm.GetValue("key_count"))
        End Function

        ' Points ObjForm at row n; its action: "insert", "delete", "" (update) or "skip"
        ' (new row deleted in the browser, blank new row, or no stored row posted)
        Private Function PostedRowAction(ByVal n As Integer) As String
            ' Index must be set first because GetValue then reads the fields of that row.
            ObjForm.Index = n
            Dim act As String = Convert.ToString(ObjForm.GetValue("k_action"))
            ' "insertdelete" gives skip; "insert" with LanguageID and Title both blank gives skip
            ' and otherwise insert; any other action needs a posted DictionaryID, then "delete"
            ' stays delete and anything else, even empty, means update.
            If act = "insertdelete" Then Return "skip"
            If act = "insert" Then
                If ObjForm.HasValue("k_blankrow") OrElse (ew_Empty(ObjForm.GetValue("x_LanguageID")) AndAlso ew_Empty(ObjForm.GetValue("x_Title"))) Then Return "skip"
                Return act
            End If
            If ew_Empty(ObjForm.GetValue("x_DictionaryID")) Then Return "skip"
            Return If(act = "delete", act, "")
        End Function

        ' Rows to show: the stored rows of the entry, or the posted rows when the master's post was cancelled
        Public Sub Page_Main()
            Dim t As cCompany_AboutDictionary = Company_AboutDictionary
            ' The query string's AboutID wins over the field's session value.
            t.AboutID.CurrentValue = If(ew_Get("AboutID") <> "", ew_Get("AboutID"), t.AboutID.SessionValue)
            t.CurrentAction = "gridedit"
            Dim key As Object = MasterKey()
            ' Without an integer master key Rows stays empty and the grid shows only its template
            ' row.
            If key Is Nothing Then Exit Sub
            ' After a cancelled master post the rows are rebuilt from the form so the user's edits
            ' are not lost.
            If ew_Get("mastereventcancelled") = "1" Then
                For n As Integer = 1 To PostedKeyCount()
                    ObjForm.Index = n
                    ' The stored row is loaded first so its audit columns still show; the posted
                    ' values then replace the editable ones.
                    Dim row As OrderedDictionary = LoadRow(ObjForm.GetValue("x_DictionaryID"), key)
                    If row Is Nothing Then row = New OrderedDictionary()
                    ' DictionaryID comes from the form even when it is Nothing, which makes
                    ' WriteRow treat the row as new; the posted k_action keeps deleted rows
                    ' hidden.
                    row("DictionaryID") = ObjForm.GetValue("x_DictionaryID")
                    row("LanguageID") = ObjForm.GetValue("x_LanguageID")
                    row("Title") = ObjForm.GetValue("x_Title")
                    row("k_action") = Convert.ToString(ObjForm.GetValue("k_action"))
                    Rows.Add(row)
                Next
                ' Index goes back to 0 so later readers of top-level fields such as key_count see
                ' the form itself.
                ObjForm.Index = 0
            Else
                Dim values As New OrderedDictionary()
                values("AboutID") = key
                ' Ordering by the key gives the same row numbers 1..n on every render.
                Using dr As SqlDataReader = Conn.GetDataReader("SELECT * FROM [dbo].[Company_AboutDictionary] WHERE [AboutID] = @p0 ORDER BY [DictionaryID]", values)
                    While dr.Read()
                        Rows.Add(Conn.GetRow(dr))
                    End While
                End Using
            End If
        End Sub

        ' Validate the posted rows; errors are added to gsFormError
        Public Sub ValidateGridForm()
            Dim t As cCompany_AboutDictionary = Company_AboutDictionary
            For n As Integer = 1 To PostedKeyCount()
                Dim act As String = PostedRowAction(n)
                ' Only rows to insert or update are checked; skipped and deleted rows are not
                ' validated.
                If act <> "insert" AndAlso act <> "" Then Continue For
                If ew_Empty(ObjForm.GetValue("x_LanguageID")) Then
                    ' Messages build up across rows, one per line, so each failing row adds its
                    ' own.
                    ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & t.LanguageID.FldCaption)
                ElseIf Not ew_CheckInteger(CStr(ObjForm.GetValue("x_LanguageID"))) Then
                    ew_AddMessage(gsFormError, t.LanguageID.FldErrMsg)
                End If
                If ew_Empty(ObjForm.GetValue("x_Title")) Then
                    ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & t.Title.FldCaption)
                End If
            Next
            ObjForm.Index = 0
        End Sub

        ' Apply the posted rows inside the transaction that the master's EditRow opened; False on the first failing row
        Public Function GridUpdate() As Boolean
            Dim t As cCompany_AboutDictionary = Company_AboutDictionary
            Dim key As Object = MasterKey()
            Try
                ' A missing key is thrown into the Catch below, so the caller gets False and a
                ' NoRecord failure message rather than an exception.
                If key Is Nothing Then Throw New Exception(Language.Phrase("NoRecord"))
                For n As Integer = 1 To PostedKeyCount()
                    Dim act As String = PostedRowAction(n)
                    If act = "skip" Then Continue For
                    Dim rsnew As New OrderedDictionary()
                    Dim langId As Object = ObjForm.GetValue("x_LanguageID")
                    ' Expects ValidateGridForm to have accepted the row; otherwise Convert.ToInt32
                    ' throws and the Catch turns that into the failure message. A delete keeps the
                    ' raw text since it is never written.
                    If act <> "delete" Then langId = Convert.ToInt32(Convert.ToString(langId).Trim(), CultureInfo.InvariantCulture)
                    If act = "insert" Then
                        ' New rows take the master key from MasterKey, never from a posted field.
                        rsnew("AboutID") = key
                        t.LanguageID.SetDbValue(rsnew, langId, System.DBNull.Value, False)
                        t.Title.SetDbValue(rsnew, ObjForm.GetValue("x_Title"), System.DBNull.Value, False)
                        rsnew("UserID_Add") = CurrentUserID()
                        rsnew("Date_Add") = ew_CurrentDateTime()
                        ' Continue For skips the affected-rows check below, so only an exception
                        ' stops the loop after an insert.
                        t.Insert(rsnew)
                        Continue For
                    End If
                    ' Updates and deletes reload the stored row scoped to this entry, so a missing
                    ' or foreign id stops the whole update with a NoRecord message.
                    Dim rsold As OrderedDictionary = LoadRow(ObjForm.GetValue("x_DictionaryID"), key)
                    If rsold Is Nothing Then Throw New Exception(Language.Phrase("NoRecord") & " - " & t.DictionaryID.FldCaption & " " & ew_HtmlEncode(ObjForm.GetValue("x_DictionaryID")))
                    ' Delete and Update act on the table object's key field, so the stored id is
                    ' set before either call.
                    t.DictionaryID.CurrentValue = rsold("DictionaryID")
                    ' Stays 1 for an unchanged row, which then passes the check below without any
                    ' write.
                    Dim affected As Integer = 1
                    If act = "delete" Then
                        affected = t.Delete()
                    ElseIf Not ew_SameStr(rsold("LanguageID"), langId) OrElse Not ew_SameStr(rsold("Title"), ObjForm.GetValue("x_Title")) Then
                        t.LanguageID.SetDbValue(rsnew, langId, System.DBNull.Value, False)
                        t.Title.SetDbValue(rsnew, ObjForm.GetValue("x_Title"), System.DBNull.Value, False)
                        rsnew("UserID_Edit") = CurrentUserID()
                        rsnew("Date_Edit") = ew_CurrentDateTime()
                        affected = t.Update(rsnew)
                    End If
                    ' A delete or update touching no row ends the loop; rows handled before it are
                    ' not undone in this method.
                    If affected < 1 Then Throw New Exception(Language.Phrase("UpdateCancelled"))
                Next
                Return True
            Catch exResult As Exception
                ' The setter appends to the session's failure message.
                FailureMessage = exResult.Message
                Return False
            Finally
                ' Runs on every exit, including Return and the Catch, so the form is always left
                ' at its top level.
                ObjForm.Index = 0
            End Try
        End Function

        Public Sub Dispose()
        End Sub
    End Class

End Class
