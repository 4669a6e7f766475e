' Edits one row of an about-record table, picked by its AboutID, and can save a grid of detail
' dictionary rows for that record as well. The outer page copies the posted form into session and
' builds the inner page object. It runs Page_Init for the login and permission checks and then
' Page_Main, and on unload it clears the session copy and disposes the inner object. Page_Main
' either loads the row for display ("I") or validates and saves the posted values ("U"), then
' renders the row with edit lists for its lookup fields. Table objects are stored on the parent
' page and shared through shadowing properties, and messages wait in session keys until
' ShowMessage writes and clears them.
Imports AspNetMaker9_Travel_System_Centralized
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Web

Partial Public Class Company_Aboutedit
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Inner page object built at the start of each load. Page_Unload disposes it, which runs
    ''' Page_Terminate and releases the connection and table objects.
    ''' </summary>
    Public Company_About_edit As cCompany_About_edit

    ' Page load
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim FormValues As NameValueCollection
        Company_About_edit = New cCompany_About_edit(Me)
        ' The posted fields are copied into a fresh collection before the inner page exists. The
        ' copy lives in session under EW_FORM_VALUES only for this request, because Page_Unload
        ' clears and removes it.
        FormValues = New NameValueCollection()
        FormValues.Add(Request.Form)
        Session("EW_FORM_VALUES") = FormValues
        CurrentPage = Company_About_edit
        ' Page_Init creates Security and ObjForm, and Page_Main reads ObjForm, so these calls must
        ' keep this order. A redirect from Page_Init to the login or list page goes through
        ' Response.Redirect(String), which ends the response before Page_Main can run.
        Company_About_edit.Page_Init()
        ' Buffering keeps output unsent, so Page_Terminate can still clear it and redirect.
        Response.Buffer = True
        ew_Header(False)
        Company_About_edit.Page_Main()
    End Sub

    ' Page unload
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs at the end of every request. The collection is cleared as well as removed, so
        ' nothing posted outlives the request in session.
        If Session("EW_FORM_VALUES") IsNot Nothing Then
            CType(Session("EW_FORM_VALUES"), NameValueCollection).Clear()
            Session.Remove("EW_FORM_VALUES")
        End If
        ' Dispose calls Page_Terminate with an empty URL, which fires the unload hooks and
        ' disposes the connection and table objects without redirecting. The Nothing check covers
        ' a request whose constructor failed before the field was assigned.
        If Company_About_edit IsNot Nothing Then Company_About_edit.Dispose()
    End Sub

#Region "Grid Form"
    ''' <summary>
    ''' Page object that does the work: security, loading the key, form handling, database reads and
    ''' writes, and rendering field values for the markup.
    ''' </summary>
    Public Class cCompany_About_edit
        Inherits AspNetMakerPage
        Implements IDisposable

        ''' <summary>
        ''' Scratch fields shared by every lookup in RenderRow. Each lookup overwrites them, so
        ''' their values mean nothing from one lookup to the next.
        ''' </summary>
        Private RsWrk As ArrayList
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk As String()
        Private alwrk As ArrayList
        Private odwrk As OrderedDictionary
        Private armultiwrk As String()

        ''' <summary>
        ''' Optional text around the page body. ShowPageHeader and ShowPageFooter let the rendering
        ''' hooks change it and write nothing when it ends up empty.
        ''' </summary>
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public DbMasterFilter As String
        Public DbDetailFilter As String

        ' Message
        Public Property Message() As String
            Get
                ' Returns the general message pending in session, including text queued on an
                ' earlier request just before a redirect.
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal v As String)

                ' Load
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ' Convert.ToString turns a missing session entry into an empty string. The
                ' combined text is written back, so a later assignment adds to the pending message
                ' rather than replacing it until ShowMessage empties the key.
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

                ' Load
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ' Same accumulate-and-store rule as Message, under the failure key. EditRow,
                ' ValidateForm and Page_Main all feed this key.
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

                ' Load
                Dim sv As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ' Same accumulate-and-store rule under the success key. Page_Main sets it just
                ' before redirecting away after a good update, so the text reaches the next page.
                ew_AddMessage(sv, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sv
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            Dim sErrorMessage As String

            ' Message
            Dim sMessage As String = Message
            ' Each of the three kinds passes through Message_Showing, which may rewrite the text
            ' by reference before the empty test. Each kind is written in its own CSS class, and
            ' its session key is then set to an empty string, so a message appears once.
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If

            ' Success message
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If

            ' Failure message
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&", so a caller can append further parameters
                ' directly. When tokens are used, "t=" plus the table variable is added first.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If Company_About.UseTokenInUrl Then sUrl = sUrl & "t=" & Company_About.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            ' The header goes through the Page_DataRendering hook by reference. A hook that
            ' empties it suppresses the paragraph entirely.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>") ' Header exists, display
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>") ' Footer exists, display
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' With URL tokens on, the request belongs to this table only if its "t" value matches
            ' TableVar. A non-empty "t" in the query string is checked after the form value and
            ' decides the result. For example, a matching form "t" with a different query string
            ' "t" returns False. Without tokens, every request counts.
            If Company_About.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Me.ObjForm IsNot Nothing Then
                    bPageRequest = (Company_About.TableVar = Me.ObjForm.GetValue("t")) ' Check form
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (Company_About.TableVar = ew_Get("t")) ' Check QueryString
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

#Region "Page class Instance"
        ''' <summary>
        ''' Shadows the base member so callers get the parent page typed as this edit page rather
        ''' than as its base class.
        ''' </summary>
        Public Shadows ReadOnly Property AspNetPage() As Company_Aboutedit
            Get
                Return CType(m_ParentPage, Company_Aboutedit)
            End Get
        End Property

#End Region

#Region "Table Object (Company_About)"
        Public Shadows Property Company_About() As cCompany_About
            Get
                ' Storage lives on the parent page, not here. Every page object with the same
                ' parent therefore shares one table object, and the constructor only creates those
                ' still missing.
                Return ParentPage.Company_About
            End Get
            Set(ByVal Value As cCompany_About)
                ParentPage.Company_About = Value
            End Set
        End Property
#End Region

#Region "Table Object (Company_AboutDictionary_grid)"
        Public Shadows Property Company_AboutDictionary_grid() As cCompany_AboutDictionary_grid
            Get
                Return ParentPage.Company_AboutDictionary_grid
            End Get
            Set(ByVal Value As cCompany_AboutDictionary_grid)
                ParentPage.Company_AboutDictionary_grid = Value
            End Set
        End Property
#End Region

#Region "Table Object (Company_AboutDictionary)"
        Public Shadows Property Company_AboutDictionary() As cCompany_AboutDictionary
            Get
                Return ParentPage.Company_AboutDictionary
            End Get
            Set(ByVal Value As cCompany_AboutDictionary)
                ParentPage.Company_AboutDictionary = Value
            End Set
        End Property
#End Region

#Region "Table Object (Users)"
        Public Shadows Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal Value As cUsers)
                ParentPage.Users = Value
            End Set
        End Property
#End Region

        ' Initialize Page
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)

            ' Initialize
            m_ParentPage = APage

            ' Page ID
            m_Page = Me
            ' Identifies this page as the edit page of the Company_About table. The object name
            ' and type name below are kept as plain strings.
            m_PageID = "edit"

            ' Page object name
            m_PageObjName = "Company_About_edit"

            ' Page object type name
            m_PageObjTypeName = "cCompany_About_edit"

            ' Table
            If Me.Language Is Nothing Then Me.Language = New cLanguage(Me)
            ' Each table object is created only when the parent holds none yet. The detail grid is
            ' built with the parent page, while the other tables receive this page object.
            If Company_About Is Nothing Then Company_About = New cCompany_About(Me)
            If Company_AboutDictionary_grid Is Nothing Then Company_AboutDictionary_grid = New cCompany_AboutDictionary_grid(Me.ParentPage)
            If Company_AboutDictionary Is Nothing Then Company_AboutDictionary = New cCompany_AboutDictionary(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table name
            m_TableName = "Company_About"

            ' Page object
            m_Table = Company_About
            ' The table object is also made the current table, so code reaching the table through
            ' CurrentTable works on the same instance that Page_Main fills.
            CurrentTable = Company_About

            ' Open connection
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        ' Page_Init
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' Login is tried automatically first. If the user is still not logged in, the
            ' requested URL is saved and the request is sent to login.aspx.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions are loaded for this page's table name between the loading and loaded
            ' hooks. Login is tested again afterwards, because the checks between may change the
            ' outcome.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Edit rights are required. Without them the URL is saved and the user goes back to
            ' the list page instead of seeing the form.
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Page_Terminate("Company_Aboutlist.aspx") ' No permission, exit
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, between its two hooks.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            Me.ObjForm = New cFormObj()
            ' The form object must exist before the loading hooks run and before Page_Main reads
            ' any posted value.
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

#Region "Page class disposal"

        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            ' An empty URL means Page_Terminate releases everything without redirecting.
            Page_Terminate("")
        End Sub

        ' Page Terminate
        Public Sub Page_Terminate(ByVal url As String)

            ' Page unload event
            Page_Unload()
            ' The parent's unloaded hook runs after this page's own unload hook and before any
            ' redirect is decided.
            ParentPage.Page_Unloaded()

            ' Page redirecting event
            Dim sv As String = url
            ' Page_Redirecting can change the target by reference. An empty result means no
            ' redirect.
            Page_Redirecting(sv)

            ' Close connection
            Conn.Dispose()

            ' Dispose table object
            Company_About.Dispose()

            ' Dispose detail objects
            Company_AboutDictionary_grid.Dispose()
            ' The detail and lookup table objects are disposed along with the main table, since
            ' all of them are held on the parent page.
            Company_AboutDictionary.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sv) Then
                ' Output is buffered from Page_Load, so anything already written can still be
                ' discarded here before the redirect sends the browser on.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sv)
            End If
        End Sub

#End Region

        ' Page Main
        Public Sub Page_Main()

            ' Load key from QueryString
            If ew_Get("AboutID") <> "" Then
                ' The key comes from the AboutID query-string value. A postback can also set it
                ' through the posted x_AboutID in LoadFormValues.
                Company_About.AboutID.QueryStringValue = ew_Get("AboutID")
            End If

            ' Process form if post back
            If Me.ObjForm.GetValue("a_edit") <> "" Then
                ' The hidden a_edit field carries the action. Only "U" leads to an update in the
                ' Select Case below.
                Company_About.CurrentAction = CStr(Me.ObjForm.GetValue("a_edit")) ' Get form action
                ' Posted values must be loaded before validation, because ValidateForm checks
                ' FormValue and not the stored row.
                Me.LoadFormValues() ' Get form values

                ' Set up detail parameters
                Me.SetUpDetailParms()

                ' Perform validation
                If Not Me.ValidateForm() Then
                    ' An empty action matches neither case below, so nothing is saved.
                    ' RestoreFormValues reloads the stored row and lays the posted values over it,
                    ' so the form shows the user's input again along with the collected error
                    ' text.
                    Company_About.CurrentAction = "" ' Form error, reset action
                    Me.FailureMessage = gsFormError
                    Company_About.EventCancelled = True
                    Me.RestoreFormValues() ' Restore form values
                End If
            Else
                ' A request with no a_edit value is a plain display of the stored row.
                Company_About.CurrentAction = "I" ' Default action is display
            End If

            ' Check if valid key
            If ew_Empty(Company_About.AboutID.CurrentValue) Then
                ' An empty key at this point sends the user back to the list page. Detail
                ' parameters are set up again after this check, so the grid's key is tied to the
                ' final AboutID.
                Page_Terminate("Company_Aboutlist.aspx") ' Invalid key, exit
            End If

            ' Set up detail parameters
            Me.SetUpDetailParms()
            Dim sReturnUrl As String

            ' Perform current action
            Select Case Company_About.CurrentAction
                ' Display path: the row is read by key. If no row is found, a failure message is
                ' queued and the user returns to the list.
                Case "I" ' Get a record to display
                    If Not LoadRow() Then ' Load record based on key
                        Me.FailureMessage = Me.Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("Company_Aboutlist.aspx") ' No matching record, return to list
                    End If
                Case "U" ' Update
                    ' The email flag is set on the table object before EditRow runs, so whatever
                    ' reads it during the update sees it.
                    Company_About.SendEmail = True ' Send email on update success
                    If (Me.EditRow()) Then ' Update record based on key
                        Me.SuccessMessage = Me.Language.Phrase("UpdateSuccess") ' Update success
                        ' After a good update the user goes to the detail page when a detail table
                        ' is active, and otherwise to the stored return URL. The queued success
                        ' message travels with that redirect in session.
                        If ew_NotEmpty(Company_About.CurrentDetailTable) Then
                            sReturnUrl = Company_About.DetailUrl ' Detail page
                        Else
                            sReturnUrl = Company_About.ReturnUrl
                        End If
                        Page_Terminate(sReturnUrl) ' Return to caller
                    Else
                        ' EditRow has already queued its failure text. The cancel flag and the
                        ' restored values make the page redisplay the user's input.
                        Company_About.EventCancelled = True ' Event cancelled
                        Me.RestoreFormValues() ' Restore form values if update failed
                    End If
            End Select

            ' Render the record
            Company_About.RowType = EW_ROWTYPE_EDIT ' Render as Edit
            ' Attributes are reset before RenderRow builds the edit-mode values and lookup lists.
            Company_About.ResetAttrs()
            Me.RenderRow()
        End Sub

        ' Get upload files
        Public Sub GetUploadFiles()

            ' Get upload data
            Dim bPostBack As Boolean
            ' The form object's row index is saved and restored around the read at index 0, so a
            ' caller positioned on another row keeps its place.
            Dim index As Integer = Me.ObjForm.Index ' Save form index
            Me.ObjForm.Index = 0
            bPostBack = ew_NotEmpty(Me.ObjForm.GetValue("a_confirm"))
            Me.ObjForm.Index = index ' Restore form index
        End Sub

        ' Load form values
        Public Sub LoadFormValues()

            ' Load from form
            If Not Company_About.CompanyID.FldIsDetailKey Then
                ' Each field takes its posted x_ value unless it is marked as a detail key, whose
                ' value comes from the master record and must not be overwritten by the form.
                Company_About.CompanyID.FormValue = Me.ObjForm.GetValue("x_CompanyID")
            End If
            If Not Company_About.Title_Unused.FldIsDetailKey Then
                Company_About.Title_Unused.FormValue = Me.ObjForm.GetValue("x_Title_Unused")
            End If
            If Not Company_About.Sort.FldIsDetailKey Then
                Company_About.Sort.FormValue = Me.ObjForm.GetValue("x_Sort")
            End If
            If Not Company_About.Show.FldIsDetailKey Then
                Company_About.Show.FormValue = Me.ObjForm.GetValue("x_Show")
            End If
            If Not Company_About.ApplicationIDs.FldIsDetailKey Then
                Company_About.ApplicationIDs.FormValue = Me.ObjForm.GetValue("x_ApplicationIDs")
            End If
            If Not Company_About.UserID_Add.FldIsDetailKey Then
                Company_About.UserID_Add.FormValue = Me.ObjForm.GetValue("x_UserID_Add")
            End If
            If Not Company_About.Date_Add.FldIsDetailKey Then
                Company_About.Date_Add.FormValue = Me.ObjForm.GetValue("x_Date_Add")
                If Me.ObjForm.HasValue("x_Date_Add") Then
                    ' Posted dates are unformatted with the same code (11) that RenderRow uses to
                    ' format them, so a value round-trips through the form unchanged.
                    Company_About.Date_Add.CurrentValue = ew_UnformatDateTime(Company_About.Date_Add.CurrentValue, 11)
                End If
            End If
            If Not Company_About.UserID_Edit.FldIsDetailKey Then
                Company_About.UserID_Edit.FormValue = Me.ObjForm.GetValue("x_UserID_Edit")
            End If
            If Not Company_About.Date_Edit.FldIsDetailKey Then
                Company_About.Date_Edit.FormValue = Me.ObjForm.GetValue("x_Date_Edit")
                If Me.ObjForm.HasValue("x_Date_Edit") Then
                    Company_About.Date_Edit.CurrentValue = ew_UnformatDateTime(Company_About.Date_Edit.CurrentValue, 11)
                End If
            End If
            If Not Company_About.AboutID.FldIsDetailKey Then
                Company_About.AboutID.FormValue = Me.ObjForm.GetValue("x_AboutID")
            End If
        End Sub

        ' Restore form values
        Public Sub RestoreFormValues()
            ' LoadRow runs first so fields missing from the form keep their stored values. Every
            ' posted value is then copied over CurrentValue, and dates are unformatted again with
            ' code 11. Reversing the order would let the stored row overwrite the user's input.
            Me.LoadRow()
            Company_About.CompanyID.CurrentValue = Company_About.CompanyID.FormValue
            Company_About.Title_Unused.CurrentValue = Company_About.Title_Unused.FormValue
            Company_About.Sort.CurrentValue = Company_About.Sort.FormValue
            Company_About.Show.CurrentValue = Company_About.Show.FormValue
            Company_About.ApplicationIDs.CurrentValue = Company_About.ApplicationIDs.FormValue
            Company_About.UserID_Add.CurrentValue = Company_About.UserID_Add.FormValue
            Company_About.Date_Add.CurrentValue = Company_About.Date_Add.FormValue
            Company_About.Date_Add.CurrentValue = ew_UnformatDateTime(Company_About.Date_Add.CurrentValue, 11)
            Company_About.UserID_Edit.CurrentValue = Company_About.UserID_Edit.FormValue
            Company_About.Date_Edit.CurrentValue = Company_About.Date_Edit.FormValue
            Company_About.Date_Edit.CurrentValue = ew_UnformatDateTime(Company_About.Date_Edit.CurrentValue, 11)
            Company_About.AboutID.CurrentValue = Company_About.AboutID.FormValue
        End Sub

#Region " DB functions "
        ' Load row
        Public Function LoadRow() As Boolean
            Dim rs As SqlDataReader = Nothing
            ' The key filter is built from AboutID. Row_Selecting may rewrite it by reference
            ' before it becomes the table's current filter and the SELECT is built from it.
            Dim sFilter As String = Company_About.KeyFilter

            ' Call Row Selecting event
            Company_About.Row_Selecting(sFilter)
            Company_About.CurrentFilter = sFilter
            Dim sSql As String = Company_About.SQL
            Try
                rs = Conn.GetTempDataReader(sSql)
                ' Only the first row is read, so a filter matching several rows still yields one
                ' record.
                If (rs.Read() = False) Then ' No record
                    Return False
                Else

                    ' Load row values
                    LoadRowValues(rs)
                    Return True
                End If
            Catch
                ' Any exception counts the same as a missing row, so Page_Main shows the no-record
                ' message. The Finally block closes the temporary reader on every path, early
                ' returns included.
                Return False
            Finally

                ' Close dataReader
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A missing reader leaves all field values as they were.
            If (dr Is Nothing) Then Exit Sub

            ' Call Row Selected event
            Dim rsnew As OrderedDictionary = Conn.GetRow(dr)
            ' Row_Selected receives the same dictionary that the fields are filled from, so any
            ' change it makes reaches the DbValue assignments below.
            Company_About.Row_Selected(rsnew)
            Company_About.AboutID.DbValue = rsnew("AboutID")
            Company_About.CompanyID.DbValue = rsnew("CompanyID")
            Company_About.Title_Unused.DbValue = rsnew("Title_Unused")
            Company_About.Sort.DbValue = rsnew("Sort")
            ' The bit column is normalised to the strings "1" and "0", so the comparison in RenderRow
            ' and the Show option values match it.
            Company_About.Show.DbValue = IIf(ew_ConvertToBool(rsnew("Show")), "1", "0")
            Company_About.ApplicationIDs.DbValue = rsnew("ApplicationIDs")
            Company_About.UserID_Add.DbValue = rsnew("UserID_Add")
            Company_About.Date_Add.DbValue = rsnew("Date_Add")
            Company_About.UserID_Edit.DbValue = rsnew("UserID_Edit")
            Company_About.Date_Edit.DbValue = rsnew("Date_Edit")
        End Sub

        ' Integer key value as SQL literal (NULL if not an integer)
        Private Shared Function SqlIntegerValue(ByVal value As Object) As String
            Dim n As Long
            ' Gives the integer text of the value, or NULL when it does not parse as a 64-bit
            ' integer. Spaces and a leading sign are accepted: " 42 " gives "42", "-7" gives "-7",
            ' while "12a", an empty string or a DBNull give "NULL". A "= NULL" comparison finds no
            ' row under standard SQL Server null rules, so the lookup then falls back to the raw
            ' value.
            If Long.TryParse(Convert.ToString(value).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then
                Return n.ToString(CultureInfo.InvariantCulture)
            End If
            Return "NULL"
        End Function
#End Region

        ' Render row values based on field settings
        Public Sub RenderRow()

            ' Call Row_Rendering event
            Company_About.Row_Rendering()

            '
            '  View  codes
            '

            If Company_About.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' CompanyID
                If ew_NotEmpty(Company_About.CompanyID.CurrentValue) Then
                    ' Company name lookup. For a CompanyID of 5, the built SQL is SELECT
                    ' [Name_Unused] FROM [dbo].[Company] WHERE ([CompanyID] >= 0) AND ([CompanyID]
                    ' = 5) ORDER BY [Name_Unused] Asc.
                    sFilterWrk = "[CompanyID] = " & SqlIntegerValue(Company_About.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    ' View and edit lookups both exclude companies with a negative CompanyID. Keep
                    ' the two in step.
                    sLookupTblFilter = "[CompanyID] >= 0"
                    If ew_NotEmpty(sLookupTblFilter) Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sLookupTblFilter & ")"
                    End If
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then _
                        sSqlWrk &= " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    ' Only the first row is used. If no company matches, for example one with a
                    ' negative ID, the raw CompanyID is shown instead of a name.
                    If drWrk.Read Then
                        Company_About.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        Company_About.CompanyID.ViewValue = Company_About.CompanyID.CurrentValue
                    End If
                    ' The temporary reader is closed before the next lookup, which opens another
                    ' one through the same connection.
                    Conn.CloseTempDataReader()
                Else
                    Company_About.CompanyID.ViewValue = System.DBNull.Value
                End If
                Company_About.CompanyID.ViewCustomAttributes = ""

                ' Title_Unused
                Company_About.Title_Unused.ViewValue = Company_About.Title_Unused.CurrentValue
                Company_About.Title_Unused.ViewCustomAttributes = ""

                ' Sort
                Company_About.Sort.ViewValue = Company_About.Sort.CurrentValue
                Company_About.Sort.ViewCustomAttributes = ""

                ' Show
                If Convert.ToString(Company_About.Show.CurrentValue) = "1" Then
                    ' A stored "1" shows tag caption 1, or "Y" when that caption is empty. Any
                    ' other value, including an empty one, shows caption 2 or "N".
                    Company_About.Show.ViewValue = IIf(Company_About.Show.FldTagCaption(1) <> "", Company_About.Show.FldTagCaption(1), "Y")
                Else
                    Company_About.Show.ViewValue = IIf(Company_About.Show.FldTagCaption(2) <> "", Company_About.Show.FldTagCaption(2), "N")
                End If
                Company_About.Show.ViewCustomAttributes = ""

                ' ApplicationIDs
                If ew_NotEmpty(Company_About.ApplicationIDs.CurrentValue) Then
                    ' The stored value is a comma-separated ID list. Each piece becomes one OR
                    ' term, so "3,8" gives dbo.Application.ApplicationID = 3 OR
                    ' dbo.Application.ApplicationID = 8, wrapped in brackets after the IsPaid and
                    ' lookup conditions. A space after a comma is trimmed by SqlIntegerValue.
                    arwrk = Convert.ToString(Company_About.ApplicationIDs.CurrentValue).Split(","c)
                    sFilterWrk = ""
                    For Each wrk As String In arwrk
                        If sFilterWrk <> "" Then sFilterWrk &= " OR "
                        sFilterWrk &= "dbo.Application.ApplicationID = " & SqlIntegerValue(wrk) & ""
                    Next
                    sSqlWrk = "SELECT DISTINCT dbo.Application.ApplicationName AS [ApplicationName] FROM dbo.Application INNER JOIN dbo.CompanyApplicationServices ON dbo.Application.ApplicationID = dbo.CompanyApplicationServices.ApplicationID"
                    sWhereWrk = "(dbo.CompanyApplicationServices.IsPaid = 1)"
                    ' Only paid applications flagged Show_About for the company given by
                    ' CurrentParentUserID() are listed. The edit list in RenderRow uses the same rule,
                    ' and the two must stay in step.
                    sLookupTblFilter = "[Show_About] = 1 and [CompanyID] =" + CurrentParentUserID()
                    If ew_NotEmpty(sLookupTblFilter) Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sLookupTblFilter & ")"
                    End If
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then _
                        sSqlWrk &= " WHERE " & sWhereWrk
                    RsWrk = Conn.GetRows(sSqlWrk)
                    ' Names are joined with ew_ViewOptionSeparator between them and none after the
                    ' last. DISTINCT and the filters can give fewer names than stored IDs, and the
                    ' query has no ORDER BY, so the names come in whatever order the database
                    ' returns.
                    Company_About.ApplicationIDs.ViewValue = ""
                    For ii As Integer = 0 To RsWrk.Count - 1
                        odwrk = CType(RsWrk(ii), OrderedDictionary)
                        Company_About.ApplicationIDs.ViewValue &= odwrk("ApplicationName")
                        If ii < RsWrk.Count - 1 Then Company_About.ApplicationIDs.ViewValue &= ew_ViewOptionSeparator(ii)
                    Next
                Else
                    Company_About.ApplicationIDs.ViewValue = System.DBNull.Value
                End If
                Company_About.ApplicationIDs.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Company_About.UserID_Add.CurrentValue) Then
                    ' Finds the full name of the user who added the row. No lookup filter applies
                    ' here, and if no user matches, the raw ID is shown.
                    sFilterWrk = "[UserID] = " & SqlIntegerValue(Company_About.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then _
                        sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company_About.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        Company_About.UserID_Add.ViewValue = Company_About.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company_About.UserID_Add.ViewValue = System.DBNull.Value
                End If
                Company_About.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Company_About.Date_Add.ViewValue = Company_About.Date_Add.CurrentValue
                ' Format code 11 is the same one LoadFormValues and RestoreFormValues pass when
                ' unformatting posted dates.
                Company_About.Date_Add.ViewValue = ew_FormatDateTime(Company_About.Date_Add.ViewValue, 11)
                Company_About.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Company_About.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & SqlIntegerValue(Company_About.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then _
                        sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company_About.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        Company_About.UserID_Edit.ViewValue = Company_About.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company_About.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                Company_About.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Company_About.Date_Edit.ViewValue = Company_About.Date_Edit.CurrentValue
                Company_About.Date_Edit.ViewValue = ew_FormatDateTime(Company_About.Date_Edit.ViewValue, 11)
                Company_About.Date_Edit.ViewCustomAttributes = ""

                ' CompanyID
                Company_About.CompanyID.LinkCustomAttributes = ""
                ' In view mode no field links anywhere, and no field gets a tooltip or link
                ' attributes.
                Company_About.CompanyID.HrefValue = ""
                Company_About.CompanyID.TooltipValue = ""

                ' Title_Unused
                Company_About.Title_Unused.LinkCustomAttributes = ""
                Company_About.Title_Unused.HrefValue = ""
                Company_About.Title_Unused.TooltipValue = ""

                ' Sort
                Company_About.Sort.LinkCustomAttributes = ""
                Company_About.Sort.HrefValue = ""
                Company_About.Sort.TooltipValue = ""

                ' Show
                Company_About.Show.LinkCustomAttributes = ""
                Company_About.Show.HrefValue = ""
                Company_About.Show.TooltipValue = ""

                ' ApplicationIDs
                Company_About.ApplicationIDs.LinkCustomAttributes = ""
                Company_About.ApplicationIDs.HrefValue = ""
                Company_About.ApplicationIDs.TooltipValue = ""

                ' UserID_Add
                Company_About.UserID_Add.LinkCustomAttributes = ""
                Company_About.UserID_Add.HrefValue = ""
                Company_About.UserID_Add.TooltipValue = ""

                ' Date_Add
                Company_About.Date_Add.LinkCustomAttributes = ""
                Company_About.Date_Add.HrefValue = ""
                Company_About.Date_Add.TooltipValue = ""

                ' UserID_Edit
                Company_About.UserID_Edit.LinkCustomAttributes = ""
                Company_About.UserID_Edit.HrefValue = ""
                Company_About.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                Company_About.Date_Edit.LinkCustomAttributes = ""
                Company_About.Date_Edit.HrefValue = ""
                Company_About.Date_Edit.TooltipValue = ""
                '
                '  Edit Row
                '

            ElseIf Company_About.RowType = EW_ROWTYPE_EDIT Then ' Edit row

                ' CompanyID
                Company_About.CompanyID.EditCustomAttributes = "class='Company'"
                ' The company dropdown lists every company with CompanyID >= 0, sorted by name,
                ' with no filter on the current value.
                sFilterWrk = ""
                sSqlWrk = "SELECT [CompanyID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Company]"
                sWhereWrk = ""
                sLookupTblFilter = "[CompanyID] >= 0"
                If ew_NotEmpty(sLookupTblFilter) Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sLookupTblFilter & ")"
                End If
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then _
                    sSqlWrk &= " WHERE " & sWhereWrk
                sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                ' A leading entry with an empty value and the PleaseSelect phrase is inserted.
                ' Choosing it posts an empty CompanyID, which ValidateForm rejects as a required
                ' field.
                alwrk.Insert(0, New OrderedDictionary())
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Me.Language.Phrase("PleaseSelect"))
                Company_About.CompanyID.EditValue = alwrk

                ' Title_Unused
                Company_About.Title_Unused.EditCustomAttributes = ""
                ' Free-text values are HTML-encoded before they become edit values.
                Company_About.Title_Unused.EditValue = ew_HtmlEncode(Company_About.Title_Unused.CurrentValue)

                ' Sort
                Company_About.Sort.EditCustomAttributes = ""
                Company_About.Sort.EditValue = ew_HtmlEncode(Company_About.Sort.CurrentValue)

                ' Show
                Company_About.Show.EditCustomAttributes = ""
                alwrk = New ArrayList()
                odwrk = New OrderedDictionary()
                ' Show options post "1" or "0", matching the values LoadRowValues gives.
                ' The text falls back to Yes/No when no tag caption is set.
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Company_About.Show.FldTagCaption(1)), Company_About.Show.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Company_About.Show.FldTagCaption(2)), Company_About.Show.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Company_About.Show.EditValue = alwrk

                ' ApplicationIDs
                Company_About.ApplicationIDs.EditCustomAttributes = ""
                sFilterWrk = ""
                ' Lists the paid applications under the same Show_About and company rule as the
                ' view lookup, with no placeholder entry.
                sSqlWrk = "SELECT DISTINCT dbo.Application.ApplicationID, dbo.Application.ApplicationName AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM dbo.Application INNER JOIN dbo.CompanyApplicationServices ON dbo.Application.ApplicationID = dbo.CompanyApplicationServices.ApplicationID"
                sWhereWrk = "(dbo.CompanyApplicationServices.IsPaid = 1)"
                sLookupTblFilter = "[Show_About] = 1 and [CompanyID] =" + CurrentParentUserID()
                If ew_NotEmpty(sLookupTblFilter) Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sLookupTblFilter & ")"
                End If
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then _
                    sSqlWrk &= " WHERE " & sWhereWrk

                alwrk = Conn.GetRows(sSqlWrk)
                Company_About.ApplicationIDs.EditValue = alwrk

                ' Edit refer script
                ' CompanyID
                Company_About.CompanyID.HrefValue = ""

                ' Title_Unused
                Company_About.Title_Unused.HrefValue = ""

                ' Sort
                Company_About.Sort.HrefValue = ""

                ' Show
                Company_About.Show.HrefValue = ""

                ' ApplicationIDs
                Company_About.ApplicationIDs.HrefValue = ""

                ' UserID_Add
                Company_About.UserID_Add.HrefValue = ""

                ' Date_Add
                Company_About.Date_Add.HrefValue = ""

                ' UserID_Edit
                Company_About.UserID_Edit.HrefValue = ""

                ' Date_Edit
                Company_About.Date_Edit.HrefValue = ""
            End If
            ' Field titles are set up for add, edit and search rows only. This page always renders
            ' in edit mode.
            If Company_About.RowType = EW_ROWTYPE_ADD OrElse Company_About.RowType = EW_ROWTYPE_EDIT OrElse Company_About.RowType = EW_ROWTYPE_SEARCH Then ' Add / Edit / Search row
                Company_About.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If Company_About.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Row_Rendered is skipped only for aggregate-init rows.
                Company_About.Row_Rendered()
            End If
        End Sub

        ' Validate form
        Public Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' Check field required
            If ew_Empty(Company_About.CompanyID.FormValue) Then
                ' Every failed rule adds its own line to gsFormError, so the user sees all the
                ' problems at once. CompanyID, Title_Unused and ApplicationIDs must be non-empty,
                ' and Sort must pass ew_CheckInteger.
                ew_AddMessage(gsFormError, Me.Language.Phrase("EnterRequiredField") & " - " & Company_About.CompanyID.FldCaption)
            End If
            If ew_Empty(Company_About.Title_Unused.FormValue) Then
                ew_AddMessage(gsFormError, Me.Language.Phrase("EnterRequiredField") & " - " & Company_About.Title_Unused.FldCaption)
            End If
            If Not ew_CheckInteger(CStr(Company_About.Sort.FormValue)) Then
                ew_AddMessage(gsFormError, Company_About.Sort.FldErrMsg)
            End If
            If ew_Empty(Company_About.ApplicationIDs.FormValue) Then
                ew_AddMessage(gsFormError, Me.Language.Phrase("EnterRequiredField") & " - " & Company_About.ApplicationIDs.FldCaption)
            End If
            Dim sFormCustomError As String
            Dim bValidateForm As Boolean

            ' Validate detail grid
            If Company_About.CurrentDetailTable = "Company_AboutDictionary" AndAlso Company_AboutDictionary.DetailEdit Then
                ' The detail grid is checked with a fresh grid object on the parent page, which is
                ' disposed straight after the check.
                Company_AboutDictionary_grid = New cCompany_AboutDictionary_grid(Me.ParentPage)
                Company_AboutDictionary_grid.ValidateGridForm()
                Company_AboutDictionary_grid.Dispose()
            End If

            ' Return validate result
            bValidateForm = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            sFormCustomError = ""
            ' Because of AndAlso, Form_CustomValidate runs only when the built-in checks passed.
            ' Its message is appended either way, and it is empty when the hook did not run.
            bValidateForm = bValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return bValidateForm
        End Function

        ' Update record based on key values
        Public Function EditRow() As Boolean
            ' Starts as False. It becomes True only when the update, and any detail-grid update,
            ' succeeds and Row_Updating did not veto.
            Dim bEditRow As Boolean = False
            Dim rs As SqlDataReader = Nothing
            Dim rsnew As OrderedDictionary
            Dim rsold As OrderedDictionary = Nothing
            rsnew = New OrderedDictionary()

            ' Load key filter
            Dim sFilter As String = Company_About.KeyFilter
            ' The row is re-read by key so the values stored before this update are available as
            ' rsold.
            Company_About.CurrentFilter = sFilter
            Dim sSql As String = Company_About.SQL
            Try
                ' This reader is not the temp reader, so every path below must close it itself.
                rs = Conn.GetDataReader(sSql)
            Catch exResult As Exception
                ' A failure to open the reader becomes the failure message, and the edit fails
                ' without changing anything.
                Me.FailureMessage = exResult.Message
                If rs IsNot Nothing Then rs.Close()
                Return False
            End Try
            ' A missing row returns False without queuing a failure message.
            If (rs.Read() = False) Then ' No record
                rs.Close()
                Return False
            Else
                ' A transaction is opened only when a detail table is active, so the master row
                ' and the translation grid commit or roll back together. The commit condition below
                ' must stay identical, or a transaction is left open or never begun.
                If ew_NotEmpty(Company_About.CurrentDetailTable) Then
                    Conn.BeginTrans()
                End If
                ' rsold snapshots the stored row. Each editable field then goes through SetDbValue
                ' with its current value, DBNull as the fallback and its ReadOnly flag, and
                ' whatever lands in rsnew is written. Show is turned into a Boolean first, so "1"
                ' and "0" become True and False.
                Try

                    ' Load row values from recordset
                    rsold = Conn.GetRow(rs)

                    ' Field CompanyID
                    Company_About.CompanyID.SetDbValue(rsnew, Company_About.CompanyID.CurrentValue, System.DBNull.Value, Company_About.CompanyID.ReadOnly)

                    ' Field Title_Unused
                    Company_About.Title_Unused.SetDbValue(rsnew, Company_About.Title_Unused.CurrentValue, System.DBNull.Value, Company_About.Title_Unused.ReadOnly)

                    ' Field Sort
                    Company_About.Sort.SetDbValue(rsnew, Company_About.Sort.CurrentValue, System.DBNull.Value, Company_About.Sort.ReadOnly)

                    ' Field Show
                    Company_About.Show.SetDbValue(rsnew, ew_ConvertToBool(Company_About.Show.CurrentValue), System.DBNull.Value, Company_About.Show.ReadOnly)

                    ' Field ApplicationIDs
                    Company_About.ApplicationIDs.SetDbValue(rsnew, Company_About.ApplicationIDs.CurrentValue, System.DBNull.Value, Company_About.ApplicationIDs.ReadOnly)

                    ' Field UserID_Edit
                    Company_About.UserID_Edit.DbValue = CurrentUserID()
                    ' The editing user and time are set here in code rather than taken from the
                    ' form. UserID_Add, Date_Add and AboutID never enter rsnew, so the update
                    ' leaves them unchanged.
                    rsnew("UserID_Edit") = Company_About.UserID_Edit.DbValue

                    ' Field Date_Edit
                    Company_About.Date_Edit.DbValue = ew_CurrentDateTime()
                    rsnew("Date_Edit") = Company_About.Date_Edit.DbValue
                Catch exResult As Exception
                    Me.FailureMessage = exResult.Message
                    rs.Close()
                    Return False
                End Try
                ' The reader is closed before Row_Updating and the UPDATE run.
                rs.Close()
                ' Row_Updating sees the old and new values and can veto the update by returning
                ' False.
                If Company_About.Row_Updating(rsold, rsnew) Then
                    Try
                        ' The update counts only if at least one row is affected. An empty rsnew
                        ' counts as success without running a query.
                        If rsnew.Count > 0 Then
                            bEditRow = (Company_About.Update(rsnew) > 0)
                        Else
                            bEditRow = True ' No field to update
                        End If
                        If bEditRow Then

                            ' Update detail records
                            If Company_About.CurrentDetailTable = "Company_AboutDictionary" AndAlso Company_AboutDictionary.DetailEdit Then
                                ' The grid result replaces bEditRow, so a failed grid update fails
                                ' the whole edit and rolls back the master row as well.
                                ParentPage.Company_AboutDictionary_grid = New cCompany_AboutDictionary_grid(ParentPage)
                                bEditRow = ParentPage.Company_AboutDictionary_grid.GridUpdate()
                                ParentPage.Company_AboutDictionary_grid.Dispose()
                            End If
                        End If

                        ' Commit/Rollback transaction
                        If ew_NotEmpty(Company_About.CurrentDetailTable) Then
                            ' Commit or roll back, under the same test that began the transaction.
                            If bEditRow Then
                                Conn.CommitTrans()
                            Else
                                Conn.RollbackTrans()
                            End If
                        End If
                    Catch exResult As Exception
                        Me.FailureMessage = exResult.Message
                        Return False
                    End Try
                Else
                    ' A cancel message left by Row_Updating is shown once and then cleared.
                    ' Otherwise the generic UpdateCancelled phrase is used.
                    If Company_About.CancelMessage <> "" Then
                        Me.FailureMessage = Company_About.CancelMessage
                        Company_About.CancelMessage = ""
                    Else
                        Me.FailureMessage = Me.Language.Phrase("UpdateCancelled")
                    End If
                    bEditRow = False
                End If
            End If

            ' Call Row_Updated event
            If bEditRow Then
                ' Row_Updated runs only after a successful update and receives both the old and
                ' the new values.
                Company_About.Row_Updated(rsold, rsnew)
            End If
            Return bEditRow
        End Function

        ' Set up detail parms based on QueryString
        Public Sub SetUpDetailParms()
            Dim bValidMaster As Boolean = False
            Dim sDetailTblVar As String = ""

            ' Get the detail table
            If HttpContext.Current.Request.QueryString("showdetail") IsNot Nothing Then
                ' When the showdetail parameter is present, even with no value, it replaces the
                ' stored detail table. Without it, the stored choice from an earlier request is
                ' kept.
                sDetailTblVar = ew_Get("showdetail")
                Company_About.CurrentDetailTable = sDetailTblVar
            Else
                sDetailTblVar = Company_About.CurrentDetailTable
            End If

            ' Set master/detail parameters
            If ew_NotEmpty(sDetailTblVar) Then
                Select Case sDetailTblVar
                    ' Only Company_AboutDictionary is recognised here. Any other detail name sets
                    ' nothing up.
                    Case "Company_AboutDictionary"
                        If Company_AboutDictionary Is Nothing Then
                            Company_AboutDictionary = New cCompany_AboutDictionary(Me)
                        End If
                        ' The grid is prepared only when its DetailEdit setting allows it: edit
                        ' mode, gridedit action, this table as master and paging from record 1.
                        If Company_AboutDictionary.DetailEdit Then
                            Company_AboutDictionary.CurrentMode = "edit"
                            Company_AboutDictionary.CurrentAction = "gridedit"

                            ' Save current master table to detail table
                            Company_AboutDictionary.CurrentMasterTable = Company_About.TableVar
                            Company_AboutDictionary.StartRecordNumber = 1

                            ' Set up detail parameters
                            Company_AboutDictionary.AboutID.FldIsDetailKey = True
                            ' The grid's AboutID is marked as a detail key and given the master's
                            ' key in both its current and session values. Every grid row is
                            ' therefore tied to the About record being edited, and the grid keeps
                            ' that key instead of taking a posted one.
                            Company_AboutDictionary.AboutID.CurrentValue = Company_About.AboutID.CurrentValue
                            Company_AboutDictionary.AboutID.SessionValue = Company_AboutDictionary.AboutID.CurrentValue
                        End If
                End Select
            End If
        End Sub

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Public Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function
    End Class
#End Region

End Class
