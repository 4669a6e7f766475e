' Stand-in for SQL Server for this project: the TDS side of one client connection (packets,
' PRELOGIN, LOGIN7, SQL batches, RPC sp_executesql, transaction requests, results, errors).

Class TdsSession
    ' SQL_Latin1_General_CP1_CI_AS: LCID 0x409, sort id 52 (code page 1252)
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly client As TcpClient
    Private net As NetworkStream
    Private db As SqliteConnection
    Private packetSize As Integer = 4096
    Private tranId As Long, inTran As Boolean

    Sub New(c As TcpClient)
        client = c
    End Sub

    Sub Run()
        Try
            net = client.GetStream()
            Do
                Dim type As Integer, reset As Boolean
                Dim msg = ReadMessage(type, reset)
                ' SQL Server's reset also clears session state such as SET options and temp
                ' tables; here it only rolls back an open transaction.
                If reset AndAlso inTran Then EndTran(False) ' a pooled connection handed out again
                Dim w As New TdsWriter
                Select Case type
                    Case 18 : PreLogin(w)
                    Case 16 : Login(msg, w)
                    Case 1 : Execute(Encoding.Unicode.GetString(msg, Headers(msg), msg.Length - Headers(msg)), Nothing, w, False)
                    Case 3 : Rpc(msg, w)
                    Case 14 : Transaction(msg, w)
                    Case 6 : w.Done(&HFD, &H20, 0, 0) ' attention: everything was answered already
                    Case Else : Fail(w, &HFD, 0, New NotSupportedException("TDS message type " & type & " is not served"))
                End Select
                Send(w)
            Loop
        Catch ex As IOException ' the client went away
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            db?.Dispose()
            client.Dispose()
        End Try
    End Sub

    ' One message: packets up to the one whose status has EOM (1). Status 8 asks for a reset.
    ' (A closed connection ends it with an EndOfStreamException.)
    Private Function ReadMessage(ByRef type As Integer, ByRef reset As Boolean) As Byte()
        Dim ms As New MemoryStream, hdr(7) As Byte
        Do
            net.ReadExactly(hdr)
            If ms.Length = 0 Then type = hdr(0) : reset = (hdr(1) And &H18) = &H8
            Dim body(hdr(2) * 256 + hdr(3) - 9) As Byte
            net.ReadExactly(body)
            ms.Write(body, 0, body.Length)
            If (hdr(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    ' The answer as type 4 (tabular result) packets of the agreed size, EOM on the last.
    Private Sub Send(w As TdsWriter)
        Dim data = w.ToArray(), pos = 0, id = 1
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim pkt(n + 7) As Byte
            pkt(0) = 4 : pkt(1) = If(pos + n >= data.Length, 1, 0)
            pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And 255) : pkt(5) = 51 : pkt(6) = CByte(id And 255)
            Array.Copy(data, pos, pkt, 8, n)
            net.Write(pkt, 0, pkt.Length)
            pos += n : id += 1
        Loop While pos < data.Length
    End Sub

    ' Length of the ALL_HEADERS block that opens batch, RPC and transaction requests.
    Private Shared Function Headers(msg As Byte()) As Integer
        Dim n = If(msg.Length < 4, 0, BitConverter.ToInt32(msg, 0))
        Return If(n >= 4 AndAlso n <= msg.Length, n, 0)
    End Function

    Private Sub PreLogin(w As TdsWriter)
        ' VERSION 15.0.2000, ENCRYPTION 2 (not supported), INSTOPT 0, THREADID (empty), MARS 0
        Dim opts = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim off = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            w.U8(i) : w.U8(off >> 8) : w.U8(off) : w.U8(0) : w.U8(opts(i).Length)
            off += opts(i).Length
        Next
        w.U8(&HFF)
        For Each o In opts : w.Bytes(o) : Next
    End Sub

    ' LOGIN7: any user and password; the database name is only echoed. FeatureExt goes unanswered.
    Private Sub Login(msg As Byte(), w As TdsWriter)
        Dim ask = BitConverter.ToInt32(msg, 8)
        Dim dbName = Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, 68), BitConverter.ToUInt16(msg, 70) * 2)
        db = OpenDb()
        ' SQL Server refuses a login to a database that does not exist; here any name is accepted
        ' and echoed, and all connections share the one attached file.
        w.Env(1, If(dbName = "", "master", dbName), "master")
        w.U8(&HE3) : Dim p = w.Mark() : w.U8(7) : w.U8(5) : w.Bytes(Collation) : w.U8(0) : w.Patch(p)
        packetSize = If(ask >= 512 AndAlso ask <= 32767, ask, 4096)
        w.Env(4, packetSize.ToString(Inv), "4096")
        w.U8(&HAD) : p = w.Mark() : w.U8(1) : w.Bytes({&H74, 0, 0, 4}) : w.BStr("SQL Server stand-in") : w.Bytes({15, 0, 7, 208}) : w.Patch(p)
        w.Done(&HFD, 0, 0, 0)
    End Sub

    ' Runs each statement of a batch in order: its result set or row count, DONE (batch) or
    ' DONEINPROC (RPC) each. The first error ends the batch. Returns False on error.
    Private Function Execute(sql As String, prms As List(Of KeyValuePair(Of String, Object)), w As TdsWriter, inProc As Boolean) As Boolean
        Dim tok = If(inProc, &HFF, &HFD)
        Dim stmts = SqlText.Statements(sql)
        If stmts.Count = 0 AndAlso Not inProc Then w.Done(tok, 0, 0, 0)
        For i = 0 To stmts.Count - 1
            Dim more = If(inProc OrElse i < stmts.Count - 1, 1, 0)
            Dim part As New TdsWriter
            Try
                Using cmd = db.CreateCommand()
                    cmd.CommandText = stmts(i)
                    If prms IsNot Nothing Then
                        For Each p In prms : cmd.Parameters.AddWithValue(p.Key, p.Value) : Next
                    End If
                    Using r = cmd.ExecuteReader()
                        If r.FieldCount > 0 Then
                            Dim n = WriteRows(r, part)
                            part.Done(tok, &H10 Or more, &HC1, n)
                        ElseIf Regex.IsMatch(stmts(i), "^(INSERT|UPDATE|DELETE|REPLACE)\b", RegexOptions.IgnoreCase) Then
                            part.Done(tok, &H10 Or more, &HC3, r.RecordsAffected)
                        Else
                            part.Done(tok, more, 0, 0)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' Unlike SQL Server, where many errors such as a constraint violation end only
                ' their statement, any error here drops the remaining statements.
                Fail(w, tok, If(inProc, 1, 0), ex)
                Return False
            End Try
            part.WriteTo(w)
        Next
        Return True
    End Function

    ' COLMETADATA and ROW tokens for one result set; returns the row count. The declared
    ' column type picks the TDS type; expressions go by the values they hold.
    Private Function WriteRows(r As SqliteDataReader, w As TdsWriter) As Integer
        Dim n = r.FieldCount, decl(n - 1) As String, kinds(n - 1) As String, long4000(n - 1) As Boolean
        For i = 0 To n - 1 : decl(i) = r.GetDataTypeName(i).ToLowerInvariant() : Next
        Dim rows As New List(Of Object())
        While r.Read()
            Dim v(n - 1) As Object
            r.GetValues(v)
            rows.Add(v)
        End While
        w.U8(&H81) : w.U16(n)
        For i = 0 To n - 1
            Dim c = i
            Dim vals = rows.Select(Function(x) x(c)).Where(Function(x) Not IsDBNull(x)).ToList()
            kinds(i) = Kind(decl(i), vals)
            long4000(i) = vals.Any(Function(x) Convert.ToString(x, Inv).Length > 4000)
            ' Every column is flagged nullable whatever its declaration, where SQL Server sends
            ' each column's real nullability.
            w.I32(0) : w.U16(1) ' user type, flags (nullable)
            Select Case kinds(i)
                Case "int" : w.U8(&H26) : w.U8(4)
                Case "bigint" : w.U8(&H26) : w.U8(8)
                Case "bit" : w.U8(&H68) : w.U8(1)
                Case "float" : w.U8(&H6D) : w.U8(8)
                Case "datetime" : w.U8(&H6F) : w.U8(8)
                Case Else : w.U8(&HE7) : w.U16(If(long4000(i), &HFFFF, 8000)) : w.Bytes(Collation)
            End Select
            Dim name = r.GetName(i)
            w.BStr(If(name.Length > 128, name.Substring(0, 128), name))
        Next
        For Each row In rows
            w.U8(&HD1)
            For i = 0 To n - 1
                Dim v = row(i)
                If IsDBNull(v) Then
                    If kinds(i) <> "nvarchar" Then
                        w.U8(0)
                    ElseIf long4000(i) Then
                        w.I64(-1)
                    Else
                        w.U16(&HFFFF)
                    End If
                    Continue For
                End If
                Select Case kinds(i)
                    Case "int" : w.U8(4) : w.I32(Convert.ToInt32(v, Inv))
                    Case "bigint" : w.U8(8) : w.I64(Convert.ToInt64(v, Inv))
                    Case "bit" : w.U8(1) : w.U8(If(Convert.ToDouble(v, Inv) <> 0, 1, 0))
                    Case "float" : w.U8(8) : w.Bytes(BitConverter.GetBytes(Convert.ToDouble(v, Inv)))
                    Case "datetime"
                        Dim d = DateTime.Parse(Convert.ToString(v, Inv), Inv)
                        Dim days = (d.Date - New DateTime(1900, 1, 1)).Days
                        Dim t = CLng(Math.Round(d.TimeOfDay.Ticks * 3 / 100000.0)) ' 1/300 s
                        If t >= 25920000 Then days += 1 : t = 0
                        w.U8(8) : w.I32(days) : w.I32(t)
                    Case Else
                        Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v, Inv))
                        If Not long4000(i) Then
                            w.U16(b.Length) : w.Bytes(b)
                        Else
                            w.I64(b.Length)
                            If b.Length > 0 Then w.I32(b.Length) : w.Bytes(b)
                            w.I32(0)
                        End If
                End Select
            Next
        Next
        Return rows.Count
    End Function

    Private Shared Function Kind(t As String, vals As List(Of Object)) As String
        If Not {"integer", "real", "text", "blob", ""}.Contains(t) Then
            ' decimal and numeric columns fall to float, so the client reads Double where SQL
            ' Server would send decimal and SqlClient would give Decimal.
            For Each m In {"bigint", "bit", "int", "date:datetime", "time:datetime", "char:nvarchar", "text:nvarchar", "real:float", "floa:float", "doub:float", "dec:float", "num:float"}
                If t.Contains(m.Split(":"c)(0)) Then Return m.Split(":"c).Last()
            Next
        End If
        ' an expression or a plain SQLite type: go by the values
        If vals.Any(Function(x) Not (TypeOf x Is Long OrElse TypeOf x Is Double)) Then Return "nvarchar"
        If vals.Any(Function(x) TypeOf x Is Double) Then Return "float"
        If vals.Any(Function(x) CLng(x) > Integer.MaxValue OrElse CLng(x) < Integer.MinValue) Then Return "bigint"
        Return If(vals.Count > 0 OrElse t = "integer", "int", "nvarchar")
    End Function

    ' RPC: sp_executesql (by ProcID 10 or by name) with @stmt, @params and the values.
    Private Sub Rpc(msg As Byte(), w As TdsWriter)
        Dim ok As Boolean
        Try
            Dim rd As New TdsReader(msg, Headers(msg))
            Dim len = rd.U16()
            Dim proc = If(len = &HFFFF, If(rd.U16() = 10, "sp_executesql", "ProcID"), rd.Str(len))
            rd.U16() ' option flags
            Dim vals As New List(Of KeyValuePair(Of String, Object))
            While rd.Pos < msg.Length
                Dim name = rd.Str(rd.U8())
                ' Status flags are skipped, so output parameters are bound as inputs and never
                ' returned; SQL Server answers them with RETURNVALUE tokens.
                rd.U8() ' status flags
                vals.Add(New KeyValuePair(Of String, Object)(name, rd.Value()))
            End While
            If Not proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException("only sp_executesql is served, not " & proc)
            ' The @params declarations (second value) are ignored; each value keeps its wire type
            ' instead of being converted to the declared type as SQL Server does.
            ok = Execute(CStr(vals(0).Value), vals.Skip(2).ToList(), w, True)
        Catch ex As Exception
            Fail(w, &HFF, 1, ex)
        End Try
        If ok Then w.U8(&H79) : w.I32(0) ' RETURNSTATUS
        w.Done(&HFE, If(ok, 0, 2), 0, 0)
    End Sub

    ' Transaction manager request: begin (5), commit (7), rollback (8), each with its ENVCHANGE.
    Private Sub Transaction(msg As Byte(), w As TdsWriter)
        Dim req = BitConverter.ToUInt16(msg, Headers(msg))
        Try
            Dim p As Long
            Select Case req
                Case 5
                    Exec(db, "BEGIN")
                    inTran = True : tranId += 1
                    w.U8(&HE3) : p = w.Mark() : w.U8(8) : w.U8(8) : w.I64(tranId) : w.U8(0) : w.Patch(p)
                Case 7, 8
                    EndTran(req = 7)
                    w.U8(&HE3) : p = w.Mark() : w.U8(If(req = 7, 9, 10)) : w.U8(0) : w.U8(8) : w.I64(tranId) : w.Patch(p)
                Case Else
                    Throw New NotSupportedException("transaction request " & req & " is not served")
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            Fail(w, &HFD, 0, ex)
        End Try
    End Sub

    Private Sub EndTran(commit As Boolean)
        If commit Then
            Exec(db, "COMMIT")
        Else
            Try
                Exec(db, "ROLLBACK")
            Catch ex As SqliteException ' SQLite may have ended it already
            End Try
        End If
        inTran = False
    End Sub

    ' ERROR token (class 16, SQLite's message) and a DONE with the error flag.
    Private Shared Sub Fail(w As TdsWriter, tok As Integer, more As Integer, ex As Exception)
        Dim msg = ex.Message
        w.U8(&HAA) : Dim p = w.Mark()
        ' The error number is SQLite's result code, or 50000 for other exceptions, and the class
        ' is always 16, not SQL Server's own numbers and severities.
        w.I32(If(TypeOf ex Is SqliteException, CType(ex, SqliteException).SqliteErrorCode, 50000))
        w.U8(1) : w.U8(16)
        w.U16(msg.Length) : w.UStr(msg)
        w.BStr("SqlServer") : w.BStr("") : w.I32(1)
        w.Patch(p)
        w.Done(tok, 2 Or more, 0, 0)
    End Sub
End Class

Class TdsWriter
    Inherits MemoryStream
    Sub U8(b As Integer)
        WriteByte(CByte(b And 255))
    End Sub
    Sub U16(v As Integer)
        U8(v) : U8(v >> 8)
    End Sub
    Sub I32(v As Long)
        U16(CInt(v And &HFFFF)) : U16(CInt((v >> 16) And &HFFFF))
    End Sub
    Sub I64(v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Sub Bytes(b As Byte())
        Write(b, 0, b.Length)
    End Sub
    Sub UStr(s As String)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Sub BStr(s As String)
        U8(s.Length) : UStr(s)
    End Sub
    ' A USHORT length to fill in by Patch once the token's body is written.
    Function Mark() As Long
        Mark = Position : U16(0)
    End Function
    Sub Patch(p As Long)
        Dim e = Position
        Position = p : U16(CInt(e - p - 2)) : Position = e
    End Sub
    Sub Done(tok As Integer, status As Integer, cmd As Integer, count As Long)
        U8(tok) : U16(status) : U16(cmd) : I64(count)
    End Sub
    Sub Env(type As Integer, newValue As String, oldValue As String)
        U8(&HE3) : Dim p = Mark() : U8(type) : BStr(newValue) : BStr(oldValue) : Patch(p)
    End Sub
End Class

' Reads RPC parameters: names, TYPE_INFO and values, bound to SQLite as Long, Double, String
' (dates as 'yyyy-MM-dd HH:mm:ss.fff', bit as 0/1) or DBNull.
Class TdsReader
    Private ReadOnly b As Byte()
    Public Pos As Integer
    Sub New(buf As Byte(), start As Integer)
        b = buf : Pos = start
    End Sub
    Function Take(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(b, Pos, r, 0, n) : Pos += n
        Return r
    End Function
    Function U8() As Integer
        Pos += 1 : Return b(Pos - 1)
    End Function
    Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(b, Pos - 2)
    End Function
    Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(b, Pos - 4)
    End Function
    Function Str(chars As Integer) As String
        Return Encoding.Unicode.GetString(Take(chars * 2))
    End Function

    Private Shared Function DateText(d As DateTime) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function

    Function Value() As Object
        Dim t = U8(), n As Integer, d As Byte()
        Select Case t
            Case &H26, &H68, &H6D, &H6F ' INTN, BITN, FLTN, DATETIMN
                U8() : n = U8()
                If n = 0 Then Return DBNull.Value
                d = Take(n)
                Select Case t
                    Case &H26 : Return If(n = 1, CLng(d(0)), If(n = 2, CLng(BitConverter.ToInt16(d, 0)), If(n = 4, CLng(BitConverter.ToInt32(d, 0)), BitConverter.ToInt64(d, 0))))
                    Case &H68 : Return If(d(0) <> 0, 1L, 0L)
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(d, 0)), BitConverter.ToDouble(d, 0))
                    Case Else : Return DateText(New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) * 10 / 3.0)))
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                U8() : U8()
                Dim scale = U8()
                n = U8()
                If n = 0 Then Return DBNull.Value
                Dim sign = If(U8() = 0, -1, 1)
                ' Decimal parameters become Double, losing digits past about 15 significant ones,
                ' whereas SQL Server keeps the exact value.
                Return sign * CDbl(New BigInteger(Take(n - 1).Concat({CByte(0)}).ToArray())) / Math.Pow(10, scale)
            Case &H28, &H2A ' DATE, DATETIME2
                Dim scale = If(t = &H28, 0, U8())
                n = U8()
                If n = 0 Then Return DBNull.Value
                d = Take(n)
                Dim tlen = n - 3, ticks = 0L
                For k = tlen - 1 To 0 Step -1 : ticks = ticks * 256 + d(k) : Next
                ticks *= CLng(Math.Pow(10, 7 - scale))
                ' DateText keeps milliseconds only, so datetime2 fractions finer than that are
                ' cut, where SQL Server keeps up to 100 ns.
                Return DateText(New DateTime(1, 1, 1).AddDays(d(tlen) + d(tlen + 1) * 256 + d(tlen + 2) * 65536).AddTicks(ticks))
            Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR, NCHAR, VARCHAR, CHAR
                Dim max = U16()
                Take(5) ' collation
                If max = &HFFFF Then
                    d = Plp()
                Else
                    n = U16()
                    d = If(n = &HFFFF, Nothing, Take(n))
                End If
            Case &H63, &H23 ' NTEXT, TEXT
                I32() : Take(5)
                n = I32()
                d = If(n = -1, Nothing, Take(n))
            Case Else
                Throw New NotSupportedException("parameter type 0x" & t.ToString("X2") & " is not served")
        End Select
        If d Is Nothing Then Return DBNull.Value
        If t = &HE7 OrElse t = &HEF OrElse t = &H63 Then Return Encoding.Unicode.GetString(d)
        ' char and varchar values are decoded as code page 1252 whatever collation came with them;
        ' SQL Server decodes by that collation.
        Return Encoding.GetEncoding(1252).GetString(d)
    End Function

    ' Partly length-prefixed value (the MAX types): total length, then chunks up to a zero one.
    Private Function Plp() As Byte()
        If BitConverter.ToUInt64(Take(8), 0) = UInt64.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I32()
            If n = 0 Then Return ms.ToArray()
            ms.Write(Take(n), 0, n)
        Loop
    End Function
End Class
