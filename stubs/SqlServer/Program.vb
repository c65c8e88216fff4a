' Stand-in for Microsoft SQL Server (none runs on these machines). It speaks TDS on 127.0.0.1:1433
' as far as the store's pages need: PRELOGIN without TLS, LOGIN7 (SQL or Windows login, answered
' by LOGINACK at once), SQL batches, RPC calls of sp_executesql, results as COLMETADATA/ROW/DONE
' and errors as ERROR tokens. The SQL itself runs in SQLite: one file per catalog in the data
' folder named on the command line, created from <schema folder>/<catalog>.sql when missing.
' Usage: SqlServer <data folder> <schema folder> [port]
Module Program
    Dim dataDir As String
    Dim schemaDir As String
    ReadOnly createLock As New Object
    ' Latin1_General_CI_AS, sent with every character column and parameter.
    ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(args As String())
        dataDir = Path.GetFullPath(args(0))
        schemaDir = Path.GetFullPath(args(1))
        Directory.CreateDirectory(dataDir)
        Dim port = If(args.Length > 2, Integer.Parse(args(2)), 1433)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Sub Serve(client As TcpClient)
        Dim catalog = "master"
        Try
            Using client
                Dim stream = client.GetStream()
                Do
                    Dim type As Byte
                    Dim msg = ReadMessage(stream, type)
                    If msg Is Nothing Then Exit Do
                    Select Case type
                        Case &H12 : Send(stream, PreloginReply())
                        Case &H10
                            ' Only the database name is taken from LOGIN7. User name and password
                            ' are never checked, whereas SQL Server refuses a login it cannot
                            ' verify.
                            Dim name = LoginString(msg, 68)
                            If name <> "" Then catalog = name
                            Send(stream, LoginReply(catalog))
                        Case &H1 : Send(stream, Execute(catalog, Encoding.Unicode.GetString(msg, SkipHeaders(msg), msg.Length - SkipHeaders(msg)), Nothing, False))
                        Case &H3
                            Dim sql As String = Nothing
                            Dim params = ReadRpc(msg, sql)
                            Send(stream, Execute(catalog, sql, params, True))
                        Case &H6 : Send(stream, Done(&HFD, &H20, 0))
                        ' Any other request, a transaction manager request included, gets a bare
                        ' DONE and nothing is carried out, unlike SQL Server, which acts on it.
                        Case Else : Send(stream, Done(&HFD, 0, 0))
                    End Select
                Loop
            End Using
        Catch ex As IOException
        Catch ex As SocketException
        End Try
    End Sub

    ' ---- packets ----

    Function ReadMessage(s As Stream, ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Do
            Dim header = ReadExact(s, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length = header(2) * 256 + header(3)
            Dim payload = ReadExact(s, length - 8)
            If payload Is Nothing Then Return Nothing
            body.Write(payload, 0, payload.Length)
            If (header(1) And 1) = 1 Then Return body.ToArray()
        Loop
    End Function

    Function ReadExact(s As Stream, count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got = 0
        While got < count
            Dim n = s.Read(buf, got, count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buf
    End Function

    Sub Send(s As Stream, data As Byte())
        Const size = 4096
        Dim pos = 0, packetId = 1
        Do
            Dim chunk = Math.Min(size - 8, data.Length - pos)
            Dim last = pos + chunk >= data.Length
            Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((chunk + 8) >> 8), CByte((chunk + 8) And 255), 0, 0, CByte(packetId And 255), 0}
            s.Write(header, 0, 8)
            s.Write(data, pos, chunk)
            pos += chunk
            packetId += 1
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub

    ' ---- login ----

    Function PreloginReply() As Byte()
        ' VERSION, ENCRYPTION = NOT_SUP (2), INSTOPT, THREADID, MARS, terminator.
        Dim w As New MemoryStream
        Dim options = {New Byte() {0, 16, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset = options.Length * 5 + 1
        For i = 0 To options.Length - 1
            w.Write({CByte(i), CByte(offset >> 8), CByte(offset And 255), 0, CByte(options(i).Length)}, 0, 5)
            offset += options(i).Length
        Next
        w.WriteByte(&HFF)
        For Each o In options
            w.Write(o, 0, o.Length)
        Next
        Return w.ToArray()
    End Function

    Function LoginString(msg As Byte(), at As Integer) As String
        Dim offset = BitConverter.ToUInt16(msg, at)
        Dim chars = BitConverter.ToUInt16(msg, at + 2)
        Return Encoding.Unicode.GetString(msg, offset, chars * 2)
    End Function

    Function LoginReply(catalog As String) As Byte()
        Dim w As New MemoryStream
        EnvChange(w, 1, BVarChar(catalog), BVarChar("master"))
        EnvChange(w, 7, New Byte() {5}.Concat(Collation).ToArray(), New Byte() {0})
        ' The packet size is fixed at 4096 whatever size LOGIN7 asks for, and Send splits replies
        ' to match. SQL Server grants the size the client requests, within its limits.
        EnvChange(w, 4, BVarChar("4096"), BVarChar("4096"))
        Dim ack As New MemoryStream
        ack.WriteByte(1)
        ack.Write({&H74, 0, 0, 4}, 0, 4)
        Dim prog = BVarChar("SQL Server stand-in")
        ack.Write(prog, 0, prog.Length)
        ack.Write({16, 0, 0, 0}, 0, 4)
        w.WriteByte(&HAD)
        WriteUShort(w, ack.Length)
        ack.WriteTo(w)
        Dim d = Done(&HFD, 0, 0)
        w.Write(d, 0, d.Length)
        Return w.ToArray()
    End Function

    Sub EnvChange(w As Stream, type As Byte, newValue As Byte(), oldValue As Byte())
        w.WriteByte(&HE3)
        WriteUShort(w, 1 + newValue.Length + oldValue.Length)
        w.WriteByte(type)
        w.Write(newValue, 0, newValue.Length)
        w.Write(oldValue, 0, oldValue.Length)
    End Sub

    ' ---- requests ----

    Function SkipHeaders(msg As Byte()) As Integer
        If msg.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(msg, 0)
        Return If(total >= 4 AndAlso total <= msg.Length, total, 0)
    End Function

    ' Reads an RPC request for sp_executesql: the statement, then the named parameters (the
    ' declaration string is passed over).
    Function ReadRpc(msg As Byte(), ByRef sql As String) As List(Of KeyValuePair(Of String, Object))
        Dim pos = SkipHeaders(msg)
        Dim nameLength = BitConverter.ToUInt16(msg, pos) : pos += 2
        ' The procedure name or id is passed over unchecked and every RPC is run as sp_executesql,
        ' whereas SQL Server runs the procedure the request names.
        If nameLength = &HFFFF Then
            pos += 2
        Else
            pos += nameLength * 2
        End If
        pos += 2
        Dim params As New List(Of KeyValuePair(Of String, Object))
        Dim index = 0
        While pos < msg.Length AndAlso msg(pos) <> &HFF AndAlso msg(pos) <> &H80
            Dim n = msg(pos) : pos += 1
            Dim name = Encoding.Unicode.GetString(msg, pos, n * 2) : pos += n * 2
            pos += 1
            Dim value = ReadValue(msg, pos)
            If index = 0 Then
                sql = value
            ElseIf index > 1 Then
                params.Add(New KeyValuePair(Of String, Object)(name, value))
            End If
            index += 1
        End While
        Return params
    End Function

    Function ReadValue(msg As Byte(), ByRef pos As Integer) As Object
        Dim type = msg(pos) : pos += 1
        Select Case type
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim max = BitConverter.ToUInt16(msg, pos) : pos += 2
                If type <> &HA5 AndAlso type <> &HAD Then pos += 5
                Dim bytes As Byte()
                If max = &HFFFF Then
                    bytes = ReadPlp(msg, pos)
                Else
                    Dim length = BitConverter.ToUInt16(msg, pos) : pos += 2
                    If length = &HFFFF Then Return DBNull.Value
                    bytes = msg.Skip(pos).Take(length).ToArray() : pos += length
                End If
                If bytes Is Nothing Then Return DBNull.Value
                If type = &HA5 OrElse type = &HAD Then Return bytes
                If type = &HE7 OrElse type = &HEF Then Return Encoding.Unicode.GetString(bytes)
                Return Encoding.Latin1.GetString(bytes)
            Case &H26, &H68, &H6D, &H6E, &H6F
                pos += 1
                Dim length = msg(pos) : pos += 1
                If length = 0 Then Return DBNull.Value
                pos += length
                Select Case type
                    Case &H26
                        Return If(length = 8, BitConverter.ToInt64(msg, pos - 8), If(length = 4, BitConverter.ToInt32(msg, pos - 4), If(length = 2, CLng(BitConverter.ToInt16(msg, pos - 2)), CLng(msg(pos - 1)))))
                    Case &H68 : Return msg(pos - 1) <> 0
                    Case &H6D : Return If(length = 8, BitConverter.ToDouble(msg, pos - 8), CDbl(BitConverter.ToSingle(msg, pos - 4)))
                    Case &H6E
                        Dim money = If(length = 8, (CLng(BitConverter.ToInt32(msg, pos - 8)) << 32) Or BitConverter.ToUInt32(msg, pos - 4), CLng(BitConverter.ToInt32(msg, pos - 4)))
                        Return money / 10000D
                    Case Else
                        Dim days = BitConverter.ToInt32(msg, pos - 8)
                        Dim ticks = BitConverter.ToUInt32(msg, pos - 4)
                        ' A datetime parameter reaches SQLite as yyyy-MM-dd HH:mm:ss text, so its
                        ' fractions of a second are dropped, which SQL Server keeps.
                        Return New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(ticks * 10 / 3).ToString("yyyy-MM-dd HH:mm:ss")
                End Select
            Case &H6A, &H6C
                pos += 1
                Dim scale = msg(pos + 1) : pos += 2
                Dim length = msg(pos) : pos += 1
                If length = 0 Then Return DBNull.Value
                Dim positive = msg(pos) = 1
                Dim mantissa = New Numerics.BigInteger(msg.Skip(pos + 1).Take(length - 1).Concat({CByte(0)}).ToArray())
                pos += length
                Dim value = CDec(mantissa) / CDec(Math.Pow(10, scale))
                Return If(positive, value, -value)
            Case Else
                ' Other parameter types, such as uniqueidentifier or datetime2, are refused here,
                ' though SQL Server accepts them.
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2"))
        End Select
    End Function

    Function ReadPlp(msg As Byte(), ByRef pos As Integer) As Byte()
        Dim total = BitConverter.ToUInt64(msg, pos) : pos += 8
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim w As New MemoryStream
        Do
            Dim chunk = BitConverter.ToInt32(msg, pos) : pos += 4
            If chunk = 0 Then Exit Do
            w.Write(msg, pos, chunk) : pos += chunk
        Loop
        Return w.ToArray()
    End Function

    ' ---- execution ----

    Function OpenCatalog(catalog As String) As SqliteConnection
        Dim file = Path.Combine(dataDir, catalog & ".db")
        SyncLock createLock
            If Not IO.File.Exists(file) Then
                Dim schema = Path.Combine(schemaDir, catalog & ".sql")
                If Not IO.File.Exists(schema) Then Throw New InvalidOperationException("Cannot open database """ & catalog & """ requested by the login.")
                Using c As New SqliteConnection("Data Source=" & file)
                    c.Open()
                    Using cmd = c.CreateCommand()
                        cmd.CommandText = Translate(IO.File.ReadAllText(schema))
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            End If
        End SyncLock
        Dim conn As New SqliteConnection("Data Source=" & file & ";Default Timeout=30")
        conn.Open()
        Return conn
    End Function

    ' T-SQL that SQLite reads otherwise: "+" beside a string literal joins strings; a (MAX)
    ' length is left out.
    Function Translate(sql As String) As String
        sql = Regex.Replace(sql, "\(MAX\)", "", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "'\s*\+", "' ||")
        Return Regex.Replace(sql, "\+\s*'", "|| '")
    End Function

    Function Execute(catalog As String, sql As String, params As List(Of KeyValuePair(Of String, Object)), rpc As Boolean) As Byte()
        Dim w As New MemoryStream
        Dim doneToken As Byte = If(rpc, &HFF, &HFD)
        Try
            Using conn = OpenCatalog(catalog), cmd = conn.CreateCommand()
                cmd.CommandText = Translate(sql)
                If params IsNot Nothing Then
                    For Each p In params
                        cmd.Parameters.AddWithValue(p.Key, p.Value)
                    Next
                End If
                Using reader = cmd.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then
                            WriteResult(w, reader, conn, doneToken)
                        Else
                            Dim d = Done(doneToken, &H11, Math.Max(reader.RecordsAffected, 0))
                            w.Write(d, 0, d.Length)
                        End If
                    Loop While reader.NextResult()
                End Using
            End Using
        Catch ex As Exception
            w.SetLength(0)
            WriteError(w, ex.Message)
            Dim d = Done(doneToken, &H3, 0)
            w.Write(d, 0, d.Length)
        End Try
        If rpc Then
            w.WriteByte(&H79)
            w.Write(BitConverter.GetBytes(0), 0, 4)
            Dim d = Done(&HFE, 0, 0)
            w.Write(d, 0, d.Length)
        Else
            Dim d = Done(&HFD, 0, 0)
            w.Write(d, 0, d.Length)
        End If
        Return w.ToArray()
    End Function

    Class Column
        Public Name As String
        Public Kind As String ' "int", "bigint", "bit", "decimal", "float" or "text"
        Public Precision As Byte = 18
        Public Scale As Byte = 0
    End Class

    Function ColumnFor(name As String, declared As String, values As IEnumerable(Of Object)) As Column
        Dim c As New Column With {.Name = name, .Kind = "text"}
        Dim t = If(declared, "").ToUpperInvariant()
        If t = "" Then
            Dim sample = values.FirstOrDefault(Function(v) v IsNot DBNull.Value)
            If TypeOf sample Is Long Then c.Kind = "bigint"
            If TypeOf sample Is Double Then c.Kind = "float"
        ElseIf t.Contains("BIGINT") Then
            c.Kind = "bigint"
        ElseIf t.Contains("INT") Then
            c.Kind = "int"
        ElseIf t = "BIT" Then
            c.Kind = "bit"
        ElseIf t.StartsWith("DECIMAL") OrElse t.StartsWith("NUMERIC") OrElse t.Contains("MONEY") Then
            c.Kind = "decimal"
            Dim m = Regex.Match(t, "\((\d+)\s*(,\s*(\d+))?\)")
            If t.Contains("MONEY") Then c.Precision = 19 : c.Scale = 4
            If m.Success Then
                c.Precision = CByte(m.Groups(1).Value)
                c.Scale = If(m.Groups(3).Success, CByte(m.Groups(3).Value), 0)
            End If
        ElseIf t.Contains("FLOAT") OrElse t.Contains("REAL") OrElse t.Contains("DOUBLE") Then
            c.Kind = "float"
        End If
        Return c
    End Function

    Sub WriteResult(w As Stream, reader As SqliteDataReader, conn As SqliteConnection, doneToken As Byte)
        Dim declared = DeclaredTypes(reader, conn)
        Dim rows As New List(Of Object())
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            reader.GetValues(row)
            rows.Add(row)
        End While
        Dim columns As New List(Of Column)
        For i = 0 To reader.FieldCount - 1
            Dim index = i
            columns.Add(ColumnFor(reader.GetName(i), declared(i), rows.Select(Function(r) r(index))))
        Next
        w.WriteByte(&H81)
        WriteUShort(w, columns.Count)
        For Each c In columns
            ' Each column is flagged nullable, even one its table declares NOT NULL, which SQL
            ' Server would report as not nullable.
            w.Write({0, 0, 0, 0, 1, 0}, 0, 6)
            Select Case c.Kind
                Case "int" : w.Write({&H26, 4}, 0, 2)
                Case "bigint" : w.Write({&H26, 8}, 0, 2)
                Case "bit" : w.Write({&H68, 1}, 0, 2)
                Case "float" : w.Write({&H6D, 8}, 0, 2)
                Case "decimal" : w.Write({&H6A, 17, c.Precision, c.Scale}, 0, 4)
                Case Else
                    ' Every other column, dates and fixed-length strings included, goes out as
                    ' nvarchar(max) whatever its declared type, where SQL Server sends the
                    ' column's own type.
                    w.Write({&HE7, &HFF, &HFF}, 0, 3)
                    w.Write(Collation, 0, 5)
            End Select
            Dim name = BVarChar(c.Name)
            w.Write(name, 0, name.Length)
        Next
        For Each row In rows
            w.WriteByte(&HD1)
            For i = 0 To columns.Count - 1
                WriteCell(w, columns(i), row(i))
            Next
        Next
        Dim d = Done(doneToken, &H11, rows.Count)
        w.Write(d, 0, d.Length)
    End Sub

    ' The declared type of each result column that is a table's column, as the table declares it
    ' (with its length, precision and scale); Nothing for an expression.
    Function DeclaredTypes(reader As SqliteDataReader, conn As SqliteConnection) As String()
        Dim declared(reader.FieldCount - 1) As String
        For Each r As Data.DataRow In reader.GetSchemaTable().Rows
            If Convert.ToString(r("BaseTableName")) = "" Then Continue For
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "SELECT type FROM pragma_table_info(@t) WHERE name = @c"
                cmd.Parameters.AddWithValue("@t", r("BaseTableName"))
                cmd.Parameters.AddWithValue("@c", r("BaseColumnName"))
                declared(CInt(r("ColumnOrdinal"))) = Convert.ToString(cmd.ExecuteScalar())
            End Using
        Next
        Return declared
    End Function

    Sub WriteCell(w As Stream, c As Column, value As Object)
        Dim isNull = value Is DBNull.Value OrElse value Is Nothing
        Select Case c.Kind
            Case "int", "bigint", "bit", "float", "decimal"
                If isNull Then w.WriteByte(0) : Return
        End Select
        Select Case c.Kind
            Case "int"
                w.WriteByte(4) : w.Write(BitConverter.GetBytes(Convert.ToInt32(value)), 0, 4)
            Case "bigint"
                w.WriteByte(8) : w.Write(BitConverter.GetBytes(Convert.ToInt64(value)), 0, 8)
            Case "bit"
                w.WriteByte(1) : w.WriteByte(If(Convert.ToBoolean(value), 1, 0))
            Case "float"
                w.WriteByte(8) : w.Write(BitConverter.GetBytes(Convert.ToDouble(value)), 0, 8)
            Case "decimal"
                Dim d = Math.Round(Convert.ToDecimal(value, Globalization.CultureInfo.InvariantCulture), c.Scale, MidpointRounding.AwayFromZero)
                Dim mantissa = New Numerics.BigInteger(Decimal.Truncate(Math.Abs(d) * CDec(Math.Pow(10, c.Scale))))
                Dim bytes(15) As Byte
                Dim m = mantissa.ToByteArray()
                Array.Copy(m, bytes, Math.Min(m.Length, 16))
                w.WriteByte(17) : w.WriteByte(If(d < 0, 0, 1)) : w.Write(bytes, 0, 16)
            Case Else
                If isNull Then
                    w.Write(BitConverter.GetBytes(&HFFFFFFFFFFFFFFFFUL), 0, 8)
                    Return
                End If
                ' A byte array goes out as base64 text in an nvarchar column, where SQL Server
                ' would send binary data.
                Dim text As String = If(TypeOf value Is Byte(), Convert.ToBase64String(CType(value, Byte())), Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                Dim bytes = Encoding.Unicode.GetBytes(text)
                w.Write(BitConverter.GetBytes(CULng(bytes.Length)), 0, 8)
                If bytes.Length > 0 Then
                    w.Write(BitConverter.GetBytes(bytes.Length), 0, 4)
                    w.Write(bytes, 0, bytes.Length)
                End If
                w.Write(BitConverter.GetBytes(0), 0, 4)
        End Select
    End Sub

    Sub WriteError(w As Stream, message As String)
        Dim e As New MemoryStream
        ' Every failure is sent as error 50000, severity 16, state 1, with SQLite's message. Code
        ' that tests a SqlException for a specific SQL Server error number will not find it.
        e.Write(BitConverter.GetBytes(50000), 0, 4)
        e.WriteByte(1)
        e.WriteByte(16)
        Dim text = Encoding.Unicode.GetBytes(message)
        WriteUShort(e, message.Length)
        e.Write(text, 0, text.Length)
        Dim server = BVarChar("localhost")
        e.Write(server, 0, server.Length)
        e.WriteByte(0)
        e.Write(BitConverter.GetBytes(1), 0, 4)
        w.WriteByte(&HAA)
        WriteUShort(w, e.Length)
        e.WriteTo(w)
    End Sub

    Function Done(token As Byte, status As Integer, count As Long) As Byte()
        Dim d(12) As Byte
        d(0) = token
        d(1) = CByte(status And 255)
        d(2) = CByte(status >> 8)
        BitConverter.GetBytes(count).CopyTo(d, 5)
        Return d
    End Function

    Function BVarChar(text As String) As Byte()
        Return {CByte(text.Length)}.Concat(Encoding.Unicode.GetBytes(text)).ToArray()
    End Function

    Sub WriteUShort(w As Stream, value As Integer)
        w.WriteByte(CByte(value And 255))
        w.WriteByte(CByte((value >> 8) And 255))
    End Sub
End Module
