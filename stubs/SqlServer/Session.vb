' Stand-in for Microsoft SQL Server (speaking TDS, handing the SQL to SQLite): one client
' connection, with its own SQLite connection, its SET options and its transaction.

Partial Public Class Session
    Private ReadOnly client As TcpClient, net As NetworkStream, db As SqliteConnection
    Private packetSize As Integer = 4096, packetId As Byte, tranId As Long
    Private fmtOnly As Boolean, browse As Boolean, inTran As Boolean

    Public Sub New(c As TcpClient, dbPath As String)
        client = c : net = c.GetStream()
        db = New SqliteConnection("Data Source=" & dbPath & ";Default Timeout=30")
    End Sub

    Public Sub Run()
        Try
            db.Open()
            Exec("PRAGMA busy_timeout = 30000")
            RegisterFunctions()
            Do
                Dim type, status As Byte
                Dim data = ReadMessage(type, status)
                If data Is Nothing Then Exit Do
                ' Status bits 8 and 16 are the client's reset-connection flags. Here they clear
                ' only FMTONLY and NO_BROWSETABLE, and only bit 8 also rolls back an open
                ' transaction. SQL Server's reset also restores the other SET options and drops
                ' the session's temporary objects.
                If (status And &H18) <> 0 Then ResetSession((status And 8) <> 0)
                Dim w As New Buf
                Try
                    Select Case type
                        Case &H12 : w.Write(PreLogin())
                        Case &H10 : Login(data, w)
                        Case &H1 : RunSql(Encoding.Unicode.GetString(data, Headers(data), data.Length - Headers(data)), New List(Of Par), w, &HFD)
                        Case &H3 : Rpc(data, w)
                        Case &HE : Transaction(data, w)
                        Case &H6 : w.Done(&HFD, &H20, 0, 0)
                        Case Else : Throw New NotSupportedException("TDS message type " & type)
                    End Select
                Catch ex As Exception When Not TypeOf ex Is IOException
                    w = New Buf
                    w.Err(50000, ex.Message) : w.Done(&HFD, 2, 0, 0)
                End Try
                Send(w.Bytes())
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("connection ended: " & ex.Message)
        Finally
            ResetSession(True)
            db.Dispose() : client.Close()
        End Try
    End Sub

    ' ---- packets ----

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream, first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim k = net.Read(b, got, n - got)
            If k = 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    Private Sub Send(data As Byte())
        Dim off = 0
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - off), last = off + n >= data.Length
            packetId = CByte((packetId + 1) Mod 256)
            Dim pkt(n + 7) As Byte
            pkt(0) = 4 : pkt(1) = CByte(If(last, 1, 0)) : pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And 255) : pkt(6) = packetId
            Array.Copy(data, off, pkt, 8, n)
            net.Write(pkt)
            off += n
            If last Then Exit Do
        Loop
    End Sub

    ''' <summary>Length of ALL_HEADERS at the start of a batch, RPC or transaction request.</summary>
    Private Shared Function Headers(data As Byte()) As Integer
        Return BitConverter.ToInt32(data, 0)
    End Function

    ' ---- pre-login, login, session ----

    Private Shared Function PreLogin() As Byte()
        ' VERSION, ENCRYPTION (2 = not supported: no TLS), INSTOPT, THREADID, MARS
        Dim lens = {6, 1, 1, 4, 1}, data As Byte() = {15, 0, 7, &HD0, 0, 0, 2, 0, 0, 0, 0, 0, 0}
        Dim b As New List(Of Byte), off = lens.Length * 5 + 1
        For i = 0 To lens.Length - 1
            b.AddRange({CByte(i), CByte(off >> 8), CByte(off And 255), 0, CByte(lens(i))})
            off += lens(i)
        Next
        b.Add(&HFF) : b.AddRange(data)
        Return b.ToArray()
    End Function

    Private Sub Login(data As Byte(), w As Buf)
        packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(data, 8)))
        ' No user name or password is read or checked, so every login succeeds, unlike SQL Server.
        ' The database named in the login is only echoed back in the environment change, and every
        ' request still goes to the one SQLite file opened for the session.
        Dim ib = BitConverter.ToUInt16(data, 68), cch = BitConverter.ToUInt16(data, 70)
        w.EnvTxt(1, If(cch > 0, Encoding.Unicode.GetString(data, ib, cch * 2), "master"), "master")
        w.EnvBin(7, Buf.Collation, {})
        w.EnvTxt(4, packetSize.ToString(), "4096")
        Dim ack As New Buf
        ack.Write(CByte(1)) : ack.Write(New Byte() {&H74, 0, 0, 4}) : ack.BVar("Microsoft SQL Server") : ack.Write(New Byte() {15, 0, 7, &HD0})
        w.Tok(&HAD, ack)
        w.Done(&HFD, 0, 0, 0)
    End Sub

    ''' <summary>The client's reset flag on a pooled connection: SET options back to their defaults.</summary>
    Private Sub ResetSession(rollback As Boolean)
        fmtOnly = False : browse = False
        If rollback AndAlso inTran Then
            inTran = False
            Try
                Exec("ROLLBACK")
            Catch
            End Try
        End If
    End Sub

    ''' <summary>Transaction manager request: 5 begin, 7 commit, 8 rollback.</summary>
    Private Sub Transaction(data As Byte(), w As Buf)
        Dim req = BitConverter.ToUInt16(data, Headers(data))
        Select Case req
            Case 5
                ' BEGIN IMMEDIATE takes SQLite's write lock at once, so another session's write
                ' waits up to the 30-second busy timeout. A begin inside an open transaction does
                ' not nest, so the next commit or rollback ends all of it, unlike SQL Server's
                ' transaction count.
                If Not inTran Then Exec("BEGIN IMMEDIATE")
                inTran = True : tranId += 1
                w.EnvBin(8, BitConverter.GetBytes(tranId), {})
            Case 7, 8
                If inTran Then inTran = False : Exec(If(req = 7, "COMMIT", "ROLLBACK"))
                w.EnvBin(CByte(req + 2), {}, BitConverter.GetBytes(tranId))
            Case Else
                Throw New NotSupportedException("transaction request " & req)
        End Select
        w.Done(&HFD, 0, 0, 0)
    End Sub

    ' ---- requests ----

    Private Sub Rpc(data As Byte(), w As Buf)
        Dim r As New Rd(data, Headers(data))
        Dim n = r.U16(), name = If(n = &HFFFF, "#" & r.U16(), r.Txt(n))
        r.U16()
        Dim pars As New List(Of Par)
        While r.P < data.Length AndAlso data(r.P) <> &HFF AndAlso data(r.P) <> &H80
            pars.Add(r.Param())
        End While
        If name = "#10" OrElse name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' The second sp_executesql argument, the parameter declarations, is skipped: values
            ' are bound as the client sent them, with no conversion to the declared types that SQL
            ' Server would apply.
            Dim ok = RunSql(CStr(pars(0).Value), pars.Skip(2).ToList(), w, &HFF)
            If ok Then w.Write(CByte(&H79)) : w.Write(0)
            w.Done(&HFE, If(ok, 0, 2), 0, 0)
        Else
            RunProcedure(Regex.Replace(name, "^(\[?dbo\]?\.)|[\[\]]", ""), pars, w)
        End If
    End Sub

    ''' <summary>Runs each statement of a batch; stops at the first error, which goes to the client.</summary>
    Private Function RunSql(sql As String, pars As List(Of Par), w As Buf, tok As Byte) As Boolean
        Dim statements = Split(sql)
        If statements.Count = 0 Then w.Done(tok, 0, 0, 0)
        For Each s In statements
            Try
                RunStatement(s, pars, w, tok)
            Catch ex As Exception
                SqlError(ex, w) : w.Done(tok, 2, 0, 0)
                Return False
            End Try
        Next
        Return True
    End Function

    Private Sub RunStatement(s As String, pars As List(Of Par), w As Buf, tok As Byte)
        Dim m = Regex.Match(s, "^SET\s+(\w+)\s*(\w*)", RegexOptions.IgnoreCase)
        If m.Success Then   ' SET options: only FMTONLY and NO_BROWSETABLE change anything here
            Dim onOff = m.Groups(2).Value.Equals("ON", StringComparison.OrdinalIgnoreCase)
            Select Case m.Groups(1).Value.ToUpperInvariant()
                Case "FMTONLY" : fmtOnly = onOff
                Case "NO_BROWSETABLE" : browse = onOff
            End Select
            w.Done(tok, 0, 0, 0) : Return
        End If
        Dim sql = Rewrite(s), verb = Regex.Match(sql, "^\s*\(*\s*(\w+)").Groups(1).Value.ToUpperInvariant()
        If fmtOnly AndAlso verb <> "SELECT" AndAlso verb <> "WITH" Then w.Done(tok, 0, 0, 0) : Return
        Using cmd = db.CreateCommand()
            cmd.CommandText = sql
            For Each p In pars
                cmd.Parameters.AddWithValue(p.Name, Bind(p.Value))
            Next
            Using r = cmd.ExecuteReader()
                If r.FieldCount > 0 Then
                    Dim rs = Result(r)
                    WriteResult(rs.Cols, rs.Rows, w, tok)
                Else
                    Dim code = Array.IndexOf({"INSERT", "DELETE", "UPDATE"}, verb)
                    If code < 0 Then w.Done(tok, 0, 0, 0) Else w.Done(tok, &H10, &HC3 + code, r.RecordsAffected)
                End If
            End Using
        End Using
    End Sub

    Private Sub WriteResult(cols As List(Of Col), rows As List(Of Object()), w As Buf, tok As Byte)
        w.Columns(cols, browse)
        If fmtOnly Then w.Done(tok, &H10, &HC1, 0) : Return
        For Each row In rows
            w.Row(cols, row)
        Next
        w.Done(tok, &H10, &HC1, rows.Count)
    End Sub

    ''' <summary>Reads a whole result and types its columns: by declared type, else by the values.</summary>
    Private Function Result(r As SqliteDataReader) As (Cols As List(Of Col), Rows As List(Of Object()))
        Dim schema = r.GetSchemaTable(), rows As New List(Of Object()), cols As New List(Of Col)
        While r.Read()
            Dim a(r.FieldCount - 1) As Object
            r.GetValues(a) : rows.Add(a)
        End While
        For i = 0 To r.FieldCount - 1
            Dim sr = schema.Rows(i), c As New Col With {.Name = r.GetName(i)}, decl = ""
            If Not String.IsNullOrEmpty(TryCast(sr("BaseTableName"), String)) Then
                c.Table = CStr(sr("BaseTableName")) : c.Base = CStr(sr("BaseColumnName"))
                Dim info = Query("SELECT type, ""notnull"", pk FROM pragma_table_info(@p0) WHERE name = @p1 COLLATE NOCASE", c.Table, c.Base)
                decl = CStr(info(0)) : c.Nullable = CLng(info(1)) = 0 : c.Key = CLng(info(2)) > 0
            End If
            Dim col = i, values = rows.Select(Function(x) x(col)).ToList()
            If values.Any(Function(v) TypeOf v Is DBNull) Then c.Nullable = True   ' e.g. through an outer join
            SetType(c, decl.ToLowerInvariant(), values.Where(Function(v) Not TypeOf v Is DBNull).ToList())
            cols.Add(c)
        Next
        Return (cols, rows)
    End Function

    Private Shared Sub SetType(c As Col, d As String, values As List(Of Object))
        Dim size = Regex.Match(d, "\(\s*(\d+)")
        If d.Contains("int") Then
            c.Kind = &H26 : c.Size = If(d.Contains("big"), 8, If(d.Contains("small"), 2, If(d.Contains("tiny"), 1, 4)))
        ElseIf d.StartsWith("bit") Then
            c.Kind = &H68 : c.Size = 1
        ElseIf d.Contains("date") OrElse d.Contains("time") Then
            c.Kind = &H6F : c.Size = 8
        ElseIf Regex.IsMatch(d, "float|real|doub|money|dec|num") Then
            c.Kind = &H6D : c.Size = 8
        ElseIf Regex.IsMatch(d, "char|text|clob") Then
            c.Kind = &HE7 : c.Size = If(size.Success, CInt(Math.Min(CLng(size.Groups(1).Value) * 2, &HFFFF)), 8000)
        ElseIf values.Any(Function(v) TypeOf v Is String OrElse TypeOf v Is Byte()) Then
            c.Kind = &HE7 : c.Size = 8000
        ElseIf values.Any(Function(v) TypeOf v Is Double) Then
            c.Kind = &H6D : c.Size = 8
        Else
            c.Kind = &H26 : c.Size = If(values.Any(Function(v) CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue), 8, 4)
        End If
        If c.Kind = &HE7 AndAlso (c.Size > 8000 OrElse values.Any(Function(v) Buf.Text(v).Length * 2 > c.Size)) Then c.Size = &HFFFF
    End Sub

    ' ---- SQL text ----

    ''' <summary>Statements of a batch: split at semicolons outside quotes, brackets and comments, and
    ''' before SET options (SqlClient sends "SET FMTONLY ON;SELECT ... SET FMTONLY OFF;").</summary>
    Private Shared Function Split(sql As String) As List(Of String)
        Dim parts As New List(Of String), start = 0
        For Each m As Match In Regex.Matches(sql & ";", "'(?:[^']|'')*'|""[^""]*""|\[[^\]]*\]|--[^\n]*|/\*.*?\*/|;|\bSET\s+\w+\s+O(?:N|FF)\b",
                                             RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            If m.Value <> ";" AndAlso Not m.Value.StartsWith("SET", StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim s = sql.Substring(start, m.Index - start).Trim()
            If s <> "" Then parts.Add(s)
            start = If(m.Value = ";", m.Index + 1, m.Index)
        Next
        Return parts
    End Function

    Private Shared ReadOnly TSql As New Regex(
        "(?<![\w\[.])CONVERT\s*\(\s*DATETIME\s*,\s*N?'(?<y>\d{4})[-./](?<m>\d{1,2})[-./](?<d>\d{1,2})(?:[ T]+(?<t>\d{1,2}:\d{2}(?::\d{2})?))?[^']*'\s*(?:,\s*\d+\s*)?\)" &
        "|(?<lit>'(?:[^']|'')*')" &                    ' literals stay as they are
        "|(?<![\w\[])\[?n?varchar\]?\s*\(\s*(?<len>\d+|max)\s*\)" & ' text compares case-insensitively
        "|(?<![\w\]])N(?=')" &                           ' N'...'
        "|(?<![\w.\]])(?:\[dbo\]|dbo)\." &               ' [dbo]. prefixes
        "|(?<max>\(\s*max\s*\))" &                      ' (max) sizes
        "|\b(?:NON)?CLUSTERED\b" &
        "|\bWITH\s*\(\s*PAD_INDEX[^)]*\)" &
        "|\b(?:TEXTIMAGE_)?ON\s+\[PRIMARY\]" &
        "|\[(?<fn>\w+)\]\s*(?=\()",                     ' [name] ( ... ): a function or type name
        RegexOptions.IgnoreCase)

    ''' <summary>The T-SQL the program writes, made into SQLite.</summary>
    Public Shared Function Rewrite(sql As String) As String
        Return TSql.Replace(sql, Function(m)
                                     If m.Groups("y").Success Then
                                         Dim d = New Date(CInt(m.Groups("y").Value), CInt(m.Groups("m").Value), CInt(m.Groups("d").Value))
                                         If m.Groups("t").Success Then d = d.Add(TimeSpan.Parse(m.Groups("t").Value, CultureInfo.InvariantCulture))
                                         Return d.ToString("\'yyyy-MM-dd HH:mm:ss\'", CultureInfo.InvariantCulture)
                                     End If
                                     If m.Groups("lit").Success Then Return m.Value
                                     If m.Groups("len").Success Then Return "nvarchar(" & If(IsNumeric(m.Groups("len").Value), m.Groups("len").Value, "2147483647") & ") COLLATE NOCASE"
                                     If m.Groups("max").Success Then Return "(2147483647)"
                                     If m.Groups("fn").Success Then Return m.Groups("fn").Value
                                     Return ""
                                 End Function)
    End Function

    ''' <summary>A parameter value as SQLite keeps it: dates as text, booleans as 1/0.</summary>
    Private Shared Function Bind(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return CDbl(v)
        Return v
    End Function

    ''' <summary>An SQLite error as SQL Server words it (class 16, so the client throws SqlException).</summary>
    Private Shared Sub SqlError(ex As Exception, w As Buf)
        Dim msg = If(TypeOf ex Is SqliteException, Regex.Replace(ex.Message, "^SQLite Error \d+: '(.*)'\.$", "$1", RegexOptions.Singleline), ex.Message)
        Dim m As Match
        m = Regex.Match(msg, "no such table: (\S+)")
        If m.Success Then w.Err(208, $"Invalid object name '{m.Groups(1).Value}'.") : Return
        m = Regex.Match(msg, "no such column: (\S+)")
        If m.Success Then w.Err(207, $"Invalid column name '{m.Groups(1).Value}'.") : Return
        m = Regex.Match(msg, "table (\S+) already exists")
        If m.Success Then w.Err(2714, $"There is already an object named '{m.Groups(1).Value.Trim(""""c)}' in the database.") : Return
        ' Every UNIQUE failure becomes error 2627 with a fixed PRIMARY KEY wording plus SQLite's
        ' own text. SQL Server names the constraint and uses 2601 for a unique index.
        If msg.Contains("UNIQUE constraint failed") Then w.Err(2627, $"Violation of PRIMARY KEY constraint. Cannot insert duplicate key ({msg}).") : Return
        If msg.Contains("syntax error") Then w.Err(102, $"Incorrect syntax ({msg}).") : Return
        w.Err(50000, msg)
    End Sub

    ' ---- SQLite helpers ----

    Private Sub Exec(sql As String, ParamArray args As Object())
        Using cmd = Command(sql, args)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The first row of a query, or Nothing.</summary>
    Private Function Query(sql As String, ParamArray args As Object()) As Object()
        Using cmd = Command(sql, args), r = cmd.ExecuteReader()
            If Not r.Read() Then Return Nothing
            Dim a(r.FieldCount - 1) As Object
            r.GetValues(a)
            Return a
        End Using
    End Function

    Private Function Command(sql As String, args As Object()) As SqliteCommand
        Dim cmd = db.CreateCommand()
        cmd.CommandText = sql
        For i = 0 To args.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, Bind(args(i)))
        Next
        Return cmd
    End Function
End Class
