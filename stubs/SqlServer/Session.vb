' Stand-in for Microsoft SQL Server (part of the TDS listener): one client connection. It logs the client in, keeps
' its own PostgreSQL connection (so transactions and locks are per connection), runs SQL batches, RPC calls
' (sp_executesql and stored procedures by name) and transaction-manager requests, and answers with TDS tokens.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports Npgsql
Imports NpgsqlTypes

''' <summary>An error to send to the client as an ERROR token.</summary>
Public Class TdsError
    Inherits Exception
    Public Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Public Class Session
    Private ReadOnly _settings As Settings
    Private ReadOnly _w As TdsWriter
    Private ReadOnly _r As TdsReader
    Private _pg As NpgsqlConnection
    Private _database As String = "master"

    ' session state (cleared by RESETCONNECTION)
    Private _inTran As Boolean
    Private _tranId As Long
    Private Shared _tranCounter As Long
    Private _identityInsert As String

    ' reply state: the last DONE is held back until it is known whether more follows
    Private _pending As (Token As Byte, Status As UShort, Cmd As UShort, Count As Long)?
    Private _inRpc As Boolean

    ''' <summary>Text of the first error of the last batch (used when loading the schema and the seed).</summary>
    Public LastError As String
    Private _isScript As Boolean

    Public Sub New(settings As Settings, stream As Stream)
        _settings = settings
        _w = New TdsWriter(stream)
        _r = New TdsReader(stream)
    End Sub

    ''' <summary>A session without a client, used to run the schema and seed files.</summary>
    Public Shared Function ForScript(settings As Settings, pg As NpgsqlConnection) As Session
        Dim s As New Session(settings, Stream.Null)
        s._pg = pg
        s._isScript = True
        s._database = settings.Database
        Return s
    End Function

    ' =============== connection loop ===============

    Public Sub Run()
        Try
            Dim msg = _r.ReadMessage()
            If msg Is Nothing Then Return
            If msg.PacketType = PT_PRELOGIN Then
                _w.PreLoginReply()
                _w.Flush()
                msg = _r.ReadMessage()
                If msg Is Nothing Then Return
            End If
            If msg.PacketType <> PT_LOGIN7 OrElse Not Login(msg.Data) Then Return
            Do
                msg = _r.ReadMessage()
                If msg Is Nothing Then Exit Do
                Handle(msg)
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine("session error: " & ex.ToString())
        Finally
            If _pg IsNot Nothing Then _pg.Dispose()
        End Try
    End Sub

    Private Function Login(data As Byte()) As Boolean
        Dim p As New TdsParser(data)
        Dim readField = Function(offPos As Integer) As String
                    p.Pos = offPos
                    Dim off = p.U16()
                    Dim len = p.U16()
                    p.Pos = off
                    Return p.Unicode(len)
                End Function
        p.Pos = 8
        Dim packetSize = p.I32()
        Dim user = readField(40)
        p.Pos = 44
        Dim pwOff = p.U16()
        Dim pwLen = p.U16()
        Dim pw(pwLen * 2 - 1) As Byte
        For i = 0 To pw.Length - 1
            Dim b = data(pwOff + i) Xor &HA5
            pw(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        Dim password = Encoding.Unicode.GetString(pw)
        Dim database = readField(68)
        If packetSize >= 512 AndAlso packetSize <= 32767 Then _w.PacketSize = packetSize

        If user <> _settings.Login OrElse password <> _settings.Password Then
            _w.Error(18456, 1, 14, "Login failed for user '" & user & "'.")
            _w.Done(TOK_DONE, DONE_ERROR, 0, 0)
            _w.Flush()
            Return False
        End If
        Try
            ' The PostgreSQL connection always opens the configured database, and the database
            ' named in the login only goes into the ENVCHANGE reply below, whereas SQL Server
            ' switches the session to the requested database or fails the login.
            _pg = New NpgsqlConnection(_settings.PgConnection(_settings.Database))
            _pg.Open()
        Catch ex As Exception
            _w.Error(4060, 1, 11, "Cannot open database """ & database & """ requested by the login: " & ex.Message)
            _w.Done(TOK_DONE, DONE_ERROR, 0, 0)
            _w.Flush()
            Return False
        End Try
        _database = If(database = "", _settings.Database, database)
        _w.EnvDatabase(_database, "master")
        _w.EnvCollation()
        _w.EnvLanguage("us_english")
        _w.LoginAck("Microsoft SQL Server")
        _w.EnvPacketSize(_w.PacketSize)
        _w.Done(TOK_DONE, DONE_FINAL, 0, 0)
        _w.Flush()
        Return True
    End Function

    Private Sub Handle(msg As TdsMessage)
        If (msg.Status And (ST_RESETCONNECTION Or ST_RESETCONNECTIONSKIPTRAN)) <> 0 Then ResetSession((msg.Status And ST_RESETCONNECTIONSKIPTRAN) <> 0)
        Dim p As New TdsParser(msg.Data)
        Try
            Select Case msg.PacketType
                Case PT_SQLBATCH
                    p.AllHeaders()
                    Dim text = Encoding.Unicode.GetString(p.Rest())
                    _inRpc = False
                    ExecuteBatch(text, New Dictionary(Of String, Object))
                Case PT_RPC
                    p.AllHeaders()
                    _inRpc = True
                    Do
                        ExecuteRpc(p)
                        If p.AtEnd Then Exit Do
                        Dim sep = p.U8()
                        If sep <> &HFF AndAlso sep <> &H80 Then Exit Do
                        If p.AtEnd Then Exit Do
                    Loop
                    FlushPending(False)
                Case PT_TRANSMGR
                    p.AllHeaders()
                    TransactionRequest(p)
                Case Else
                    ' An attention (cancel) packet also ends up here and gets an error reply,
                    ' while SQL Server stops the running request and acknowledges the cancel with
                    ' a DONE token.
                    _w.Error(50000, 1, 16, "Packet type " & msg.PacketType & " is not supported by the SQL Server stand-in.")
                    _w.Done(TOK_DONE, DONE_ERROR, 0, 0)
            End Select
        Catch ex As Exception
            _pending = Nothing
            _w.Error(50000, 1, 16, ex.Message)
            _w.Done(TOK_DONE, DONE_ERROR, 0, 0)
        End Try
        _w.Flush()
    End Sub

    ''' <summary>
    ''' Resets only the transaction and the IDENTITY_INSERT table, while SQL Server's connection
    ''' reset also drops temporary objects and restores the database and SET options.
    ''' </summary>
    Private Sub ResetSession(keepTran As Boolean)
        If _inTran AndAlso Not keepTran Then
            Try
                PgExec("ROLLBACK")
            Catch
            End Try
            _inTran = False
        End If
        _identityInsert = Nothing
        _w.EnvResetAck()
    End Sub

    ' =============== transactions ===============

    Private Sub TransactionRequest(p As TdsParser)
        Dim kind = p.U16()
        Select Case kind
            ' Only begin, commit and rollback are handled. Save-transaction and
            ' distributed-transaction requests, which SQL Server accepts, raise error 50000 here.
            Case 5 ' begin
                BeginTran()
            Case 7, 8 ' commit, rollback
                EndTran(kind = 7)
            Case Else
                Throw New TdsError(50000, "Transaction request " & kind & " is not supported by the SQL Server stand-in.")
        End Select
        _w.Done(TOK_DONE, If(_inTran, DONE_INXACT, DONE_FINAL), 0, 0)
    End Sub

    Private Sub BeginTran()
        If _inTran Then Return
        ' The isolation level carried in the begin request is never read, so the transaction
        ' always runs at read committed, while SQL Server applies the level the request gives.
        PgExec("BEGIN ISOLATION LEVEL READ COMMITTED")
        _inTran = True
        _tranId = Threading.Interlocked.Increment(_tranCounter)
        _w.EnvBeginTran(_tranId)
    End Sub

    Private Sub EndTran(commit As Boolean)
        If Not _inTran Then
            If commit Then Throw New TdsError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
            Throw New TdsError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        End If
        _inTran = False
        PgExec(If(commit, "COMMIT", "ROLLBACK"))
        If commit Then _w.EnvCommitTran(_tranId) Else _w.EnvRollbackTran(_tranId)
    End Sub

    Private Sub PgExec(sql As String)
        Using c As New NpgsqlCommand(sql, _pg)
            c.ExecuteNonQuery()
        End Using
    End Sub

    ' =============== RPC ===============

    Private Sub ExecuteRpc(p As TdsParser)
        Dim nameLen = p.U16()
        Dim procName As String
        If nameLen = &HFFFF Then
            Dim id = p.U16()
            ' Procedure IDs other than 10 become "#id" names that CallProcedure then tries to run,
            ' so sp_prepare, sp_execute and the other system procedures sent by ID fail, where SQL
            ' Server runs them.
            procName = If(id = 10, "sp_executesql", "#" & id)
        Else
            procName = p.Unicode(nameLen)
        End If
        p.U16() ' option flags
        Dim pars As New List(Of TdsValue)
        While Not p.AtEnd
            Dim peek = p.U8()
            p.Pos -= 1
            If peek = &HFF OrElse peek = &H80 Then Exit While
            pars.Add(p.Param())
        End While

        Dim plain = procName.Replace("[", "").Replace("]", "")
        If plain.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then plain = plain.Substring(4)
        Dim ok As Boolean
        If plain.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Dim stmt = CStr(pars(0).Value)
            Dim vars As New Dictionary(Of String, Object)
            ' Starts at 2 because parameter 1 is the @params declaration, which is never parsed.
            ' Values keep the untyped form ToPgParam gives them, whereas SQL Server converts each
            ' to its declared type.
            For i = 2 To pars.Count - 1
                vars(pars(i).Name.ToLowerInvariant()) = pars(i).Value
            Next
            ok = RunStatements(stmt, vars)
        Else
            ok = CallProcedure(plain, pars)
        End If
        FlushPending(True)
        ' A successful call always reports status 0, not the value the procedure returns as SQL
        ' Server does.
        _w.ReturnStatus(If(ok, 0, -6))
        _pending = (TOK_DONEPROC, If(ok, DONE_FINAL, DONE_ERROR), CUShort(0), 0L)
    End Sub

    Private Function CallProcedure(name As String, pars As List(Of TdsValue)) As Boolean
        _lastSql = Nothing
        Try
            Dim args As New List(Of String)
            Dim vars As New Dictionary(Of String, Object)
            Dim order As New List(Of String)
            For Each p In pars
                If p.Name = "" Then Continue For
                Dim key = p.Name.ToLowerInvariant()
                vars(key) = p.Value
                order.Add(key)
                args.Add(VarName(p.Name) & " => $" & order.Count)
            Next
            RunSql("CALL " & QuoteName(name) & "(" & String.Join(", ", args) & ")", order, vars, 0)
            Return True
        Catch ex As Exception
            SendError(ex)
            Return False
        End Try
    End Function

    ' =============== batches ===============

    Public Sub ExecuteBatch(text As String, vars As Dictionary(Of String, Object))
        Dim ok = RunStatements(text, vars)
        If Not ok Then
            _pending = (TOK_DONE, DONE_ERROR, CUShort(0), 0L)
        ElseIf Not _pending.HasValue Then
            _pending = (TOK_DONE, DONE_FINAL, CUShort(0), 0L)
        End If
        FlushPending(False)
    End Sub

    ''' <summary>Writes the held DONE; as the last one of a batch it has no MORE bit.</summary>
    Private Sub FlushPending(more As Boolean)
        If _pending.HasValue Then
            Dim d = _pending.Value
            Dim st = d.Status
            If more Then st = st Or DONE_MORE
            If _inTran Then st = st Or DONE_INXACT
            _w.Done(d.Token, st, d.Cmd, d.Count)
            _pending = Nothing
        End If
    End Sub

    Private Sub Hold(cmd As UShort, count As Long, withCount As Boolean)
        FlushPending(True)
        Dim st As UShort = 0
        If withCount Then st = st Or DONE_COUNT
        _pending = (If(_inRpc, TOK_DONEINPROC, TOK_DONE), st, cmd, count)
    End Sub

    ''' <summary>Parses and runs the statements of a batch; on an error sends it and returns False.</summary>
    Private Function RunStatements(text As String, vars As Dictionary(Of String, Object)) As Boolean
        LastError = Nothing
        _lastSql = Nothing
        Dim errors As IList(Of ParseError) = Nothing
        Dim script = Parse(text, errors)
        If errors IsNot Nothing AndAlso errors.Count > 0 Then
            Dim e = errors(0)
            SendError(New TdsError(102, "Incorrect syntax (line " & e.Line & "): " & e.Message))
            Return False
        End If
        Try
            For Each b In script.Batches
                For Each s In b.Statements
                    RunStatement(s, vars)
                Next
            Next
            Return True
        Catch ex As Exception
            SendError(ex)
            Return False
        End Try
    End Function

    Private Sub SendError(ex As Exception)
        Dim number = 50000
        Dim msg = ex.Message
        Dim pe = TryCast(ex, PostgresException)
        If pe IsNot Nothing Then
            msg = pe.MessageText
            If pe.Detail IsNot Nothing AndAlso pe.SqlState.StartsWith("23") Then msg &= " " & pe.Detail
        ElseIf TypeOf ex Is TdsError Then
            number = DirectCast(ex, TdsError).Number
        End If
        If LastError Is Nothing Then LastError = msg
        If _r IsNot Nothing AndAlso _database <> "" AndAlso Not _isScript Then Console.Error.WriteLine("error " & number & ": " & msg & If(_lastSql IsNot Nothing, " [" & _lastSql & "]", ""))
        _lastSql = Nothing
        FlushPending(True)
        _w.Error(number, 1, 16, msg)
    End Sub

    Private Function InsertTableOf(s As TSqlStatement) As String
        Dim ins = TryCast(s, InsertStatement)
        If ins Is Nothing Then Return Nothing
        Dim t = TryCast(ins.InsertSpecification.Target, NamedTableReference)
        If t Is Nothing Then Return Nothing
        Return ObjName(t.SchemaObject)
    End Function

    Private Sub RunStatement(s As TSqlStatement, vars As Dictionary(Of String, Object))
        Select Case True
            Case TypeOf s Is SetIdentityInsertStatement
                Dim si = DirectCast(s, SetIdentityInsertStatement)
                Dim table = ObjName(si.Table)
                If si.IsOn Then
                    _identityInsert = table
                Else
                    SyncIdentity(table)
                    _identityInsert = Nothing
                End If
                Hold(0, 0, False)
            Case TypeOf s Is CreateProcedureStatement
                RunDdl(New Renderer(s).ProcedureText(DirectCast(s, ProcedureStatementBody)))
            Case TypeOf s Is FunctionStatementBody
                RunDdl(New Renderer(s).FunctionText(DirectCast(s, FunctionStatementBody)))
            Case TypeOf s Is CreateTableStatement, TypeOf s Is ViewStatementBody
                Dim r = New Renderer(s)
                RunDdl(r.Render(s))
                For Each a In r.After
                    RunDdl(a)
                Next
            Case Else
                Dim r = New Renderer(s)
                Dim sql = r.Render(s)
                Dim cmd As UShort = 0
                If TypeOf s Is SelectStatement Then cmd = &HC1
                If TypeOf s Is InsertStatement Then cmd = &HC3
                If TypeOf s Is DeleteStatement Then cmd = &HC4
                If TypeOf s Is UpdateStatement Then cmd = &HC5
                RunSql(sql, r.Params, vars, cmd)
                Dim insTable = InsertTableOf(s)
                If insTable IsNot Nothing AndAlso insTable = _identityInsert Then SyncIdentity(insTable)
        End Select
    End Sub

    Private Sub SyncIdentity(table As String)
        Using c As New NpgsqlCommand("SELECT a.attname FROM pg_attribute a WHERE a.attrelid = to_regclass($1) AND a.attidentity <> '' AND a.attnum > 0", _pg)
            c.Parameters.Add(New NpgsqlParameter() With {.Value = QuoteName(table)})
            Dim col = TryCast(c.ExecuteScalar(), String)
            If col Is Nothing Then Return
            PgExec("SELECT setval(pg_get_serial_sequence('" & QuoteName(table).Replace("'", "''") & "', '" & col.Replace("'", "''") & "'), " &
                   "coalesce((SELECT max(" & QuoteName(col) & ") FROM " & QuoteName(table) & "), 0) + 1, false)")
        End Using
    End Sub

    Private Sub RunDdl(sql As String)
        RunSql(sql, New List(Of String), New Dictionary(Of String, Object), 0)
        Types.Invalidate()
    End Sub

    ' =============== running SQL on PostgreSQL ===============

    Private Function MakeCommand(sql As String, names As List(Of String), vars As Dictionary(Of String, Object)) As NpgsqlCommand
        Dim c As New NpgsqlCommand(sql, _pg)
        For Each n In names
            Dim v As Object = Nothing
            If Not vars.TryGetValue(n, v) Then Throw New TdsError(137, "Must declare the scalar variable """ & n & """.")
            c.Parameters.Add(ToPgParam(v))
        Next
        Return c
    End Function

    ''' <summary>Values go as untyped text, so PostgreSQL types them from where they stand (as SQL Server converts them).</summary>
    Private Shared Function ToPgParam(v As Object) As NpgsqlParameter
        Dim p As New NpgsqlParameter()
        If v Is Nothing OrElse TypeOf v Is DBNull Then
            p.NpgsqlDbType = NpgsqlDbType.Unknown
            p.Value = DBNull.Value
            Return p
        End If
        If TypeOf v Is Byte() Then
            p.NpgsqlDbType = NpgsqlDbType.Bytea
            p.Value = v
            Return p
        End If
        Dim s As String
        Select Case True
            Case TypeOf v Is Boolean : s = If(CBool(v), "1", "0")
            Case TypeOf v Is DateTime : s = DirectCast(v, DateTime).ToString("yyyy-MM-dd HH:mm:ss.ffffff", CultureInfo.InvariantCulture)
            Case TypeOf v Is IFormattable : s = DirectCast(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Case Else : s = v.ToString()
        End Select
        p.NpgsqlDbType = NpgsqlDbType.Unknown
        p.Value = s
        Return p
    End Function

    Private _lastSql As String

    ''' <summary>Runs one PostgreSQL statement and sends its result set or row count. Inside a transaction a
    ''' savepoint keeps the transaction usable after an error, as SQL Server does.</summary>
    Private Sub RunSql(sql As String, names As List(Of String), vars As Dictionary(Of String, Object), curCmd As UShort)
        _lastSql = sql
        If _inTran Then PgExec("SAVEPOINT tsql_stmt")
        Try
            Using c = MakeCommand(sql, names, vars)
                Using rd = c.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then
                            Hold(If(curCmd = 0, CUShort(&HC1), curCmd), SendResultSet(rd), True)
                        Else
                            Hold(curCmd, Math.Max(rd.RecordsAffected, 0), curCmd <> 0 AndAlso curCmd <> &HC1)
                        End If
                    Loop While rd.NextResult()
                End Using
            End Using
            If _inTran Then PgExec("RELEASE SAVEPOINT tsql_stmt")
        Catch ex As PostgresException When _inTran
            Try
                PgExec("ROLLBACK TO SAVEPOINT tsql_stmt")
            Catch
            End Try
            Throw
        End Try
    End Sub

    Private Function SendResultSet(rd As NpgsqlDataReader) As Integer
        Dim n = rd.FieldCount
        Dim rows As New List(Of Object())
        While rd.Read()
            Dim vals(n - 1) As Object
            For i = 0 To n - 1
                Try
                    vals(i) = If(rd.IsDBNull(i), Nothing, rd.GetValue(i))
                Catch ex As InvalidCastException
                    vals(i) = rd.GetFieldValue(Of String)(i)
                Catch ex As OverflowException
                    vals(i) = rd.GetFieldValue(Of String)(i)
                End Try
            Next
            rows.Add(vals)
        End While
        Dim schema = rd.GetColumnSchema()
        Dim cols(n - 1) As ColumnInfo
        For i = 0 To n - 1
            Dim sc = schema(i)
            cols(i) = Types.Describe(rd.GetName(i), rd.GetDataTypeName(i), sc.TableOID, If(sc.ColumnAttributeNumber, CShort(0)), rows.Select(Function(r) r(i)))
        Next
        Types.WriteMetadata(_w, cols)
        For Each r In rows
            _w.U8(&HD1)
            For i = 0 To n - 1
                Types.WriteValue(_w, cols(i), r(i))
            Next
        Next
        Return rows.Count
    End Function
End Class
