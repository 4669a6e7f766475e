Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Sign-in and the rights of the signed-in user's level (table UserLevelPermissions)
    Public Class cAdvancedSecurity
        ''' <summary>
        ''' SetAutoLogin writes this cookie and AutoLogin reads it back, so both depend on this one
        ''' name.
        ''' </summary>
        Private Const AutoLoginCookie As String = "Travel_System_Centralized_AutoLogin"
        ''' <summary>
        ''' Rights for the table last passed to LoadCurrentUserLevel; they stay False until that
        ''' call finds a permissions row.
        ''' </summary>
        Private m_CanList, m_CanAdd, m_CanEdit, m_CanDelete As Boolean
        ''' <summary>
        ''' Filled only by LoadUserID, so it stays Nothing until that call, even while a user is
        ''' signed in.
        ''' </summary>
        Private m_UserID As Object

        Public Sub New(ByVal page As AspNetMakerPage)
        End Sub

        Public Function IsLoggedIn() As Boolean
            ' In this class only ValidateUser sets the status to "login", so a session counts as
            ' signed in only after a name and password check has matched a row.
            Return ew_Session("EW_STATUS") = "login"
        End Function

        ' Check a user name and password against Users; on success the user is signed in
        Public Function ValidateUser(ByVal userName As String, ByVal password As String) As Boolean
            ' Entries are added in the order of the @p0 and @p1 placeholders in the query below.
            Dim values As New OrderedDictionary()
            values("UserName") = userName
            values("Password") = password
            Using dr As SqlDataReader = Conn.GetDataReader("SELECT [UserID], [UserLevelID], [CompanyID] FROM [dbo].[Users] WHERE [UserName] = @p0 AND [Password] = @p1", values)
                ' With no matching row nothing is written to the session, so a user already signed
                ' in stays signed in as before.
                If Not dr.Read() Then Return False
                ' These keys feed LoadCurrentUserLevel (level), LoadUserID (user id) and
                ' CurrentParentUserID (company).
                ew_Session("EW_USER_ID") = dr("UserID")
                ew_Session("EW_USER_LEVEL_ID") = dr("UserLevelID")
                ew_Session("EW_PARENT_USER_ID") = dr("CompanyID")
            End Using
            ew_Session("EW_STATUS") = "login"
            Return True
        End Function

        ' Token kept in the remember-me cookie: the user name and a hash of name and password
        Private Shared Function AutoLoginToken(ByVal userName As String, ByVal password As String) As String
            Using sha As SHA256 = SHA256.Create()
                ' Example: user "ann" with password "x" hashes the UTF-8 bytes of "ann:x", and the
                ' 32-byte SHA-256 digest becomes a 44-character Base64 token.
                Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(userName & ":" & password)))
            End Using
        End Function

        Public Sub SetAutoLogin(ByVal userName As String, ByVal password As String)
            Dim cookie As New HttpCookie(AutoLoginCookie)
            cookie("UserName") = userName
            cookie("Token") = AutoLoginToken(userName, password)
            cookie.Expires = DateTime.Now.AddDays(365)
            cookie.HttpOnly = True
            HttpContext.Current.Response.Cookies.Add(cookie)
        End Sub

        ' Sign in from the remember-me cookie
        Public Function AutoLogin() As Boolean
            Dim cookie As HttpCookie = HttpContext.Current.Request.Cookies(AutoLoginCookie)
            ' A missing cookie or an empty user name ends here without a database query.
            If cookie Is Nothing OrElse ew_Empty(cookie("UserName")) Then Return False
            Dim values As New OrderedDictionary()
            values("UserName") = cookie("UserName")
            Dim password As Object = Conn.ExecuteScalar("SELECT [Password] FROM [dbo].[Users] WHERE [UserName] = @p0", values)
            ' An unknown user name or a null stored password gives False.
            If password Is Nothing OrElse IsDBNull(password) Then Return False
            ' The token is recomputed from the stored password, so a cookie stops working once
            ' that user's password changes.
            If AutoLoginToken(cookie("UserName"), password) <> cookie("Token") Then Return False
            ' Going through ValidateUser sets the same session values as a form sign-in.
            Return ValidateUser(cookie("UserName"), password)
        End Function

        Public Sub SaveLastUrl()
            ' RawUrl includes the query string; the login page redirects to this after a
            ' successful sign-in.
            ew_Session("EW_LAST_URL") = HttpContext.Current.Request.RawUrl
        End Sub

        Public ReadOnly Property LastUrl() As String
            Get
                Return Convert.ToString(ew_Session("EW_LAST_URL"))
            End Get
        End Property

        ' Rights of the user's level on a table
        Public Sub LoadCurrentUserLevel(ByVal tableName As String)
            ' Reset first so a signed-out user, or a table with no row, gets no rights rather than
            ' those left from an earlier table.
            m_CanList = False : m_CanAdd = False : m_CanEdit = False : m_CanDelete = False
            If Not IsLoggedIn() Then Exit Sub
            Dim values As New OrderedDictionary()
            values("UserLevelID") = ew_Session("EW_USER_LEVEL_ID")
            values("TableName") = tableName
            Using dr As SqlDataReader = Conn.GetDataReader("SELECT [CanList], [CanAdd], [CanEdit], [CanDelete] FROM [dbo].[UserLevelPermissions] WHERE [UserLevelID] = @p0 AND [TableName] = @p1", values)
                If dr.Read() Then
                    m_CanList = ew_ConvertToBool(dr("CanList"))
                    m_CanAdd = ew_ConvertToBool(dr("CanAdd"))
                    m_CanEdit = ew_ConvertToBool(dr("CanEdit"))
                    m_CanDelete = ew_ConvertToBool(dr("CanDelete"))
                End If
            End Using
        End Sub

        Public ReadOnly Property CanList() As Boolean
            Get
                Return m_CanList
            End Get
        End Property

        Public ReadOnly Property CanAdd() As Boolean
            Get
                Return m_CanAdd
            End Get
        End Property

        Public ReadOnly Property CanEdit() As Boolean
            Get
                Return m_CanEdit
            End Get
        End Property

        Public ReadOnly Property CanDelete() As Boolean
            Get
                Return m_CanDelete
            End Get
        End Property

        Public Sub LoadUserID()
            ' A copy taken now: CurrentUserID does not follow later session changes until this
            ' runs again.
            m_UserID = ew_Session("EW_USER_ID")
        End Sub

        Public ReadOnly Property CurrentUserID() As Object
            Get
                Return m_UserID
            End Get
        End Property

        ' The user's company
        Public ReadOnly Property CurrentParentUserID() As Object
            Get
                ' Read from the session on each access, unlike CurrentUserID, so it needs no load
                ' call.
                Return ew_Session("EW_PARENT_USER_ID")
            End Get
        End Property

        ' Events (hooks)
        Public Sub TablePermission_Loading()
        End Sub

        Public Sub TablePermission_Loaded()
        End Sub

        Public Sub UserID_Loading()
        End Sub

        Public Sub UserID_Loaded()
        End Sub
    End Class

End Class
