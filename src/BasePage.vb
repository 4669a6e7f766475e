' Base class of every page: shared ew_ functions, the globals of one request and the table objects.
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ' Row types
    Public Const EW_ROWTYPE_VIEW As Integer = 1
    Public Const EW_ROWTYPE_ADD As Integer = 2
    Public Const EW_ROWTYPE_EDIT As Integer = 3
    Public Const EW_ROWTYPE_SEARCH As Integer = 4
    Public Const EW_ROWTYPE_AGGREGATEINIT As Integer = 6

    ' Table objects (created by the page objects when absent)
    Public Company_About As cCompany_About
    Public Company_AboutDictionary_grid As cCompany_AboutDictionary_grid
    Public Company_AboutDictionary As cCompany_AboutDictionary
    Public Users As cUsers
    Public FlightCompanyDictionary As cFlightCompanyDictionary
    Public FlightCompany As cFlightCompany

    ' Render work variables
    Public emptywrk As Boolean
    Public selwrk As String
    Public alwrk As ArrayList
    Public odwrk As OrderedDictionary
    Public armultiwrk As String()

    ' Page Loading event
    Public Sub Page_Loading()
    End Sub

    ' Page Unloaded event
    Public Sub Page_Unloaded()
    End Sub

#Region "Globals of one request (kept in HttpContext.Current.Items)"
    ''' <summary>
    ''' Items is a dictionary that lives for one request, so every value kept through this helper is
    ''' shared by all pages run in that request, including a page run with Server.Execute; a name
    ''' never set reads back as Nothing.
    ''' </summary>
    Private Shared Function RequestItem(ByVal name As String) As Object
        Return HttpContext.Current.Items(name)
    End Function

    Private Shared Sub SetRequestItem(ByVal name As String, ByVal value As Object)
        HttpContext.Current.Items(name) = value
    End Sub

    Public Shared Property Conn() As cConnection
        Get
            Return RequestItem("EW_CONN")
        End Get
        Set(ByVal value As cConnection)
            SetRequestItem("EW_CONN", value)
        End Set
    End Property

    Public Shared Property Security() As cAdvancedSecurity
        Get
            Return RequestItem("EW_SECURITY")
        End Get
        Set(ByVal value As cAdvancedSecurity)
            SetRequestItem("EW_SECURITY", value)
        End Set
    End Property

    Public Shared Property Language() As cLanguage
        Get
            Return RequestItem("EW_LANGUAGE")
        End Get
        Set(ByVal value As cLanguage)
            SetRequestItem("EW_LANGUAGE", value)
        End Set
    End Property

    Public Shared Property ObjForm() As cFormObj
        Get
            Return RequestItem("EW_FORM")
        End Get
        Set(ByVal value As cFormObj)
            SetRequestItem("EW_FORM", value)
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return RequestItem("EW_CURRENT_PAGE")
        End Get
        Set(ByVal value As AspNetMakerPage)
            SetRequestItem("EW_CURRENT_PAGE", value)
        End Set
    End Property

    Public Shared Property CurrentTable() As cTable
        Get
            Return RequestItem("EW_CURRENT_TABLE")
        End Get
        Set(ByVal value As cTable)
            SetRequestItem("EW_CURRENT_TABLE", value)
        End Set
    End Property

    ''' <summary>
    ''' Convert.ToString turns a never-set entry into "", so this and the two string globals below
    ''' read as "" rather than Nothing.
    ''' </summary>
    Public Shared Property gsFormError() As String
        Get
            Return Convert.ToString(RequestItem("EW_FORM_ERROR"))
        End Get
        Set(ByVal value As String)
            SetRequestItem("EW_FORM_ERROR", value)
        End Set
    End Property

    Public Shared Property sLookupTblFilter() As String
        Get
            Return Convert.ToString(RequestItem("EW_LOOKUP_FILTER"))
        End Get
        Set(ByVal value As String)
            SetRequestItem("EW_LOOKUP_FILTER", value)
        End Set
    End Property

    Public Shared Property gsMasterReturnUrl() As String
        Get
            Return Convert.ToString(RequestItem("EW_MASTER_RETURN_URL"))
        End Get
        Set(ByVal value As String)
            SetRequestItem("EW_MASTER_RETURN_URL", value)
        End Set
    End Property
#End Region

#Region "Shared functions"
    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        ' Nothing, DBNull and whitespace-only text all count as empty; a number such as 0 does
        ' not, because "0" is not blank.
        Return value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value).Trim() = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    Public Shared Function ew_UrlEncode(ByVal value As Object) As String
        Return HttpUtility.UrlEncode(Convert.ToString(value))
    End Function

    ' Encode for a JavaScript string literal in double quotes
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        ' Backslashes are doubled first so the backslashes added for quotes are not doubled again;
        ' a"b becomes a\"b.
        Dim s As String = Convert.ToString(value).Replace("\", "\\").Replace("""", "\""").Replace("'", "\'")
        ' Line breaks become \r and \n escapes, and "</" becomes "<\/" so text such as "</script>"
        ' cannot end an enclosing script block.
        Return s.Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("</", "<\/")
    End Function

    ' Format 11: dd/MM/yyyy HH:mm:ss
    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal namedFormat As Integer) As String
        ' Empty input gives "", and text that does not parse comes back unchanged instead of
        ' failing, so an odd stored value still shows.
        If ew_Empty(value) Then Return ""
        Dim dt As DateTime
        If TypeOf value Is DateTime Then
            dt = value
        ElseIf Not DateTime.TryParse(Convert.ToString(value), CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
            Return Convert.ToString(value)
        End If
        ' Any format other than 11 falls back to the invariant culture's general month-first
        ' pattern.
        If namedFormat = 11 Then Return dt.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
        Return dt.ToString(CultureInfo.InvariantCulture)
    End Function

    ' Read a date written by ew_FormatDateTime back into a DateTime (the value itself if it is none)
    Public Shared Function ew_UnformatDateTime(ByVal value As Object, ByVal namedFormat As Integer) As Object
        If ew_Empty(value) OrElse TypeOf value Is DateTime Then Return value
        Dim dt As DateTime
        ' Format 11 reads day first and every other format reads year first; the first 10
        ' characters of the pattern are its date part, so text with or without the time is
        ' accepted, and text matching neither is returned as given, so callers can get a
        ' non-DateTime back.
        Dim fmt As String = If(namedFormat = 11, "dd/MM/yyyy HH:mm:ss", "yyyy/MM/dd HH:mm:ss")
        If DateTime.TryParseExact(Convert.ToString(value).Trim(), New String() {fmt, fmt.Substring(0, 10)}, CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then Return dt
        Return value
    End Function

    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        Dim n As Integer
        ' Anything that is not a whole number in Integer range, such as Nothing, "" or "12.5",
        ' gives 0, so 0 also stands for a missing value.
        If Integer.TryParse(Convert.ToString(value), n) Then Return n
        Return 0
    End Function

    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return False
        ' A Boolean is returned as is; anything else is compared as trimmed lower-case text, so 1,
        ' "True", "Y" and "yes" give True and every other value, such as "0" or "no", gives False.
        If TypeOf value Is Boolean Then Return value
        Dim s As String = Convert.ToString(value).Trim().ToLowerInvariant()
        Return s = "1" OrElse s = "true" OrElse s = "y" OrElse s = "yes"
    End Function

    Public Shared Function ew_CheckInteger(ByVal value As String) As Boolean
        ' Empty counts as valid so optional fields pass and required checks are made separately;
        ' "+5" and "-5" pass, "1.0" and "1e3" fail.
        If ew_Empty(value) Then Return True
        Return Regex.IsMatch(value.Trim(), "^[+-]?\d+$")
    End Function

    Public Shared Sub ew_SetAttr(ByVal attrs As OrderedDictionary, ByVal values As String(,))
        ' Each row of the two-column array is a name/value pair; an existing name is overwritten,
        ' so the later pair wins.
        For i As Integer = 0 To values.GetUpperBound(0)
            attrs(values(i, 0)) = values(i, 1)
        Next
    End Sub

    Public Shared Function ew_AppendClass(ByVal cls As String, ByVal add As String) As String
        ' Nothing becomes an empty list and repeated spaces give no empty names; ("a  b", "b")
        ' returns "a b" and ("a", "c") returns "a c".
        Dim classes As New List(Of String)(Convert.ToString(cls).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
        If Not classes.Contains(add) Then classes.Add(add)
        Return String.Join(" ", classes)
    End Function

    ' Session value
    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            ' Unlike the request globals above, session values persist across the user's requests.
            Return HttpContext.Current.Session(name)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Session(name) = value
        End Set
    End Property

    ' Append a message to another, one per line
    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgToAdd As String)
        ' The message is passed ByRef, so when a property such as gsFormError is the argument
        ' Visual Basic writes the joined text back to it; "" then "A" then "B" gives "A<br />B",
        ' and an empty addition changes nothing.
        If ew_Empty(msgToAdd) Then Exit Sub
        If ew_NotEmpty(msg) Then msg &= "<br />"
        msg &= msgToAdd
    End Sub

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(Convert.ToString(value))
    End Sub

    ' File name of the current page
    Public Shared Function ew_CurrentPage() As String
        ' Only the last path segment is kept, so a request for /Admin/x.aspx gives "x.aspx" and
        ' URLs built from it are relative to the current folder.
        Return VirtualPathUtility.GetFileName(HttpContext.Current.Request.Path)
    End Function

    Public Shared Function ew_Get(ByVal name As String) As String
        Return Convert.ToString(HttpContext.Current.Request.QueryString(name))
    End Function

    ''' <summary>
    ''' The index is ignored; every option gets the same separator.
    ''' </summary>
    Public Shared Function ew_ViewOptionSeparator(ByVal index As Integer) As String
        Return ", "
    End Function

    Public Shared Function ew_CurrentDateTime() As Object
        Return DateTime.Now
    End Function

    Public Shared Function CurrentUserID() As Object
        ' Security must already be set for this request, since the value comes from it.
        Return Security.CurrentUserID
    End Function

    ' The signed-in user's company (as integer text)
    Public Shared Function CurrentParentUserID() As String
        Return Convert.ToString(Security.CurrentParentUserID)
    End Function

    ' Response headers (no caching unless asked)
    Public Shared Sub ew_Header(ByVal cache As Boolean)
        ' Passing True sends no cache header at all rather than turning caching on.
        If Not cache Then HttpContext.Current.Response.Cache.SetCacheability(HttpCacheability.NoCache)
    End Sub

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    Public Shared Function ew_SameStr(ByVal a As Object, ByVal b As Object) As Boolean
        ' Both sides become trimmed text, so Nothing, DBNull and "" compare equal, and 5 equals "5
        ' ".
        Return Convert.ToString(a).Trim() = Convert.ToString(b).Trim()
    End Function

    ' Table around repeated items: part 1 goes before item i of 0..total, part 2 after it
    Public Shared Function ew_RepeatColumnTable(ByVal total As Integer, ByVal index As Integer, ByVal cols As Integer, ByVal part As Integer) As String
        ' With total 4 and cols 3: part 1 at index 0 opens the table, a row and a cell; part 2 at
        ' index 2 closes the row since 2 mod 3 = 2; part 1 at index 3 opens a new row; part 2 at
        ' index 4, equal to total, closes the cell, the row and the table.
        Dim s As String = ""
        If part = 1 Then
            If index = 0 Then s = "<table class=""ewItemTable"">"
            If index Mod cols = 0 Then s &= "<tr>"
            Return s & "<td>"
        End If
        s = "</td>"
        If index Mod cols = cols - 1 OrElse index = total Then s &= "</tr>"
        If index = total Then s &= "</table>"
        Return s
    End Function

    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        Return ew_HtmlEncode(caption)
    End Function
#End Region

End Class
