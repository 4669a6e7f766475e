Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Base of the page objects (cCompany_About_edit and the like)
    Public Class AspNetMakerPage
        ''' <summary>
        ''' The base class assigns none of these fields, so derived page objects have to set them.
        ''' </summary>
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Protected m_Page As AspNetMakerPage
        Protected m_PageID As String
        Protected m_PageObjName As String
        Protected m_PageObjTypeName As String
        Protected m_TableName As String
        Protected m_Table As cTable

        Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property

        Public ReadOnly Property PageObjName() As String
            Get
                Return m_PageObjName
            End Get
        End Property

        ' The request's language and form objects, shared with the page
        Public Property Language() As cLanguage
            Get
                ' Reads through the class name, so this is a Shared member of the outer class.
                ' Every page object sees the same instance, and setting it here replaces it for
                ' all of them.
                Return AspNetMaker9_Travel_System_Centralized.Language
            End Get
            Set(ByVal value As cLanguage)
                AspNetMaker9_Travel_System_Centralized.Language = value
            End Set
        End Property

        Public Property ObjForm() As cFormObj
            Get
                ' Same forwarding as Language: one form object is common to all page objects.
                Return AspNetMaker9_Travel_System_Centralized.ObjForm
            End Get
            Set(ByVal value As cFormObj)
                AspNetMaker9_Travel_System_Centralized.ObjForm = value
            End Set
        End Property
    End Class

    ' Field
    Public Class cField
        Public TblVar As String
        Public FldVar As String ' Form name, e.g. x_CompanyID
        Public FldName As String ' Column name
        Public FldCaption As String
        Public FldErrMsg As String = ""
        Public FldIsDetailKey As Boolean
        Public Visible As Boolean = True
        Public [ReadOnly] As Boolean
        ''' <summary>
        ''' CurrentValue is the working value. The FormValue, QueryStringValue and DbValue setters
        ''' all overwrite it, so it holds whichever source was assigned last.
        ''' </summary>
        Public CurrentValue As Object
        Public OldValue As Object
        Public ViewValue As Object
        Public EditValue As Object
        Public ViewCustomAttributes As String = ""
        Public EditCustomAttributes As String = ""
        Public CellCustomAttributes As String = ""
        Public LinkCustomAttributes As String = ""
        Public HrefValue As String = ""
        Public TooltipValue As String = ""
        Public CustomMsg As String = ""
        Private m_FormValue As Object
        Private m_DbValue As Object

        Public Sub New(ByVal tblVar As String, ByVal fldName As String, ByVal caption As String, Optional ByVal fldVar As String = Nothing)
            Me.TblVar = tblVar
            Me.FldName = fldName
            ' FldVar always gets the x_ prefix: fldName "CompanyID" with no fldVar gives
            ' "x_CompanyID", while fldVar "ID" gives "x_ID". cFormObj relies on this underscore to
            ' insert its row index.
            Me.FldVar = "x_" & If(fldVar, fldName)
            FldCaption = caption
        End Sub

        Public Property FormValue() As Object
            Get
                Return m_FormValue
            End Get
            Set(ByVal value As Object)
                m_FormValue = value
                CurrentValue = value
            End Set
        End Property

        Public WriteOnly Property QueryStringValue() As String
            Set(ByVal value As String)
                CurrentValue = value
            End Set
        End Property

        Public Property DbValue() As Object
            Get
                Return m_DbValue
            End Get
            Set(ByVal value As Object)
                m_DbValue = value
                CurrentValue = value
            End Set
        End Property

        ' Value kept in the session (master/detail key)
        Public Property SessionValue() As Object
            Get
                ' The session key combines table and form names. For example, TblVar
                ' "FlightCompany" and FldVar "x_CompanyID" give
                ' "FlightCompany_x_CompanyID_SessionValue", so the same column name in two tables
                ' keeps separate values.
                Return ew_Session(TblVar & "_" & FldVar & "_SessionValue")
            End Get
            Set(ByVal value As Object)
                ew_Session(TblVar & "_" & FldVar & "_SessionValue") = value
            End Set
        End Property

        ' Sort order kept in the session ("ASC", "DESC" or "")
        Public Property Sort() As String
            Get
                ' Convert.ToString turns a missing session entry (Nothing) into "", so an unsorted
                ' field reads as an empty string.
                Return Convert.ToString(ew_Session(TblVar & "_" & FldVar & "_Sort"))
            End Get
            Set(ByVal value As String)
                ew_Session(TblVar & "_" & FldVar & "_Sort") = value
            End Set
        End Property

        Public Function FldTagCaption(ByVal index As Integer) As String
            Return ""
        End Function

        Public ReadOnly Property ViewAttributes() As String
            Get
                Return Attr(ViewCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property EditAttributes() As String
            Get
                Return Attr(EditCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property CellAttributes() As String
            Get
                Return Attr(CellCustomAttributes)
            End Get
        End Property

        Private Shared Function Attr(ByVal custom As String) As String
            ' Non-empty custom text is trimmed and gets one leading space so it can follow a tag
            ' name directly; for example, "  style=x " becomes " style=x".
            If ew_Empty(custom) Then Return ""
            Return " " & custom.Trim()
        End Function

        ' View value for lists
        Public ReadOnly Property ListViewValue() As String
            Get
                ' An empty view value becomes &nbsp; so the list cell still has content to render.
                If ew_Empty(ViewValue) Then Return "&nbsp;"
                Return Convert.ToString(ViewValue)
            End Get
        End Property

        ' Put the value (or the default when it is empty) into rs under the column name
        Public Sub SetDbValue(ByVal rs As OrderedDictionary, ByVal value As Object, ByVal [default] As Object, ByVal skip As Boolean)
            ' With skip set, rs gets no entry for this column, so Insert and Update built from rs
            ' leave that column out entirely.
            If skip Then Exit Sub
            ' The key is the column name (FldName), not the form name, because Insert and Update
            ' use rs keys directly as column names.
            rs(FldName) = If(ew_Empty(value), [default], value)
        End Sub

        Public Sub ResetAttrs()
            ' Only the four custom attribute strings are cleared; values, captions and FldErrMsg
            ' stay as they are.
            ViewCustomAttributes = ""
            EditCustomAttributes = ""
            CellCustomAttributes = ""
            LinkCustomAttributes = ""
        End Sub
    End Class

    ' Table base class
    Public Class cTable
        Public TableVar As String
        Public TableName As String
        Public TableCaption As String
        ''' <summary>
        ''' Fields keeps the order in which AddField was called, and that order decides column order
        ''' wherever Fields is enumerated. KeyFields is filled separately and is what KeyFilter and
        ''' Insert use.
        ''' </summary>
        Public Fields As New List(Of cField)
        Public KeyFields As New List(Of cField)
        Public CurrentAction As String = ""
        Public CurrentMode As String = ""
        Public RowType As Integer
        Public RowAttrs As New OrderedDictionary()
        Public CssClass As String = ""
        Public CssStyle As String = ""
        Public EventCancelled As Boolean
        Public CancelMessage As String = ""
        Public CurrentFilter As String = ""
        Public Export As String = ""
        Public ExportAll As Boolean
        Public UseTokenInUrl As Boolean
        Public SendEmail As Boolean
        Protected SqlSelect As String
        Protected SqlOrderBy As String = ""

        Public Sub New(ByVal tableVar As String, ByVal caption As String)
            Me.TableVar = tableVar
            ' TableName starts equal to tableVar and feeds Insert, Update and Delete. SqlSelect is
            ' built once here from tableVar, so changing TableName later does not change SQL.
            TableName = tableVar
            TableCaption = caption
            SqlSelect = "SELECT * FROM [dbo].[" & tableVar & "]"
        End Sub

        Protected Function AddField(ByVal fldName As String, ByVal caption As String, Optional ByVal fldVar As String = Nothing) As cField
            ' The new field carries this table's TableVar, which prefixes its session keys.
            Dim fld As New cField(TableVar, fldName, caption, fldVar)
            Fields.Add(fld)
            Return fld
        End Function

        ' Session-kept table settings
        Protected Property SessionSetting(ByVal name As String) As Object
            Get
                ' Keys are TableVar & "_" & name, for example "FlightCompany_Start", so each table
                ' keeps its own settings in the one session.
                Return ew_Session(TableVar & "_" & name)
            End Get
            Set(ByVal value As Object)
                ew_Session(TableVar & "_" & name) = value
            End Set
        End Property

        Public Property CurrentMasterTable() As String
            Get
                Return Convert.ToString(SessionSetting("MasterTable"))
            End Get
            Set(ByVal value As String)
                SessionSetting("MasterTable") = value
            End Set
        End Property

        Public Property CurrentDetailTable() As String
            Get
                Return Convert.ToString(SessionSetting("DetailTable"))
            End Get
            Set(ByVal value As String)
                SessionSetting("DetailTable") = value
            End Set
        End Property

        Public Property StartRecordNumber() As Integer
            Get
                Return ew_ConvertToInt(SessionSetting("Start"))
            End Get
            Set(ByVal value As Integer)
                SessionSetting("Start") = value
            End Set
        End Property

        ' Return URL
        Public Property ReturnUrl() As String
            Get
                ' Falls back to the table's list page when nothing is stored; for example,
                ' TableVar "FlightCompany" gives "FlightCompanylist.aspx".
                If ew_NotEmpty(SessionSetting("ReturnUrl")) Then Return Convert.ToString(SessionSetting("ReturnUrl"))
                Return TableVar & "list.aspx"
            End Get
            Set(ByVal value As String)
                SessionSetting("ReturnUrl") = value
            End Set
        End Property

        Public ReadOnly Property RowAttributes() As String
            Get
                ' Works on a copy, so merging CssClass and CssStyle never changes RowAttrs itself,
                ' and calling this twice gives the same text.
                Dim attrs As New OrderedDictionary()
                For Each key As Object In RowAttrs.Keys
                    attrs(key) = RowAttrs(key)
                Next
                ' CssClass is appended through ew_AppendClass to any class already in RowAttrs,
                ' while CssStyle replaces any style entry outright.
                If ew_NotEmpty(CssClass) Then attrs("class") = ew_AppendClass(Convert.ToString(attrs("class")), CssClass)
                If ew_NotEmpty(CssStyle) Then attrs("style") = CssStyle
                Dim s As String = ""
                For Each key As Object In attrs.Keys
                    ' Attributes with empty values are dropped. The rest are HTML-encoded, quoted
                    ' and each preceded by a space; for example, RowAttrs("id") = "r1" gives
                    ' id="r1".
                    If ew_NotEmpty(attrs(key)) Then s &= " " & key & "=""" & ew_HtmlEncode(attrs(key)) & """"
                Next
                Return s
            End Get
        End Property

        Public Sub ResetAttrs()
            CssClass = ""
            CssStyle = ""
            RowAttrs.Clear()
            For Each fld As cField In Fields
                fld.ResetAttrs()
            Next
        End Sub

        ' Filter on the key fields (integer keys only; no match when a key is not an integer)
        Public ReadOnly Property KeyFilter() As String
            Get
                Dim sFilter As String = ""
                For Each fld As cField In KeyFields
                    If sFilter <> "" Then sFilter &= " AND "
                    ' Any key that ew_CheckInteger rejects, or that is empty, turns the whole
                    ' filter into "0=1", which matches no row, so Update and Delete then touch
                    ' nothing.
                    If Not ew_CheckInteger(Convert.ToString(fld.CurrentValue)) OrElse ew_Empty(fld.CurrentValue) Then Return "0=1"
                    ' The value is trimmed and written as a literal number; for example, keys A =
                    ' "12" and B = "3" give "[A] = 12 AND [B] = 3".
                    sFilter &= "[" & fld.FldName & "] = " & Convert.ToInt64(Convert.ToString(fld.CurrentValue).Trim())
                Next
                Return sFilter
            End Get
        End Property

        ' SELECT with CurrentFilter applied
        Public ReadOnly Property SQL() As String
            Get
                Dim sSql As String = SqlSelect
                ' CurrentFilter is appended as SQL text, not as parameters, and WHERE comes before
                ' ORDER BY; for example, filter "[A] = 1" on table T gives SELECT * FROM [dbo].[T]
                ' WHERE [A] = 1.
                If ew_NotEmpty(CurrentFilter) Then sSql &= " WHERE " & CurrentFilter
                If ew_NotEmpty(SqlOrderBy) Then sSql &= " ORDER BY " & SqlOrderBy
                Return sSql
            End Get
        End Property

        ' Insert a row; the new key goes into the key field
        Public Function Insert(ByVal rs As OrderedDictionary) As Integer
            Dim cols As New List(Of String)
            For Each key As Object In rs.Keys
                ' The column list follows rs key order, and GetCommand numbers the parameter
                ' values in the same order, so the first column pairs with @p0, the second with
                ' @p1, and so on.
                cols.Add("[" & key & "]")
            Next
            ' SCOPE_IDENTITY() returns the identity generated in this INSERT's scope, and
            ' ExecuteScalar reads it back in the same command.
            Dim sSql As String = "INSERT INTO [dbo].[" & TableName & "] (" & String.Join(", ", cols) & ") VALUES (" & Params(rs.Count) & "); SELECT SCOPE_IDENTITY()"
            Dim id As Object = Conn.ExecuteScalar(sSql, rs)
            ' Only a table with exactly one key field gets its key set, and a NULL identity leaves
            ' the key field unchanged. The function returns 1 once ExecuteScalar completes.
            If KeyFields.Count = 1 AndAlso Not IsDBNull(id) Then KeyFields(0).CurrentValue = Convert.ToInt32(id)
            Return 1
        End Function

        ' Update the row of the current key; returns the rows affected
        Public Function Update(ByVal rs As OrderedDictionary) As Integer
            Dim sets As New List(Of String)
            Dim i As Integer = 0
            For Each key As Object In rs.Keys
                ' Each column pairs with @p<i> in rs order, matching GetCommand's numbering. The
                ' WHERE part uses KeyFilter's literal numbers, so it needs no extra parameters.
                sets.Add("[" & key & "] = @p" & i)
                i += 1
            Next
            Return Conn.Execute("UPDATE [dbo].[" & TableName & "] SET " & String.Join(", ", sets) & " WHERE " & KeyFilter, rs)
        End Function

        ' Delete the row of the current key; returns the rows affected
        Public Function Delete() As Integer
            ' An empty dictionary gives a command with no parameters, since the key values are
            ' literal numbers in KeyFilter.
            Return Conn.Execute("DELETE FROM [dbo].[" & TableName & "] WHERE " & KeyFilter, New OrderedDictionary())
        End Function

        Private Shared Function Params(ByVal count As Integer) As String
            Dim names As New List(Of String)
            For i As Integer = 0 To count - 1
                ' A count of 3 gives "@p0, @p1, @p2".
                names.Add("@p" & i)
            Next
            Return String.Join(", ", names)
        End Function

        ' Row events (hooks)
        Public Overridable Sub Row_Selecting(ByRef filter As String)
        End Sub

        ''' <summary>
        ''' The base hooks do nothing; Row_Selecting takes its filter ByRef so an override can
        ''' replace it.
        ''' </summary>
        Public Overridable Sub Row_Selected(ByVal rs As OrderedDictionary)
        End Sub

        Public Overridable Sub Row_Rendering()
        End Sub

        Public Overridable Sub Row_Rendered()
        End Sub

        ''' <summary>
        ''' The base version returns True, so it raises no objection to any update.
        ''' </summary>
        Public Overridable Function Row_Updating(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Overridable Sub Row_Updated(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub

        ' Field titles (none set)
        Public Sub SetupFieldTitles()
        End Sub

        Public Sub Dispose()
        End Sub
    End Class

    ' Connection
    Public Class cConnection
        Implements IDisposable

        ''' <summary>
        ''' Trans, when set, is attached to every command GetCommand builds on Conn.
        ''' </summary>
        Public Conn As SqlConnection
        Public Trans As SqlTransaction
        ' Temp readers run on a connection of their own, so a lookup can run while a reader is open
        Private m_TempConn As SqlConnection
        Private m_TempDataReader As SqlDataReader

        Public Shared ReadOnly Property ConnectionString() As String
            Get
                ' Reads the "Travel_System_Centralized" entry from the web configuration; if that
                ' entry is missing, the indexer returns Nothing and reading .ConnectionString
                ' throws.
                Return System.Web.Configuration.WebConfigurationManager.ConnectionStrings("Travel_System_Centralized").ConnectionString
            End Get
        End Property

        Public Sub New()
            Conn = New SqlConnection(ConnectionString)
            ' The main connection is opened as soon as the object is created and stays open until
            ' Dispose.
            Conn.Open()
        End Sub

        Private Function GetCommand(ByVal sql As String, ByVal values As OrderedDictionary) As SqlCommand
            ' Reopens Conn if it is not open, so every command runs on an open connection.
            If Conn.State <> ConnectionState.Open Then Conn.Open()
            Dim cmd As New SqlCommand(sql, Conn, Trans)
            If values IsNot Nothing Then
                Dim i As Integer = 0
                For Each value As Object In values.Values
                    ' Parameters are named @p0, @p1 ... in the dictionary's insertion order, and
                    ' its keys are ignored. Nothing is sent as DBNull.Value so that the parameter
                    ' still counts as supplied.
                    cmd.Parameters.AddWithValue("@p" & i, If(value, DBNull.Value))
                    i += 1
                Next
            End If
            Return cmd
        End Function

        ' Reader that the caller closes
        Public Function GetDataReader(ByVal sql As String, Optional ByVal values As OrderedDictionary = Nothing) As SqlDataReader
            Dim cmd As SqlCommand = GetCommand(sql, values)
            ' Inside a transaction the reader stays on Conn, because a command on that connection
            ' has to carry its pending transaction.
            If Trans IsNot Nothing Then Return cmd.ExecuteReader()
            ' Outside a transaction the reader gets a connection of its own, closed with it, so the
            ' main connection can begin a transaction while the reader is open (EditRow)
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.Connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ' Reader closed by CloseTempDataReader
        Public Function GetTempDataReader(ByVal sql As String) As SqlDataReader
            ' A connection holds one open reader at a time, so any earlier temp reader is closed
            ' first. Callers must finish with a temp reader before asking for another.
            CloseTempDataReader()
            ' The temp connection is opened once and reused for later temp readers until Dispose.
            If m_TempConn Is Nothing Then
                m_TempConn = New SqlConnection(ConnectionString)
                m_TempConn.Open()
            End If
            ' No parameters and no transaction: the SQL text runs as given on the temp connection.
            m_TempDataReader = New SqlCommand(sql, m_TempConn).ExecuteReader()
            Return m_TempDataReader
        End Function

        Public Sub CloseTempDataReader()
            If m_TempDataReader IsNot Nothing Then m_TempDataReader.Close()
            m_TempDataReader = Nothing
        End Sub

        ' Current row as column name/value pairs
        Public Function GetRow(ByVal dr As DbDataReader) As OrderedDictionary
            Dim row As New OrderedDictionary()
            For i As Integer = 0 To dr.FieldCount - 1
                ' Keys are column names; when two columns share a name, the later value overwrites
                ' the earlier one under the same key.
                row(dr.GetName(i)) = dr.GetValue(i)
            Next
            Return row
        End Function

        ' Read to the end on the main connection (nothing stays open there, so no connection of its own)
        Public Function GetRows(ByVal sql As String) As ArrayList
            Dim rows As New ArrayList()
            ' Runs on Conn, with Trans when one is open. Using closes the reader before returning,
            ' so Conn is free for the next command.
            Using dr As SqlDataReader = GetCommand(sql, Nothing).ExecuteReader()
                While dr.Read()
                    rows.Add(GetRow(dr))
                End While
            End Using
            Return rows
        End Function

        ' Run SQL whose values are @p0, @p1 ... taken in order from values
        Public Function Execute(ByVal sql As String, ByVal values As OrderedDictionary) As Integer
            ' Returns the number of rows affected as reported by ExecuteNonQuery.
            Return GetCommand(sql, values).ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar(ByVal sql As String, ByVal values As OrderedDictionary) As Object
            Return GetCommand(sql, values).ExecuteScalar()
        End Function

        Public Sub BeginTrans()
            If Conn.State <> ConnectionState.Open Then Conn.Open()
            ' Every later GetCommand and GetDataReader picks up Trans until CommitTrans or
            ' RollbackTrans clears it.
            Trans = Conn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            If Trans IsNot Nothing Then Trans.Commit()
            ' Clearing Trans after the commit lets later commands run without a transaction. When
            ' no transaction is open, CommitTrans and RollbackTrans only clear it.
            Trans = Nothing
        End Sub

        Public Sub RollbackTrans()
            If Trans IsNot Nothing Then Trans.Rollback()
            Trans = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The temp reader is closed before its connection is disposed, and Conn is closed
            ' last.
            CloseTempDataReader()
            If m_TempConn IsNot Nothing Then m_TempConn.Dispose()
            m_TempConn = Nothing
            Conn.Close()
        End Sub
    End Class

    ' Posted form values; with Index n, "x_Name" reads "x<n>_Name"
    Public Class cFormObj
        Public Index As Integer
        Private m_Values As NameValueCollection

        Public Sub New()
            ' Values stored in the session under EW_FORM_VALUES take the place of the posted form;
            ' Request.Form is read only when none are stored.
            m_Values = ew_Session("EW_FORM_VALUES")
            If m_Values Is Nothing Then m_Values = HttpContext.Current.Request.Form
        End Sub

        Private Function FormName(ByVal name As String) As String
            ' Index 0 uses names as given; otherwise the index goes before the first underscore,
            ' so Index 2 turns "x_Name" into "x2_Name". With Index set, a name with no underscore
            ' makes IndexOf return -1, and Substring then throws.
            If Index = 0 Then Return name
            Dim p As Integer = name.IndexOf("_"c)
            Return name.Substring(0, p) & Index & name.Substring(p)
        End Function

        Public Function GetValue(ByVal name As String) As Object
            Return m_Values(FormName(name))
        End Function

        Public Function HasValue(ByVal name As String) As Boolean
            ' A NameValueCollection gives Nothing for an absent name, so a posted empty string
            ' still counts as present.
            Return m_Values(FormName(name)) IsNot Nothing
        End Function
    End Class

    ' Pager with first, previous, next and last buttons
    Public Class cPrevNextPager
        Public Class cPagerButton
            Public Enabled As Boolean
            Public Start As Integer
        End Class

        Public FirstButton As New cPagerButton()
        Public PrevButton As New cPagerButton()
        Public NextButton As New cPagerButton()
        Public LastButton As New cPagerButton()
        Public RecordCount, CurrentPage, PageCount, FromIndex, ToIndex As Integer

        Public Sub New(ByVal StartRec As Integer, ByVal DisplayRecs As Integer, ByVal TotalRecs As Integer)
            RecordCount = TotalRecs
            ' A page size of zero or less means one page holding every record, with a size of at
            ' least 1 so the divisions below never divide by zero.
            If DisplayRecs <= 0 Then DisplayRecs = Math.Max(TotalRecs, 1)
            FirstButton.Start = 1
            FirstButton.Enabled = StartRec > 1
            PrevButton.Start = Math.Max(StartRec - DisplayRecs, 1)
            PrevButton.Enabled = StartRec > 1
            NextButton.Start = StartRec + DisplayRecs
            NextButton.Enabled = NextButton.Start <= TotalRecs
            ' For example, StartRec 21, DisplayRecs 10 and TotalRecs 45 give Prev 11, Next 31
            ' (enabled), Last (44 \ 10) * 10 + 1 = 41, CurrentPage 3, PageCount 5, FromIndex 21
            ' and ToIndex 30.
            LastButton.Start = ((Math.Max(TotalRecs, 1) - 1) \ DisplayRecs) * DisplayRecs + 1
            ' Last is enabled exactly when Next is, that is, when records exist past the current
            ' page.
            LastButton.Enabled = NextButton.Enabled
            CurrentPage = (StartRec - 1) \ DisplayRecs + 1
            PageCount = (Math.Max(TotalRecs, 1) - 1) \ DisplayRecs + 1
            FromIndex = StartRec
            ' With TotalRecs 0, ToIndex is 0, below FromIndex, while PageCount and
            ' LastButton.Start are both 1 because of Math.Max.
            ToIndex = Math.Min(StartRec + DisplayRecs - 1, TotalRecs)
        End Sub
    End Class

    ' List options (cells left or right of each row) and export options
    Public Class cListOptions
        Public Class cListOption
            Public Name As String
            Public Header As String = ""
            Public Body As String = ""
            Public Visible As Boolean = True
        End Class

        Public Items As New List(Of cListOption)
        Public OnLeft As Boolean

        Public Function Add(ByVal name As String) As cListOption
            Dim item As New cListOption()
            item.Name = name
            Items.Add(item)
            Return item
        End Function

        ' part "header" or "body"; pos "left" or "right" writes table cells, no pos writes the bodies inline
        Public Sub Render(ByVal part As String, Optional ByVal pos As String = "")
            ' With a position given, options render only on their own side: OnLeft True renders
            ' for "left" and skips "right", and OnLeft False does the reverse. An empty pos
            ' renders whatever OnLeft is.
            If pos <> "" AndAlso (pos = "left") <> OnLeft Then Exit Sub
            For Each item As cListOption In Items
                If Not item.Visible Then Continue For
                ' Any part other than "header" renders the Body text.
                Dim content As String = If(part = "header", item.Header, item.Body)
                If pos = "" Then
                    ' Inline mode writes two non-breaking spaces after each item, the last one
                    ' included.
                    ew_Write(content & "&nbsp;&nbsp;")
                Else
                    ew_Write("<td style=""white-space: nowrap;"">" & content & "</td>")
                End If
            Next
        End Sub
    End Class

    ' Phrases from App_Data/english.txt (one "Id=Text" a line)
    Public Class cLanguage
        Private Shared m_Phrases As Dictionary(Of String, String)

        Public Sub New(ByVal page As AspNetMakerPage)
            ' The phrase table is Shared, so only the first construction reads the file; later
            ' instances reuse the table.
            If m_Phrases IsNot Nothing Then Exit Sub
            Dim phrases As New Dictionary(Of String, String)
            For Each line As String In File.ReadAllLines(HttpContext.Current.Server.MapPath("~/App_Data/english.txt"))
                Dim p As Integer = line.IndexOf("="c)
                ' Each line is split at its first "=", so the text may itself contain "=". Lines
                ' with no "=", or starting with one, are skipped, and a repeated id keeps the last
                ' text.
                If p > 0 Then phrases(line.Substring(0, p).Trim()) = line.Substring(p + 1).Trim()
            Next
            m_Phrases = phrases
        End Sub

        Public Function Phrase(ByVal id As String) As String
            Dim s As String = Nothing
            ' m_Phrases stays Nothing until a cLanguage has been constructed, so one must exist
            ' before Phrase is called.
            If m_Phrases.TryGetValue(id, s) Then Return s
            ' An unknown id falls back to the id itself, so a missing phrase shows its key.
            Return id
        End Function
    End Class

End Class
