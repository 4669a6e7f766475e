' Stand-in for SQL Server for this project. No SQL Server can be had here, so this small
' TDS 7.4 server takes what the program's System.Data.SqlClient (Mono's managed one) sends
' and hands the SQL to SQLite through Microsoft.Data.Sqlite. Every answer comes from SQLite.
'
' Start:  dotnet run --project stubs/SqlServer -- <port> <sqlite-file> [schema.sql] [more .sql files...]
'   It listens on 127.0.0.1:<port>. When <sqlite-file> does not exist yet, it is made and the
'   .sql files run in order (split on GO lines). "listening on 127.0.0.1:<port>" is printed once
'   it takes connections.
'
' Each connection opens an empty in-memory main database and attaches the file AS dbo, so
' unqualified names, dbo.T, [dbo].[T] and dbo.T.Col all name the file's tables.

Module Program
    Public DbFile As String

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer <port> <sqlite-file> [schema.sql] [more .sql files...]")
            Return 2
        End If
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Dim port = Integer.Parse(args(0))
        DbFile = Path.GetFullPath(args(1))
        If Not File.Exists(DbFile) Then
            Try
                Using cn = OpenDb()
                    Exec(cn, "PRAGMA dbo.journal_mode=WAL")
                    Exec(cn, "BEGIN")
                    For Each f In args.Skip(2)
                        For Each batch In Regex.Split(File.ReadAllText(f), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                            For Each stmt In SqlText.Statements(batch)
                                Exec(cn, stmt)
                            Next
                        Next
                    Next
                    Exec(cn, "COMMIT")
                End Using
            Catch ex As Exception
                File.Delete(DbFile)
                Console.Error.WriteLine("setting up " & DbFile & " failed: " & ex.Message)
                Return 1
            End Try
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New TdsSession(client)
            Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    ' A connection of its own: empty in-memory main, the file attached as dbo.
    Function OpenDb() As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=:memory:;Pooling=False")
        cn.Open()
        Using cmd = cn.CreateCommand()
            cmd.CommandText = "ATTACH DATABASE @f AS dbo"
            cmd.Parameters.AddWithValue("@f", DbFile)
            cmd.ExecuteNonQuery()
        End Using
        Return cn
    End Function

    Sub Exec(cn As SqliteConnection, sql As String)
        Using cmd = cn.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Module

' Splits a batch into statements at ";" outside literals, quoted names and comments, and
' rewrites in the code parts only what SQLite lacks: N'...' literals, SCOPE_IDENTITY() and
' @@IDENTITY, int IDENTITY(1,1) PRIMARY KEY; SET <option> ON|OFF statements are dropped.
Module SqlText
    Function Statements(sql As String) As List(Of String)
        Dim list As New List(Of String), cur As New StringBuilder, code As New StringBuilder
        Dim flush = Sub()
                        cur.Append(Rewrite(code.ToString())) : code.Clear()
                    End Sub
        Dim i = 0
        While i < sql.Length
            Dim c = sql(i)
            If c = "'"c OrElse c = "["c OrElse c = """"c OrElse (c = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c) Then
                ' N'...' is a Unicode literal in T-SQL; SQLite text is Unicode anyway
                If c = "'"c AndAlso code.Length > 0 AndAlso Char.ToUpperInvariant(code(code.Length - 1)) = "N"c AndAlso
                   (code.Length = 1 OrElse Not (Char.IsLetterOrDigit(code(code.Length - 2)) OrElse code(code.Length - 2) = "_"c)) Then code.Length -= 1
                flush()
                Dim close = If(c = "["c, "]"c, If(c = "-"c, ChrW(10), c))
                Dim j = sql.IndexOf(close, i + 1)
                While j >= 0 AndAlso c <> "-"c AndAlso j + 1 < sql.Length AndAlso sql(j + 1) = close
                    j = sql.IndexOf(close, j + 2)
                End While
                If j < 0 Then j = sql.Length - 1
                cur.Append(sql, i, j - i + 1)
                i = j + 1
            ElseIf c = ";"c Then
                flush() : Add(list, cur) : i += 1
            Else
                code.Append(c) : i += 1
            End If
        End While
        flush() : Add(list, cur)
        Return list
    End Function

    Private Sub Add(list As List(Of String), cur As StringBuilder)
        Dim s = cur.ToString().Trim()
        cur.Clear()
        ' SET NOCOUNT ON and the like: session options SQLite has no use for
        If s <> "" AndAlso Not Regex.IsMatch(s, "^SET\s+\w+\s+(ON|OFF)$", RegexOptions.IgnoreCase) Then list.Add(s)
    End Sub

    Private Function Rewrite(code As String) As String
        code = Regex.Replace(code, "\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "last_insert_rowid()", RegexOptions.IgnoreCase)
        Return Regex.Replace(code, "\b(big)?int\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY\b",
                             "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
    End Function
End Module
