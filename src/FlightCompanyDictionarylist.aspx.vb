Imports AspNetMaker9_Travel_System_Centralized

Partial Public Class FlightCompanyDictionarylist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Created in Page_Load and disposed in Page_Unload.
    ''' </summary>
    Public FlightCompanyDictionary_list As cFlightCompanyDictionary_list
    Protected MasterTable_FlightCompany As FlightCompanymaster

    ' Page load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim FormValues As NameValueCollection
        FlightCompanyDictionary_list = New cFlightCompanyDictionary_list(Me)
        ' The posted form is copied into the session before Page_Init and removed in Page_Unload,
        ' so the copy lasts this request only.
        FormValues = New NameValueCollection()
        FormValues.Add(Request.Form)
        Session("EW_FORM_VALUES") = FormValues
        ' CurrentPage is set before Page_Init, which may redirect to the login page.
        CurrentPage = FlightCompanyDictionary_list
        FlightCompanyDictionary_list.Page_Init()
        ' Buffering lets a later Response.Clear and Redirect discard anything already written.
        Response.Buffer = True
        ew_Header(False)
        FlightCompanyDictionary_list.Page_Main()
    End Sub

    ' Page unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Clearing and removing the copy keeps posted values from reaching a later request of the
        ' same session.
        If Session("EW_FORM_VALUES") IsNot Nothing Then
            CType(Session("EW_FORM_VALUES"), NameValueCollection).Clear()
            Session.Remove("EW_FORM_VALUES")
        End If
        ' Dispose runs Page_Terminate, which closes the connection and both table objects.
        If FlightCompanyDictionary_list IsNot Nothing Then FlightCompanyDictionary_list.Dispose()
    End Sub

#Region "List Page"
    Public Class cFlightCompanyDictionary_list
        Inherits AspNetMakerPage
        Implements IDisposable

        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' Set by SetUpMasterParms while a master key is kept; DbDetailFilter limits both the
        ''' record count and the records.
        ''' </summary>
        Public DbMasterFilter As String = ""
        Public DbDetailFilter As String = ""
        Public MasterRecordExists As Boolean
        Public ExportOptions As New cListOptions()
        Public ListOptions As New cListOptions()
        ''' <summary>
        ''' StartRec is 1-based; DisplayRecs is at least 1 once Page_Main has run.
        ''' </summary>
        Public StartRec, DisplayRecs, TotalRecs, StopRec, KeyCount, RecCnt, RowCnt, EditRowCnt As Integer
        Public Recordset As SqlDataReader
        Public Pager As cPrevNextPager
        Public SearchWhere As String = ""
        Public RowAction As String = ""
        ''' <summary>
        ''' Set for each rendered row before RenderListOptions, which writes it into the delete
        ''' link.
        ''' </summary>
        Public RowIndex As Object
        Public MultiSelectKey As String = ""
        ''' <summary>
        ''' Set when a new page size is asked for, so SetUpStartRec ignores a pageno that referred
        ''' to the old size.
        ''' </summary>
        Private m_RecPerPageChanged As Boolean

        ' Message
        Public Property Message() As String
            Get
                ' CStr of a missing entry gives Nothing; ShowMessage tests with ew_NotEmpty, which
                ' handles that.
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal v As String)
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Message") = sv
            End Set
        End Property

        ' Failure message
        Public Property FailureMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(ByVal v As String)
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sv
            End Set
        End Property

        ' Success message
        Public Property SuccessMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(ByVal v As String)
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sv
            End Set
        End Property

        ' Show message (each message once)
        Public Sub ShowMessage()
            ' Each kind is written once and then cleared in the session, in the order message,
            ' success, failure.
            Dim sMessage As String = Message
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = ""
            End If
            Dim sSuccessMessage As String = SuccessMessage
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = ""
            End If
            Dim sErrorMessage As String = FailureMessage
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = ""
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&" so callers append name=value directly;
                ' GridAddUrl gives "FlightCompanyDictionarylist.aspx?a=gridadd", with a t=TableVar
                ' pair in between when UseTokenInUrl is set.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If FlightCompanyDictionary.UseTokenInUrl Then sUrl = sUrl & "t=" & FlightCompanyDictionary.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ' Add page (part of the larger program) and the grid modes of this page
        Public ReadOnly Property AddUrl() As String
            Get
                Return "FlightCompanyDictionaryadd.aspx"
            End Get
        End Property

        Public ReadOnly Property GridAddUrl() As String
            Get
                Return PageUrl & "a=gridadd"
            End Get
        End Property

        Public ReadOnly Property GridEditUrl() As String
            Get
                Return PageUrl & "a=gridedit"
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            If ew_NotEmpty(PageHeader) Then ew_Write("<p class=""aspnetmaker"">" & PageHeader & "</p>")
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            If ew_NotEmpty(PageFooter) Then ew_Write("<p class=""aspnetmaker"">" & PageFooter & "</p>")
        End Sub

#Region "Table Objects"
        Public Shadows Property FlightCompanyDictionary() As cFlightCompanyDictionary
            Get
                ' Backed by the parent page's fields, so every page object of this page works on
                ' the same table objects.
                Return ParentPage.FlightCompanyDictionary
            End Get
            Set(ByVal Value As cFlightCompanyDictionary)
                ParentPage.FlightCompanyDictionary = Value
            End Set
        End Property

        Public Shadows Property FlightCompany() As cFlightCompany
            Get
                Return ParentPage.FlightCompany
            End Get
            Set(ByVal Value As cFlightCompany)
                ParentPage.FlightCompany = Value
            End Set
        End Property
#End Region

        ' Initialize Page
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "FlightCompanyDictionary_list"
            m_PageObjTypeName = "cFlightCompanyDictionary_list"
            ' Language and both table objects are made only when absent, and Conn likewise further
            ' down.
            If Me.Language Is Nothing Then Me.Language = New cLanguage(Me)
            If FlightCompanyDictionary Is Nothing Then FlightCompanyDictionary = New cFlightCompanyDictionary(Me)
            If FlightCompany Is Nothing Then FlightCompany = New cFlightCompany(Me)
            m_TableName = "FlightCompanyDictionary"
            ' m_Table and CurrentTable both point at the detail table, the one this list shows.
            m_Table = FlightCompanyDictionary
            CurrentTable = FlightCompanyDictionary
            If Conn Is Nothing Then Conn = New cConnection()

            ' List options: the row delete of the grid modes
            ListOptions.OnLeft = True
            ' griddelete is the only list option, Items(0), which RenderListOptions updates for
            ' each row.
            ListOptions.Add("griddelete").Header = "&nbsp;"

            ' Export options: printer-friendly view
            ExportOptions.Add("print").Body = "<a href=""" & PageUrl & "export=print"">" & Me.Language.Phrase("PrinterFriendly") & "</a>"
        End Sub

        ' Page_Init
        Public Sub Page_Init()
            ' A new Security object is made on every request of this page.
            Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                ' Page_Terminate closes the connection and Response.Redirect ends the response, so
                ' the rights loading below never runs for a user who is not signed in.
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' Rights are loaded for this page's table name.
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
            ' No redirect without list rights: LoadRecordset loads nothing and the page shows NoPermission
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()
            ' ObjForm is made here, so Page_Main must run after Page_Init.
            Me.ObjForm = New cFormObj()
        End Sub

#Region "Page class disposal"
        Public Sub Dispose() Implements IDisposable.Dispose
            ' An empty URL releases resources without redirecting.
            Page_Terminate("")
        End Sub

        ' Page Terminate
        Public Sub Page_Terminate(ByVal url As String)
            ' Resources are released before any redirect, since the redirect ends the response.
            Conn.Dispose()
            FlightCompanyDictionary.Dispose()
            FlightCompany.Dispose()
            If ew_NotEmpty(url) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub
#End Region

        ' Page Main
        Public Sub Page_Main()
            ' Records per page (kept in the session; a new size starts at the first record)
            DisplayRecs = ew_ConvertToInt(ew_Session("FlightCompanyDictionary_RecPerPage"))
            ' The session value is read first; 0, a missing entry or non-numeric text gives the
            ' default of 20.
            If DisplayRecs <= 0 Then DisplayRecs = 20
            ' With 20 kept and RecPerPage=50, 50 is stored and the list jumps to record 1;
            ' RecPerPage=20 or a non-positive value changes nothing.
            If ew_ConvertToInt(ew_Get("RecPerPage")) > 0 AndAlso ew_ConvertToInt(ew_Get("RecPerPage")) <> DisplayRecs Then
                DisplayRecs = ew_ConvertToInt(ew_Get("RecPerPage"))
                ew_Session("FlightCompanyDictionary_RecPerPage") = DisplayRecs
                FlightCompanyDictionary.StartRecordNumber = 1
                m_RecPerPageChanged = True
            End If

            ' The master key is set up before sorting and loading, because DbDetailFilter comes
            ' from it.
            SetUpMasterParms()
            If ew_Get("export") = "print" Then FlightCompanyDictionary.Export = "print"
            ' The print link shows only outside an export.
            ExportOptions.Items(0).Visible = ew_Empty(FlightCompanyDictionary.Export)

            ' Sort (a new order starts at the first record)
            If ew_NotEmpty(ew_Get("order")) Then FlightCompanyDictionary.StartRecordNumber = 1
            ' An empty order keeps the current sorts and only rebuilds SqlOrderBy.
            FlightCompanyDictionary.SetUpSort(ew_Get("order"), ew_Get("ordertype"))

            ' Grid actions (none in an export)
            If ew_NotEmpty(FlightCompanyDictionary.Export) Then Exit Sub
            Dim sListAction As String = Convert.ToString(Me.ObjForm.GetValue("a_list"))
            If sListAction = "gridinsert" OrElse sListAction = "gridupdate" Then
                If GridPost(sListAction = "gridinsert") Then
                    SuccessMessage = Me.Language.Phrase(If(sListAction = "gridinsert", "InsertSuccess", "UpdateSuccess"))
                    ' On success the page redirects to itself, so the next request shows the
                    ' success message once and a refresh does not post the rows again.
                    Page_Terminate(ew_CurrentPage())
                End If
                ' Show the posted rows again with the message
                FlightCompanyDictionary.CurrentAction = If(sListAction = "gridinsert", "gridadd", "gridedit")
                ' Reached only after a failure, since the success branch's redirect ends the
                ' response; the rows are shown again in the same grid mode with the failure
                ' message.
                FlightCompanyDictionary.EventCancelled = True
            ElseIf ew_Get("a") = "gridadd" AndAlso Security.CanAdd Then
                FlightCompanyDictionary.CurrentAction = "gridadd"
            ElseIf ew_Get("a") = "gridedit" AndAlso Security.CanEdit Then
                FlightCompanyDictionary.CurrentAction = "gridedit"
            End If
        End Sub

        ' Master table and key from the query string (showmaster=FlightCompany&FlightCompanyID=n,
        ' or an empty showmaster to drop it), kept in the session; loads the master record
        Public Sub SetUpMasterParms()
            Dim fld As cField = FlightCompanyDictionary.FlightCompanyID
            ' Any showmaster in the query, even an empty one, replaces the kept master; without it
            ' the session values of an earlier request still apply.
            If HttpContext.Current.Request.QueryString("showmaster") IsNot Nothing Then
                Dim sKey As String = ew_Get("FlightCompanyID")
                ' showmaster equal to the FlightCompany TableVar with FlightCompanyID=7 keeps 7; a
                ' blank or non-integer key such as "x" drops the master.
                If ew_Get("showmaster") = FlightCompany.TableVar AndAlso ew_NotEmpty(sKey) AndAlso ew_CheckInteger(sKey) Then
                    FlightCompanyDictionary.CurrentMasterTable = FlightCompany.TableVar
                    fld.SessionValue = ew_ConvertToInt(sKey)
                Else
                    FlightCompanyDictionary.CurrentMasterTable = ""
                    fld.SessionValue = ""
                End If
                ' A change of master starts the list at its first record.
                FlightCompanyDictionary.StartRecordNumber = 1
            End If
            ' Without a kept master both filters stay "" and the list covers every row.
            If FlightCompanyDictionary.CurrentMasterTable <> FlightCompany.TableVar OrElse ew_Empty(fld.SessionValue) Then Exit Sub
            ' ew_ConvertToInt keeps the filter a plain integer, such as "[FlightCompanyID] = 7".
            DbMasterFilter = "[FlightCompanyID] = " & ew_ConvertToInt(fld.SessionValue)
            DbDetailFilter = DbMasterFilter
            Dim dr As SqlDataReader = Conn.GetTempDataReader("SELECT [FlightCompanyID], [Name_Unused] FROM [dbo].[FlightCompany] WHERE " & DbMasterFilter)
            ' False when no FlightCompany row has that key; the filter still applies either way.
            MasterRecordExists = dr.Read()
            If MasterRecordExists Then
                FlightCompany.FlightCompanyID.DbValue = dr("FlightCompanyID")
                FlightCompany.Name_Unused.DbValue = dr("Name_Unused")
            End If
            ' The temp reader is closed explicitly since it is not in a Using block.
            Conn.CloseTempDataReader()
        End Sub

        ' Load the records of the list (sets TotalRecs); none without list rights
        Public Function LoadRecordset() As SqlDataReader
            ' Reset first so a user without list rights sees 0 records.
            TotalRecs = 0
            If Not Security.CanList Then Return Nothing
            FlightCompanyDictionary.CurrentFilter = DbDetailFilter
            Dim sWhere As String = If(ew_NotEmpty(DbDetailFilter), " WHERE " & DbDetailFilter, "")
            ' The count uses the same detail filter as the records, so TotalRecs matches what the
            ' reader returns.
            TotalRecs = ew_ConvertToInt(Conn.ExecuteScalar("SELECT COUNT(*) FROM [dbo].[FlightCompanyDictionary]" & sWhere, Nothing))
            ' The table's SQL is read only after CurrentFilter is set.
            Return Conn.GetDataReader(FlightCompanyDictionary.SQL)
        End Function

        ' Start record from "start", "pageno" or the session, on a page boundary within the records
        Public Sub SetUpStartRec()
            Dim sStart As String = ew_Get("start")
            Dim sPageNo As String = ew_Get("pageno")
            ' Priority: start, then pageno unless the page size just changed, then the number kept
            ' on the table object.
            If ew_NotEmpty(sStart) AndAlso ew_CheckInteger(sStart) Then
                StartRec = ew_ConvertToInt(sStart)
            ElseIf ew_NotEmpty(sPageNo) AndAlso ew_CheckInteger(sPageNo) AndAlso Not m_RecPerPageChanged Then
                ' pageno=3 with 20 per page gives (3-1)*20+1 = 41.
                StartRec = (ew_ConvertToInt(sPageNo) - 1) * DisplayRecs + 1
            Else
                StartRec = FlightCompanyDictionary.StartRecordNumber
            End If
            ' Clamped into 1..TotalRecs; with no records both steps end at 1.
            If StartRec > TotalRecs Then StartRec = TotalRecs
            If StartRec < 1 Then StartRec = 1
            ' Rounded down to its page's first record by integer division: with 20 per page,
            ' start=33 gives ((33-1)\20)*20+1 = 21, and start=100 with 45 records is clamped to 45
            ' and becomes 41.
            StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1
            FlightCompanyDictionary.StartRecordNumber = StartRec
        End Sub

        ' Set the row delete link of the grid modes for the current row
        Public Sub RenderListOptions()
            Dim item As cListOptions.cListOption = ListOptions.Items(0)
            Dim sAction As String = FlightCompanyDictionary.CurrentAction
            ' Shown only when rows may be added and deleted: in grid add, and in grid edit only
            ' with the delete right.
            item.Visible = FlightCompanyDictionary.AllowAddDeleteRow AndAlso (sAction = "gridadd" OrElse (sAction = "gridedit" AndAlso Security.CanDelete))
            ' RowIndex must be set for the current row first; it is written into the script call
            ' as given.
            item.Body = "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""return ew_DeleteGridRow(this, " & Convert.ToString(RowIndex) & ");"">" & Me.Language.Phrase("DeleteLink") & "</a>"
        End Sub

        ' Values of a new row (the master key when the list has one)
        Public Sub LoadDefaultValues()
            For Each fld As cField In FlightCompanyDictionary.Fields
                ' Every field is cleared so nothing is left from the row rendered before.
                fld.CurrentValue = Nothing
            Next
            ' Within a master, a new row starts with the master's FlightCompanyID.
            If ew_NotEmpty(FlightCompanyDictionary.FlightCompanyID.SessionValue) Then FlightCompanyDictionary.FlightCompanyID.CurrentValue = FlightCompanyDictionary.FlightCompanyID.SessionValue
            For Each fld As cField In FlightCompanyDictionary.Fields
                ' OldValue equals the default, so a later comparison sees only what the user
                ' changed.
                fld.OldValue = fld.CurrentValue
            Next
        End Sub

        ' Load row values from the current record (defaults past the last record: rows added in the browser)
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            If dr Is Nothing Then Exit Sub
            Dim rs As OrderedDictionary
            Try
                ' SqlDataReader throws InvalidOperationException when no row is current, the case
                ' handled here as a new row.
                rs = Conn.GetRow(dr)
            Catch ex As InvalidOperationException
                LoadDefaultValues()
                Exit Sub
            End Try
            ' Row_Selected sees the raw row before its values are copied into the fields.
            FlightCompanyDictionary.Row_Selected(rs)
            For Each fld As cField In FlightCompanyDictionary.Fields
                fld.DbValue = rs(fld.FldName)
                fld.OldValue = fld.CurrentValue
            Next
        End Sub

        ' Load the posted values of the row ObjForm.Index points at
        Public Sub LoadFormValues()
            ' ObjForm.Index must already point at the row; GetValue then reads that row's posted
            ' fields.
            FlightCompanyDictionary.DictionaryID.FormValue = Me.ObjForm.GetValue("x_DictionaryID")
            FlightCompanyDictionary.FlightCompanyID.FormValue = Me.ObjForm.GetValue("x_FlightCompanyID")
            FlightCompanyDictionary.LanguageID.FormValue = Me.ObjForm.GetValue("x_LanguageID")
            FlightCompanyDictionary.zName.FormValue = Me.ObjForm.GetValue("x_zName")
        End Sub

        ' Restore the posted values of grid row idx
        Public Sub RestoreCurrentRowFormValues(ByVal idx As Object)
            ' A non-numeric idx gives 0, so the form's top-level fields are read.
            Me.ObjForm.Index = ew_ConvertToInt(idx)
            LoadFormValues()
        End Sub

        ' Posted new row without values (or marked blank by the page script); a master key alone
        ' does not count, as the script skips that hidden field
        Public Function EmptyRow() As Boolean
            ' LanguageID "2" makes the row count; all three blank makes it empty; only
            ' FlightCompanyID "5" counts as a row without a master but is empty within one.
            If Me.ObjForm.HasValue("k_blankrow") Then Return True
            If ew_NotEmpty(Me.ObjForm.GetValue("x_LanguageID")) OrElse ew_NotEmpty(Me.ObjForm.GetValue("x_zName")) Then Return False
            Return ew_Empty(Me.ObjForm.GetValue("x_FlightCompanyID")) OrElse ew_NotEmpty(FlightCompanyDictionary.FlightCompanyID.SessionValue)
        End Function

        ' Render row values based on row type
        Public Sub RenderRow()
            Dim t As cFlightCompanyDictionary = FlightCompanyDictionary
            ' Aggregate-init rows skip rendering entirely, including the Row_Rendering and
            ' Row_Rendered events.
            If t.RowType = EW_ROWTYPE_AGGREGATEINIT Then Exit Sub
            t.Row_Rendering()
            If t.RowType = EW_ROWTYPE_VIEW Then
                t.FlightCompanyID.ViewValue = t.FlightCompanyID.CurrentValue
                t.LanguageID.ViewValue = t.LanguageID.CurrentValue
                t.zName.ViewValue = ew_HtmlEncode(t.zName.CurrentValue)
                ' Audit user ids show as the user's full name.
                t.UserID_Add.ViewValue = UserFullName(t.UserID_Add.CurrentValue)
                t.Date_Add.ViewValue = ew_FormatDateTime(t.Date_Add.CurrentValue, 11)
                t.UserID_Edit.ViewValue = UserFullName(t.UserID_Edit.CurrentValue)
                t.Date_Edit.ViewValue = ew_FormatDateTime(t.Date_Edit.CurrentValue, 11)
            ElseIf t.RowType = EW_ROWTYPE_ADD OrElse t.RowType = EW_ROWTYPE_EDIT Then
                t.FlightCompanyID.EditValue = ew_HtmlEncode(t.FlightCompanyID.CurrentValue)
                t.LanguageID.EditValue = ew_HtmlEncode(t.LanguageID.CurrentValue)
                t.zName.EditValue = ew_HtmlEncode(t.zName.CurrentValue)
                t.SetupFieldTitles()
            End If
            t.Row_Rendered()
        End Sub

        ' FullName of a user (the value itself when there is no such user), on the temp connection
        Private Function UserFullName(ByVal value As Object) As Object
            ' A value that is not integer text is shown encoded with no lookup, which also keeps
            ' the query below a plain integer.
            If ew_Empty(value) OrElse Not ew_CheckInteger(Convert.ToString(value)) Then Return ew_HtmlEncode(value)
            Dim dr As SqlDataReader = Conn.GetTempDataReader("SELECT [FullName] FROM [dbo].[Users] WHERE [UserID] = " & ew_ConvertToInt(value))
            Dim name As Object = If(dr.Read(), dr("FullName"), value)
            ' Each lookup opens and closes the temp reader, one query per audit cell.
            Conn.CloseTempDataReader()
            Return ew_HtmlEncode(name)
        End Function

        ' Action of the posted grid row ObjForm.Index points at: "insert", "edit", "delete" or ""
        ' (skip: deleted new row, blank new row, row not in the form, or no right for it)
        Private Function PostedRowAction(ByVal bInsert As Boolean) As String
            Dim sAction As String = Convert.ToString(Me.ObjForm.GetValue("k_action"))
            ' A row without an action takes the page's mode: insert in grid add, edit in grid
            ' edit.
            If sAction = "" Then sAction = If(bInsert, "insert", "edit")
            Select Case sAction
                Case "insert"
                    ' An insert row needs the add right and must not be an EmptyRow; edit and
                    ' delete rows need a posted x_DictionaryID and the edit or delete right; any
                    ' other action, such as "insertdelete", gives "".
                    If Security.CanAdd AndAlso Not EmptyRow() Then Return sAction
                Case "edit", "delete"
                    If Me.ObjForm.HasValue("x_DictionaryID") AndAlso If(sAction = "edit", Security.CanEdit, Security.CanDelete) Then Return sAction
            End Select
            Return ""
        End Function

        ' Grid insert or update: validate every posted row, then insert, update and delete them in
        ' one transaction; False (and nothing changed) on an error
        Private Function GridPost(ByVal bInsert As Boolean) As Boolean
            Dim t As cFlightCompanyDictionary = FlightCompanyDictionary
            Me.ObjForm.Index = 0
            ' key_count is top-level, so it is read at Index 0; a missing count gives 0 and
            ' nothing is written.
            Dim n As Integer = ew_ConvertToInt(Me.ObjForm.GetValue("key_count"))
            ' Cleared so errors of an earlier call do not block this post.
            gsFormError = ""
            For i As Integer = 1 To n
                Me.ObjForm.Index = i
                Dim sAction As String = PostedRowAction(bInsert)
                ' The first pass only validates; nothing is written unless every row passes.
                If sAction = "insert" OrElse sAction = "edit" Then
                    LoadFormValues()
                    If ew_Empty(t.LanguageID.FormValue) Then
                        ew_AddMessage(gsFormError, Me.Language.Phrase("EnterRequiredField") & " - " & t.LanguageID.FldCaption)
                    ElseIf Not ew_CheckInteger(Convert.ToString(t.LanguageID.FormValue)) Then
                        ew_AddMessage(gsFormError, t.LanguageID.FldErrMsg)
                    End If
                    ' An empty FlightCompanyID passes, as ew_CheckInteger accepts empty; AddRow
                    ' then uses the master key or an empty value.
                    If Not ew_CheckInteger(Convert.ToString(t.FlightCompanyID.FormValue)) Then ew_AddMessage(gsFormError, t.FlightCompanyID.FldErrMsg)
                End If
            Next
            If ew_NotEmpty(gsFormError) Then
                Me.ObjForm.Index = 0
                FailureMessage = gsFormError
                Return False
            End If
            Dim bOk As Boolean = True
            ' The second pass runs in one transaction, so a later failing row undoes the rows
            ' before it.
            Conn.BeginTrans()
            Try
                For i As Integer = 1 To n
                    Me.ObjForm.Index = i
                    ' The action is worked out again per row; with the same form and rights it
                    ' matches the first pass.
                    Select Case PostedRowAction(bInsert)
                        Case "insert"
                            LoadFormValues()
                            bOk = AddRow()
                        Case "edit"
                            LoadFormValues()
                            bOk = EditRow()
                        Case "delete"
                            t.DictionaryID.CurrentValue = Me.ObjForm.GetValue("x_DictionaryID")
                            ' Delete acts on the key set just above; deleting no row counts as a
                            ' failure.
                            bOk = t.Delete() > 0
                    End Select
                    ' A row with action "" leaves bOk as it was, which is True because the loop
                    ' stops at the first False.
                    If Not bOk Then Exit For
                Next
            Catch ex As Exception
                ' Exceptions from any row are caught so the transaction is always committed or
                ' rolled back below.
                FailureMessage = ex.Message
                bOk = False
            End Try
            If bOk Then
                Conn.CommitTrans()
            Else
                Conn.RollbackTrans()
                ' UpdateCancelled is added only when no failure message is already queued in the
                ' session.
                If ew_Empty(FailureMessage) Then FailureMessage = Me.Language.Phrase("UpdateCancelled")
            End If
            ' Index goes back to 0 for callers reading top-level fields.
            Me.ObjForm.Index = 0
            Return bOk
        End Function

        ' Insert the loaded row (the master key when the list has one)
        Private Function AddRow() As Boolean
            Dim t As cFlightCompanyDictionary = FlightCompanyDictionary
            Dim rsnew As New OrderedDictionary()
            ' Within a master, the master key replaces any posted FlightCompanyID.
            If ew_NotEmpty(t.FlightCompanyID.SessionValue) Then t.FlightCompanyID.CurrentValue = t.FlightCompanyID.SessionValue
            ' IntValue turns the value into an Integer, or Nothing when empty.
            t.FlightCompanyID.SetDbValue(rsnew, IntValue(t.FlightCompanyID.CurrentValue), System.DBNull.Value, False)
            t.LanguageID.SetDbValue(rsnew, IntValue(t.LanguageID.CurrentValue), System.DBNull.Value, False)
            t.zName.SetDbValue(rsnew, t.zName.CurrentValue, System.DBNull.Value, False)
            rsnew("UserID_Add") = CurrentUserID()
            rsnew("Date_Add") = ew_CurrentDateTime()
            ' Success means at least one row was inserted.
            Return t.Insert(rsnew) > 0
        End Function

        ' Update the loaded row when its language or name changed
        Private Function EditRow() As Boolean
            Dim t As cFlightCompanyDictionary = FlightCompanyDictionary
            Dim rsold As OrderedDictionary = Nothing
            Dim rsnew As New OrderedDictionary()
            ' The key filter comes from the DictionaryID that LoadFormValues loaded, so only that
            ' row is read.
            t.CurrentFilter = t.KeyFilter
            Using dr As SqlDataReader = Conn.GetDataReader(t.SQL)
                If dr.Read() Then rsold = Conn.GetRow(dr)
            End Using
            ' A key that no longer exists fails the row, and GridPost then rolls back.
            If rsold Is Nothing Then Return False
            t.LanguageID.SetDbValue(rsnew, IntValue(t.LanguageID.CurrentValue), System.DBNull.Value, False)
            t.zName.SetDbValue(rsnew, t.zName.CurrentValue, System.DBNull.Value, False)
            ' An unchanged row returns True without writing, so its edit audit values stay as they
            ' were; ew_SameStr makes 3 and "3" equal.
            If ew_SameStr(rsold("LanguageID"), rsnew("LanguageID")) AndAlso ew_SameStr(rsold("Name"), rsnew("Name")) Then Return True
            rsnew("UserID_Edit") = CurrentUserID()
            rsnew("Date_Edit") = ew_CurrentDateTime()
            ' Row_Updating can veto the change, which fails the whole grid post.
            If Not t.Row_Updating(rsold, rsnew) Then Return False
            If t.Update(rsnew) <= 0 Then Return False
            t.Row_Updated(rsold, rsnew)
            Return True
        End Function

        ' Integer of a checked value (Nothing when empty)
        Private Shared Function IntValue(ByVal value As Object) As Object
            If ew_Empty(value) Then Return Nothing
            ' Trimmed first, so " 12 " gives 12; text that is not an integer makes Convert.ToInt32
            ' throw, which GridPost's Catch turns into a failure.
            Return Convert.ToInt32(Convert.ToString(value).Trim())
        End Function
    End Class
#End Region

End Class
