' Stands in for Microsoft SQL Server: one client connection speaking TDS 7.4 (PRELOGIN without encryption, LOGIN7,
' SQL batches, RPC for stored procedures and sp_executesql, transaction-manager requests, attention), each request
' run on the connection's own MariaDB session.
Imports System.Collections
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySqlConnector

Public Class TdsSession
    Private Shared LastTran As Long
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private ReadOnly Out As New MemoryStream
    Private ReadOnly W As BinaryWriter
    Private PacketSize As Integer = 4096
    Private Db As MySqlConnection
    Private LoginDb As String = "", CurrentDb As String = ""
    Private ReadOnly DateColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private TranId As Long
    Private ReadOnly Inbox As New Concurrent.BlockingCollection(Of Object())
    Private Running As MySqlCommand, LastSql As String
    ' The DONE of the last statement, held back until it is known whether more follows.
    Private PendingDone As Byte(), PendingToken As Byte

    Public Sub New(c As TcpClient)
        Client = c
        c.NoDelay = True   ' each reply goes out at once (Nagle's delay cost about 40 ms per call)
        Net = c.GetStream()
        W = New BinaryWriter(Out, Encoding.Unicode)
    End Sub

    Public Sub Run()
        Dim reader As New Threading.Thread(AddressOf Receive) With {.IsBackground = True}
        reader.Start()
        Try
            For Each m In Inbox.GetConsumingEnumerable()
                Dim type = CByte(m(0)), status = CByte(m(1)), msg = CType(m(2), Byte())
                ' Only a reset flag is handled here: it rolls back an open transaction and returns
                ' to the login's database. SQL Server's connection reset also drops temporary
                ' tables and restores the session's SET options.
                If (status And 8) <> 0 AndAlso Db IsNot Nothing Then ResetSession()
                Select Case type
                    Case 18 : Prelogin()
                    Case 16 : If Not Login(msg) Then Send() : Exit For
                    Case 1 : Request(Sub() RunBatch(Encoding.Unicode.GetString(msg, HeadersLength(msg), msg.Length - HeadersLength(msg)), Nothing, &HFD), &HFD)
                    Case 3 : Request(Sub() Rpc(msg), &HFE)
                    Case 14 : Request(Sub() TransactionRequest(msg), &HFD)
                    Case 6 : Done(&HFD, &H20, 0, 0)
                    Case Else : Exit For
                End Select
                Send()
            Next
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine(ex)
        Finally
            If Db IsNot Nothing Then Db.Dispose()
            Client.Close()
        End Try
    End Sub

    ' Reads the client's messages while a request runs, so that an attention cancels the running statement.
    Private Sub Receive()
        Try
            Dim type As Byte, status As Byte
            Do
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                If type = 6 Then
                    Dim c = Running
                    If c IsNot Nothing Then c.Cancel()
                End If
                Inbox.Add({type, status, msg})
            Loop
        Catch ex As Exception
        Finally
            Inbox.CompleteAdding()
        End Try
    End Sub

#Region "Framing"
    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim r = Net.Read(b, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return b
    End Function

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim body As New MemoryStream, first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim part = ReadExact(h(2) * 256 + h(3) - 8)
            If part Is Nothing Then Return Nothing
            body.Write(part, 0, part.Length)
            If (h(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Sub Send()
        FlushDone(0)
        Dim data = Out.ToArray(), pos = 0, id = 1
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim h As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(id And 255), 0}
            Net.Write(h, 0, 8)
            Net.Write(data, pos, n)
            pos += n : id += 1
            If last Then Exit Do
        Loop
        Out.SetLength(0)
    End Sub

    Private Shared Function HeadersLength(msg As Byte()) As Integer
        Return BitConverter.ToInt32(msg, 0)
    End Function
#End Region

#Region "Tokens"
    Private Sub BVarChar(s As String)
        W.Write(CByte(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub UsVarChar(s As String)
        W.Write(CUShort(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Shared Function Utf16B(s As String) As Byte()
        Dim b = Encoding.Unicode.GetBytes(s)
        Dim r(b.Length) As Byte
        r(0) = CByte(s.Length) : b.CopyTo(r, 1)
        Return r
    End Function

    Private Shared Function VarBytes(b As Byte()) As Byte()
        Dim r(b.Length) As Byte
        r(0) = CByte(b.Length) : b.CopyTo(r, 1)
        Return r
    End Function

    ' ENVCHANGE: newValue and oldValue carry their own length byte.
    Private Sub EnvChange(type As Byte, newValue As Byte(), oldValue As Byte())
        W.Write(CByte(&HE3)) : W.Write(CUShort(1 + newValue.Length + oldValue.Length))
        W.Write(type) : W.Write(newValue) : W.Write(oldValue)
    End Sub

    ' DONE (FD), DONEPROC (FE) or DONEINPROC (FF); status 1 MORE, 2 ERROR, 4 INXACT, 0x10 COUNT, 0x20 ATTN.
    Private Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        FlushDone(1)
        Dim b(11) As Byte
        BitConverter.GetBytes(CUShort(status Or If(TranId <> 0, 4, 0))).CopyTo(b, 0)
        BitConverter.GetBytes(CUShort(curCmd)).CopyTo(b, 2)
        BitConverter.GetBytes(count).CopyTo(b, 4)
        PendingToken = token : PendingDone = b
    End Sub

    Private Sub FlushDone(more As Integer)
        If PendingDone Is Nothing Then Return
        PendingDone(0) = CByte(PendingDone(0) Or more)
        W.Write(PendingToken) : W.Write(PendingDone)
        PendingDone = Nothing
    End Sub

    Private Sub SqlError(number As Integer, cls As Byte, message As String, Optional proc As String = "")
        Console.WriteLine("error " & number & ": " & message & If(LastSql IsNot Nothing, " in: " & LastSql, ""))
        FlushDone(1)
        Dim start = Out.Position
        W.Write(CByte(&HAA)) : W.Write(CUShort(0))
        W.Write(number) : W.Write(CByte(1)) : W.Write(cls)
        ' The server name is always SqlServerStandIn, and the state and line number are always 1.
        ' SQL Server reports its own instance name and the line within the batch where the error
        ' arose.
        UsVarChar(message) : BVarChar("SqlServerStandIn") : BVarChar(proc) : W.Write(1)
        Dim [end] = Out.Position
        Out.Position = start + 1 : W.Write(CUShort([end] - start - 3)) : Out.Position = [end]
    End Sub
#End Region

#Region "Login"
    Private Sub Prelogin()
        Dim data As Byte() = {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                              &HF, 0, 7, &HD0, 0, 0, 2, 0, 0}
        W.Write(data)
    End Sub

    Private Shared Function LoginString(msg As Byte(), at As Integer) As String
        Return Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, at), BitConverter.ToUInt16(msg, at + 2) * 2)
    End Function

    Private Function Login(msg As Byte()) As Boolean
        PacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(msg, 8)))
        Dim user = LoginString(msg, 40)
        Dim pwdAt = BitConverter.ToUInt16(msg, 44), pwdLen = BitConverter.ToUInt16(msg, 46) * 2
        Dim pb(pwdLen - 1) As Byte
        For i = 0 To pwdLen - 1
            Dim b = msg(pwdAt + i) Xor &HA5
            pb(i) = CByte(((b >> 4) Or (b << 4)) And 255)
        Next
        LoginDb = LoginString(msg, 68)
        Dim cs As New MySqlConnectionStringBuilder(Program.MariaDb) With {
            .UserID = user, .Password = Encoding.Unicode.GetString(pb), .Database = LoginDb, .Pooling = False,
            .AllowUserVariables = True, .IgnoreCommandTransaction = True, .ConvertZeroDateTime = True,
            .CharacterSet = "utf8mb4", .DefaultCommandTimeout = 0}
        Try
            Db = New MySqlConnection(cs.ConnectionString)
            Db.Open()
            ' + on strings becomes || (see TSql). Not strict: as in SQL Server, '' written to a number is 0 and to a
            ' datetime MariaDB's zero date, read back as SQL Server's 1900-01-01 (see TdsValue.Write).
            Using cmd As New MySqlCommand("SET SESSION sql_mode = REPLACE(CONCAT(@@sql_mode, ',PIPES_AS_CONCAT'), 'STRICT_TRANS_TABLES', '')", Db)
                cmd.ExecuteNonQuery()
            End Using
            ' The date columns' names: TSql reads a month-first literal as a date where it meets one.
            Using cmd As New MySqlCommand("SELECT DISTINCT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND DATA_TYPE IN ('date', 'datetime', 'timestamp')", Db), r = cmd.ExecuteReader()
                While r.Read() : DateColumns.Add(r.GetString(0)) : End While
            End Using
        Catch ex As MySqlException
            Db = Nothing
            SqlError(18456, 14, "Login failed for user '" & user & "'. " & ex.Message)
            Done(&HFD, 2, 0, 0)
            Return False
        End Try
        CurrentDb = LoginDb
        EnvChange(1, Utf16B(LoginDb), Utf16B("master"))
        EnvChange(7, VarBytes(Collation), {0})
        W.Write(CByte(&HAD))
        Dim prog = "Microsoft SQL Server"
        W.Write(CUShort(1 + 4 + 1 + prog.Length * 2 + 4))
        W.Write(CByte(1)) : W.Write(New Byte() {&H74, 0, 0, 4}) : BVarChar(prog) : W.Write(New Byte() {&HF, 0, 7, &HD0})
        EnvChange(4, Utf16B(PacketSize.ToString()), Utf16B("4096"))
        Done(&HFD, 0, 0, 0)
        Return True
    End Function

    ' A pooled connection is taken up again: an open transaction ends and the login's database comes back.
    Private Sub ResetSession()
        If TranId <> 0 Then Exec("ROLLBACK") : TranId = 0
        If Not String.Equals(CurrentDb, LoginDb, StringComparison.OrdinalIgnoreCase) Then Db.ChangeDatabase(LoginDb) : CurrentDb = LoginDb
    End Sub

    Private Sub Exec(sql As String)
        Using cmd As New MySqlCommand(sql, Db)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
#End Region

#Region "Requests"
    ' Runs one request; an error comes back as a SQL Server error ending the request.
    Private Sub Request(work As Action, doneToken As Byte)
        LastSql = Nothing
        Try
            work()
        Catch ex As MySqlException
            SqlError(If(ex.Number = 0, 50000, ex.Number), 16, ex.Message)
            Done(doneToken, 2, 0, 0)
            If Db.State <> ConnectionState.Open Then TranId = 0 : Db.Open() : CurrentDb = LoginDb
        Catch ex As SqlServerError
            SqlError(ex.Number, 16, ex.Message)
            Done(doneToken, 2, 0, 0)
        Catch ex As Exception When Not TypeOf ex Is IOException
            SqlError(50000, 16, ex.Message)
            Done(doneToken, 2, 0, 0)
        End Try
    End Sub

    Private Sub TransactionRequest(msg As Byte())
        Dim pos = HeadersLength(msg)
        Select Case BitConverter.ToUInt16(msg, pos)
            Case 5
                Exec("START TRANSACTION")
                TranId = Threading.Interlocked.Increment(LastTran)
                EnvChange(8, VarBytes(BitConverter.GetBytes(TranId)), {0})
            Case 7, 8
                Dim commit = BitConverter.ToUInt16(msg, pos) = 7
                Exec(If(commit, "COMMIT", "ROLLBACK"))
                Dim old = BitConverter.GetBytes(TranId)
                TranId = 0
                EnvChange(CByte(If(commit, 9, 10)), {0}, VarBytes(old))
            ' Only begin, commit and rollback are handled. Any other transaction-manager request,
            ' such as a savepoint, fails with error 50000, while SQL Server carries it out.
            Case Else
                Throw New SqlServerError(50000, "Transaction request not supported.")
        End Select
        Done(&HFD, 0, 0, 0)
    End Sub

    ' Runs the statements of a T-SQL batch one by one, each with its result sets and its DONE.
    Private Sub RunBatch(sql As String, params As List(Of MySqlParameter), doneToken As Byte)
        For Each st In TSql.Translate(sql, DateColumns)
            If st.UseDatabase IsNot Nothing Then
                Try
                    Db.ChangeDatabase(st.UseDatabase)
                Catch ex As MySqlException
                    Throw New SqlServerError(911, "Database '" & st.UseDatabase & "' does not exist. Make sure that the name is entered correctly.")
                End Try
                EnvChange(1, Utf16B(st.UseDatabase), Utf16B(CurrentDb))
                CurrentDb = st.UseDatabase
                Done(doneToken, 0, 0, 0)
                Continue For
            End If
            Using cmd As New MySqlCommand(st.Sql, Db)
                If params IsNot Nothing Then
                    For Each p In params
                        cmd.Parameters.Add(New MySqlParameter(p.ParameterName, p.Value))
                    Next
                End If
                RunCommand(cmd, doneToken, st.CurCmd)
            End Using
            If ChangesProcedures.IsMatch(st.Sql) Then Formals.Clear()
        Next
    End Sub

    ' Writes every result set of the command and, for DML (curCmd C3 insert, C4 delete, C5 update), its row count.
    Private Sub RunCommand(cmd As MySqlCommand, doneToken As Byte, curCmd As Integer)
        Dim affected As Integer, sets = 0
        Running = cmd : LastSql = cmd.CommandText
        Try
            Using r = cmd.ExecuteReader()
                Do
                    If r.FieldCount > 0 Then WriteResultSet(r, doneToken) : sets += 1
                Loop While r.NextResult()
                affected = r.RecordsAffected
            End Using
        Finally
            Running = Nothing
        End Try
        If curCmd <> 0 AndAlso affected >= 0 Then
            Done(doneToken, &H10, curCmd, affected)
        ElseIf sets = 0 Then
            Done(doneToken, 0, 0, 0)
        End If
    End Sub

    Private Sub Rpc(msg As Byte())
        Dim pos = HeadersLength(msg)
        Dim nameLen = BitConverter.ToUInt16(msg, pos) : pos += 2
        Dim name As String
        If nameLen = &HFFFF Then
            ' Only procedure number 10 maps to a name. Any other number becomes a name such as #11
            ' and is looked up as a MariaDB procedure, while SQL Server maps these numbers to its
            ' own system procedures.
            name = If(BitConverter.ToUInt16(msg, pos) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(msg, pos)) : pos += 2
        Else
            name = Encoding.Unicode.GetString(msg, pos, nameLen * 2) : pos += nameLen * 2
        End If
        pos += 2
        Dim params As New List(Of MySqlParameter)
        While pos < msg.Length
            Dim pn = Encoding.Unicode.GetString(msg, pos + 1, msg(pos) * 2) : pos += 1 + msg(pos) * 2
            ' The option flags and each parameter's status byte are skipped. An output parameter
            ' is therefore sent like an input, whereas SQL Server returns its value to the client.
            pos += 1
            params.Add(New MySqlParameter(pn, TdsValue.Read(msg, pos)))
        End While
        If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' The second parameter, which holds the parameter declarations, is dropped. Each value
            ' keeps the type TdsValue.Read gave it, while SQL Server types the parameters by that
            ' declaration.
            RunBatch(CStr(params(0).Value), params.Skip(2).ToList(), &HFF)
        Else
            CallProcedure(name, params)
        End If
        FlushDone(1)
        ' The return status is always 0, and no output parameter values follow. SQL Server sends
        ' the procedure's actual return code and a return-value token for each output parameter.
        W.Write(CByte(&H79)) : W.Write(0)
        Done(&HFE, 0, 0, 0)
    End Sub

    ' Each procedure's name and parameter list by database and name, as looked up on its first call; all are
    ' dropped when a statement here creates, drops or alters one, and an entry when its call finds it out of date.
    Private Shared ReadOnly Formals As New Concurrent.ConcurrentDictionary(Of String, Tuple(Of String, List(Of String())))
    Private Shared ReadOnly ChangesProcedures As New Regex("^\s*(CREATE|DROP|ALTER)\b[^(]*\b(PROC|DATABASE|SCHEMA)", RegexOptions.IgnoreCase)

    ' Calls the MariaDB procedure of that name, binding the parameters by name to its parameter list;
    ' one a caller doesn't pass arrives as NULL. Names compare without trailing blanks, as identifiers do in SQL Server.
    Private Sub CallProcedure(name As String, params As List(Of MySqlParameter))
        name = name.Split("."c).Last().Trim("["c, "]"c)
        Dim key = CurrentDb.ToLowerInvariant() & "." & name.ToLowerInvariant(), entry As Tuple(Of String, List(Of String()))
        Dim cached = Formals.TryGetValue(key, entry)
        If Not cached Then
            Dim known As Boolean, formal As New List(Of String()), found As String = name
            Using cmd As New MySqlCommand("SELECT r.ROUTINE_NAME, p.PARAMETER_NAME, p.DATA_TYPE, p.PARAMETER_MODE FROM information_schema.ROUTINES r " &
                                          "LEFT JOIN information_schema.PARAMETERS p ON p.SPECIFIC_SCHEMA = r.ROUTINE_SCHEMA AND p.SPECIFIC_NAME = r.ROUTINE_NAME AND p.ORDINAL_POSITION > 0 " &
                                          "WHERE r.ROUTINE_SCHEMA = DATABASE() AND r.ROUTINE_NAME = @n AND r.ROUTINE_TYPE = 'PROCEDURE' ORDER BY p.ORDINAL_POSITION", Db)
                cmd.Parameters.AddWithValue("@n", name)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        known = True : found = r.GetString(0)
                        If Not r.IsDBNull(1) Then formal.Add({r.GetString(1), r.GetString(2).ToLowerInvariant(), r.GetString(3)})
                    End While
                End Using
            End Using
            If Not known Then Throw New SqlServerError(2812, "Could not find stored procedure '" & name & "'.")
            entry = Tuple.Create(found, formal)
            Formals(key) = entry
        End If
        Try
            CallWith(entry.Item1, entry.Item2, params)
        Catch ex As Exception When cached AndAlso (TypeOf ex Is SqlServerError OrElse (TypeOf ex Is MySqlException AndAlso
            {1305, 1318}.Contains(CType(ex, MySqlException).Number) AndAlso Regex.IsMatch(ex.Message, "\." & Regex.Escape(entry.Item1) & "[ ;]", RegexOptions.IgnoreCase)))
            ' Changed outside (e.g. a file loaded through mysql): look it up again and call once more.
            Formals.TryRemove(key, Nothing)
            CallProcedure(name, params)
        End Try
    End Sub

    Private Sub CallWith(found As String, formal As List(Of String()), params As List(Of MySqlParameter))
        For Each p In params
            Dim pn = p.ParameterName.TrimStart("@"c).TrimEnd()
            If Not formal.Any(Function(f) f(0).Equals(pn, StringComparison.OrdinalIgnoreCase)) Then
                Throw New SqlServerError(8145, p.ParameterName & " is not a parameter for procedure " & found & ".")
            End If
        Next
        Using cmd As New MySqlCommand()
            cmd.Connection = Db
            Dim args As New List(Of String)
            For i = 0 To formal.Count - 1
                Dim f = formal(i)
                If f(2) <> "IN" Then args.Add("@__out" & i) : Continue For
                Dim given = params.FirstOrDefault(Function(p) p.ParameterName.TrimStart("@"c).TrimEnd().Equals(f(0), StringComparison.OrdinalIgnoreCase))
                args.Add("@__p" & i)
                cmd.Parameters.AddWithValue("@__p" & i, If(given Is Nothing, DBNull.Value, TdsValue.AsSqlServerWould(given.Value, f(1))))
            Next
            cmd.CommandText = "CALL `" & found & "`(" & String.Join(", ", args) & ")"
            RunCommand(cmd, &HFF, &HC5)
        End Using
    End Sub
#End Region

#Region "Result sets"
    Private Sub WriteResultSet(r As MySqlDataReader, doneToken As Byte)
        Dim n = r.FieldCount
        Dim schema = r.GetColumnSchema()
        Dim rows As New List(Of Object())
        While r.Read()
            Dim v(n - 1) As Object
            For i = 0 To n - 1
                v(i) = If(r.IsDBNull(i), Nothing, r.GetValue(i))
            Next
            rows.Add(v)
        End While
        Dim kinds(n - 1) As Col, sizes(n - 1) As Integer, scales(n - 1) As Byte
        W.Write(CByte(&H81)) : W.Write(CUShort(n))
        For i = 0 To n - 1
            Dim c = CType(schema(i), MySqlDbColumn), t = r.GetFieldType(i), k = i
            Dim values = rows.Select(Function(x) x(k)).Where(Function(x) x IsNot Nothing)
            If t Is GetType(Boolean) OrElse (c.ProviderType = MySqlDbType.Bit AndAlso c.ColumnSize = 1) Then
                kinds(i) = Col.Bit
            ElseIf {GetType(SByte), GetType(Byte), GetType(Short), GetType(UShort), GetType(Integer)}.Contains(t) Then
                kinds(i) = Col.Int
            ElseIf {GetType(UInteger), GetType(Long), GetType(ULong)}.Contains(t) Then
                ' A computed count or identity is an int in SQL Server.
                kinds(i) = If(String.IsNullOrEmpty(c.BaseColumnName) AndAlso values.All(Function(x) CDec(x) <= Integer.MaxValue AndAlso CDec(x) >= Integer.MinValue), Col.Int, Col.BigInt)
            ElseIf t Is GetType(Decimal) Then
                kinds(i) = Col.Dec : scales(i) = CByte(Math.Min(If(c.NumericScale, 0), 18))
            ElseIf t Is GetType(Single) OrElse t Is GetType(Double) Then
                kinds(i) = Col.Float
            ElseIf t Is GetType(Date) Then
                kinds(i) = Col.DateTime
            ElseIf t Is GetType(Byte()) Then
                kinds(i) = Col.Binary
                sizes(i) = Math.Max(1, Math.Max(If(c.ColumnSize, 1), values.Select(Function(x) CType(x, Byte()).Length).DefaultIfEmpty(0).Max()))
                If sizes(i) > 8000 Then sizes(i) = &HFFFF
            Else
                ' All remaining columns go out as one Unicode text type with one fixed collation,
                ' and sizes are taken from the buffered values. SQL Server reports each column's
                ' declared type, length and collation.
                kinds(i) = Col.Text
                sizes(i) = Math.Max(1, Math.Max(If(c.ColumnSize, 1), values.Select(Function(x) TdsValue.Text(x).Length).DefaultIfEmpty(0).Max()))
                sizes(i) = If(sizes(i) > 4000, &HFFFF, sizes(i) * 2)
            End If
            ' Every column gets the same flags, and decimals are always declared with precision
            ' 38. SQL Server sends each column's own nullability, identity and precision.
            W.Write(0) : W.Write(CUShort(1))
            Select Case kinds(i)
                Case Col.Int : W.Write(New Byte() {&H26, 4})
                Case Col.BigInt : W.Write(New Byte() {&H26, 8})
                Case Col.Bit : W.Write(New Byte() {&H68, 1})
                Case Col.Float : W.Write(New Byte() {&H6D, 8})
                Case Col.Dec : W.Write(New Byte() {&H6A, 17, 38, scales(i)})
                Case Col.DateTime : W.Write(New Byte() {&H6F, 8})
                Case Col.Binary : W.Write(CByte(&HA5)) : W.Write(CUShort(sizes(i)))
                Case Col.Text : W.Write(CByte(&HE7)) : W.Write(CUShort(sizes(i))) : W.Write(Collation)
            End Select
            BVarChar(r.GetName(i))
        Next
        For Each v In rows
            W.Write(CByte(&HD1))
            For i = 0 To n - 1
                TdsValue.Write(W, kinds(i), sizes(i), scales(i), v(i))
            Next
        Next
        Done(doneToken, &H10, &HC1, rows.Count)
    End Sub
#End Region
End Class

' An error that SQL Server itself would raise, with its number.
Public Class SqlServerError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class
