' SQL Server stand-in (not the real server): the TDS 7.x front end. It listens on 127.0.0.1, answers
' PRELOGIN and LOGIN7, and runs SQL batches, sp_executesql RPCs and transaction manager requests through a
' SqlSession of the T-SQL engine, one session per connection.
Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Public Class TdsServer
    Private ReadOnly _engine As SqlEngine
    Private ReadOnly _listener As TcpListener
    Private _nextSpid As Integer = 50

    Public Sub New(engine As SqlEngine, port As Integer)
        _engine = engine
        ' The listener binds only to the loopback address, so only clients on the same machine can
        ' connect. SQL Server can also accept connections from other machines.
        _listener = New TcpListener(IPAddress.Loopback, port)
    End Sub

    ''' <summary>Starts listening; returns the bound port.</summary>
    Public Function Start() As Integer
        _listener.Start()
        Return DirectCast(_listener.LocalEndpoint, IPEndPoint).Port
    End Function

    ''' <summary>Accepts connections forever, serving each one on its own thread.</summary>
    Public Sub AcceptLoop()
        Do
            Dim client = _listener.AcceptTcpClient()
            client.NoDelay = True
            Dim connection As New TdsConnection(_engine, client, Interlocked.Increment(_nextSpid))
            Dim t As New Thread(AddressOf connection.Serve) With {.IsBackground = True, .Name = "tds-" & connection.Spid}
            t.Start()
        Loop
    End Sub
End Class

Friend Class TdsConnection
    Private Const PacketSqlBatch As Byte = 1
    Private Const PacketRpc As Byte = 3
    Private Const PacketReply As Byte = 4
    Private Const PacketAttention As Byte = 6
    Private Const PacketTransactionManager As Byte = 14
    Private Const PacketLogin7 As Byte = 16
    Private Const PacketPrelogin As Byte = 18
    Private Const StatusResetConnection As Byte = &H8
    Private Const StatusResetConnectionSkipTran As Byte = &H10
    Private Const LoginPacketSize As Integer = 4096

    Private ReadOnly _engine As SqlEngine
    Private ReadOnly _client As TcpClient
    Public ReadOnly Spid As Integer
    Private ReadOnly _serverName As String = Environment.MachineName
    Private _stream As NetworkStream
    Private _packetSize As Integer = LoginPacketSize
    Private _packetId As Byte = 1
    Private _session As SqlSession
    Private _loginDatabase As String
    Private _database As String
    Private _inTransaction As Boolean
    Private _transactionId As Long

    Public Sub New(engine As SqlEngine, client As TcpClient, spid As Integer)
        _engine = engine
        _client = client
        Me.Spid = spid
    End Sub

    Public Sub Serve()
        Try
            _stream = _client.GetStream()
            Dim reader As New TdsPacketReader(_stream)
            Do
                Dim message = reader.ReadMessage()
                If message Is Nothing Then Exit Do
                If Not Handle(message) Then Exit Do
            Loop
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
            ' client went away
        Catch ex As Exception
            Console.Error.WriteLine("tds connection " & Spid & ": " & ex.ToString())
        Finally
            CloseSession()
            Try
                _client.Close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>Answers one client message; False closes the connection.</summary>
    Private Function Handle(message As TdsMessage) As Boolean
        Select Case message.Type
            Case PacketPrelogin
                SendPreloginReply()
            Case PacketLogin7
                Return HandleLogin(message)
            Case PacketSqlBatch, PacketRpc, PacketTransactionManager
                Dim out As New TdsWriter
                Try
                    If _session Is Nothing Then Throw New SqlEngineException(18456, "Login failed: no LOGIN7 received.", 14)
                    If (message.Status And (StatusResetConnection Or StatusResetConnectionSkipTran)) <> 0 Then
                        ResetSession((message.Status And StatusResetConnectionSkipTran) <> 0)
                    End If
                    Select Case message.Type
                        Case PacketSqlBatch : HandleBatch(message, out)
                        Case PacketRpc : HandleRpc(message, out)
                        Case Else : HandleTransaction(message, out)
                    End Select
                Catch ex As Exception
                    ' A request that could not be read or run as a whole: report it, keep the connection.
                    out = New TdsWriter
                    WriteError(out, ex)
                    out.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneError, 0, 0)
                End Try
                Send(out)
            Case PacketAttention
                Dim out As New TdsWriter
                ' The attention gets an immediate DONE with the attention flag. Each request has
                ' already run to completion before the next message is read, so nothing is
                ' cancelled here, unlike SQL Server, which stops the request still running.
                out.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneAttn, 0, 0)
                Send(out)
            Case Else
                Console.Error.WriteLine("tds connection " & Spid & ": unsupported packet type " & message.Type)
                Return False
        End Select
        Return True
    End Function

    Private Sub Send(out As TdsWriter)
        out.Send(_stream, PacketReply, _packetSize, Spid, _packetId)
    End Sub

    ' ---- PRELOGIN / LOGIN7 ----
    Private Sub SendPreloginReply()
        ' Options: VERSION, ENCRYPTION (not supported: no TLS), INSTOPT, THREADID (empty), MARS (off).
        Dim version As Byte() = {14, 0, &HC, &H1C, 0, 0}
        Dim options As New List(Of KeyValuePair(Of Byte, Byte()))
        options.Add(New KeyValuePair(Of Byte, Byte())(0, version))
        options.Add(New KeyValuePair(Of Byte, Byte())(1, New Byte() {2}))
        options.Add(New KeyValuePair(Of Byte, Byte())(2, New Byte() {0}))
        options.Add(New KeyValuePair(Of Byte, Byte())(3, New Byte() {}))
        options.Add(New KeyValuePair(Of Byte, Byte())(4, New Byte() {0}))
        Dim out As New TdsWriter
        Dim offset = options.Count * 5 + 1
        For Each o In options
            out.WriteByte(o.Key)
            out.WriteByte(offset >> 8) : out.WriteByte(offset And &HFF)
            out.WriteByte(o.Value.Length >> 8) : out.WriteByte(o.Value.Length And &HFF)
            offset += o.Value.Length
        Next
        out.WriteByte(&HFF)
        For Each o In options
            out.WriteBytes(o.Value)
        Next
        Send(out)
    End Sub

    Private Function HandleLogin(message As TdsMessage) As Boolean
        Dim data = message.Data
        Dim r As New TdsReader(data)
        r.ReadInt32() ' length
        r.ReadUInt32() ' TDS version
        Dim requestedPacketSize = r.ReadInt32()
        Dim loginString = Function(at As Integer) As String
                              Dim p As New TdsReader(data, at)
                              Dim offset = p.ReadUInt16()
                              Dim chars = p.ReadUInt16()
                              If chars = 0 OrElse offset + chars * 2 > data.Length Then Return ""
                              Return New TdsReader(data, offset).ReadUnicode(chars)
                          End Function
        Dim userName = loginString(40) ' user and password are not checked: any login is accepted
        Dim appName = loginString(48)
        Dim database = loginString(68).Trim().Trim("["c, "]"c)
        If database = "" Then database = "master"

        Dim out As New TdsWriter
        Try
            If Not _engine.DatabaseExists(database) Then
                Throw New SqlEngineException(4060, "Cannot open database """ & database & """ requested by the login. The login failed.", 11)
            End If
            _session = _engine.OpenSession(database)
        Catch ex As Exception
            WriteError(out, ex)
            out.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneError, 0, 0)
            Send(out)
            Return False
        End Try
        _loginDatabase = database
        _database = database

        Dim newPacketSize = If(requestedPacketSize <= 0, LoginPacketSize, Math.Max(512, Math.Min(32767, requestedPacketSize)))
        out.WriteEnvChange(1, database, "master")
        out.WriteMessage(False, 5701, 2, 0, "Changed database context to '" & database & "'.", _serverName, 1)
        out.WriteEnvChangeBinary(7, TdsWriter.Collation, New Byte() {})
        out.WriteEnvChange(2, "us_english", "")
        out.WriteMessage(False, 5703, 1, 0, "Changed language setting to us_english.", _serverName, 1)
        Dim ack As New TdsWriter
        ack.WriteByte(1) ' SQL_TSQL
        ack.WriteBytes(New Byte() {&H74, 0, 0, 4}) ' TDS 7.4
        ack.WriteBVarChar("SQL Server stand-in")
        ack.WriteBytes(New Byte() {14, 0, &HC, &H1C}) ' 14.0.3100
        out.WriteToken(TdsWriter.TokenLoginAck, ack)
        out.WriteEnvChange(4, newPacketSize.ToString(Globalization.CultureInfo.InvariantCulture), LoginPacketSize.ToString(Globalization.CultureInfo.InvariantCulture))
        out.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
        Send(out)
        _packetSize = newPacketSize
        Return True
    End Function

    ' ---- session ----
    Private Sub ResetSession(keepTransaction As Boolean)
        If keepTransaction AndAlso _inTransaction Then Return
        CloseSession()
        _session = _engine.OpenSession(_loginDatabase)
        _database = _loginDatabase
    End Sub

    Private Sub CloseSession()
        If _session Is Nothing Then Return
        Try
            If _inTransaction Then _session.RollbackTransaction()
        Catch
        End Try
        _inTransaction = False
        Try
            _session.Dispose()
        Catch
        End Try
        _session = Nothing
    End Sub

    ' ---- SQL batch ----
    Private Sub HandleBatch(message As TdsMessage, out As TdsWriter)
        Dim r As New TdsReader(message.Data)
        r.SkipAllHeaders()
        Dim sql = r.ReadUnicode(r.Remaining \ 2)
        RunStatements(out, sql, New List(Of SqlParameterValue), False)
    End Sub

    Private Shared ReadOnly BrowseOnPattern As New Regex("\bSET\s+NO_BROWSETABLE\s+ON\b", RegexOptions.IgnoreCase)

    ''' <summary>Runs one batch and writes its results: DONE (batch) or DONEINPROC (inside an RPC) after each statement,
    ''' then for a batch the error or the final DONE. Returns False when the batch failed.</summary>
    Private Function RunStatements(out As TdsWriter, sql As String, parameters As List(Of SqlParameterValue), inProc As Boolean) As Boolean
        Dim results As List(Of StatementResult)
        Dim failure As Exception = Nothing
        ' Browse mode (TABNAME/COLINFO for CommandBehavior.KeyInfo) may be on from an earlier batch, or be turned on and
        ' off again within this one, as the client does: "SET NO_BROWSETABLE ON; ... SELECT ... SET NO_BROWSETABLE OFF;".
        Dim browseMode = _session.BrowseMode OrElse BrowseOnPattern.IsMatch(sql)
        Try
            results = _session.Execute(sql, parameters)
        Catch ex As SqlEngineException
            results = ex.PartialResults
            failure = ex
        Catch ex As Exception
            Console.Error.WriteLine("tds connection " & Spid & ": engine failure: " & ex.ToString())
            results = Nothing
            failure = ex
        End Try
        If results Is Nothing Then results = New List(Of StatementResult)
        NoteDatabaseChange(out)

        Dim doneToken = If(inProc, TdsWriter.TokenDoneInProc, TdsWriter.TokenDone)
        Dim lastDone = results.FindLastIndex(Function(x) x IsNot Nothing AndAlso (x.Columns IsNot Nothing OrElse x.RowCount >= 0))
        browseMode = browseMode OrElse _session.BrowseMode
        For i = 0 To results.Count - 1
            Dim result = results(i)
            If result Is Nothing Then Continue For
            Dim more = inProc OrElse failure IsNot Nothing OrElse i <> lastDone
            Dim status = TdsWriter.DoneCount Or If(more, TdsWriter.DoneMore, 0)
            If result.Columns IsNot Nothing Then
                out.WriteResultSet(result, browseMode)
                Dim count = If(result.RowCount >= 0, result.RowCount, If(result.Rows Is Nothing, 0, result.Rows.Count))
                out.WriteDone(doneToken, status, TdsWriter.CmdSelect, count)
            ElseIf result.RowCount >= 0 Then
                out.WriteDone(doneToken, status, 0, result.RowCount)
            End If
        Next
        If failure IsNot Nothing Then
            WriteError(out, failure)
            If Not inProc Then out.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneError, 0, 0)
            Return False
        End If
        If Not inProc AndAlso lastDone < 0 Then out.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
        Return True
    End Function

    Private Sub NoteDatabaseChange(out As TdsWriter)
        Dim current = _session.Database
        If String.IsNullOrEmpty(current) OrElse String.Equals(current, _database, StringComparison.OrdinalIgnoreCase) Then Return
        out.WriteEnvChange(1, current, _database)
        out.WriteMessage(False, 5701, 1, 0, "Changed database context to '" & current & "'.", _serverName, 1)
        _database = current
    End Sub

    Private Sub WriteError(out As TdsWriter, ex As Exception)
        Dim number = 50000
        Dim severity As Byte = 16
        Dim engineError = TryCast(ex, SqlEngineException)
        If engineError IsNot Nothing Then
            number = engineError.Number
            severity = engineError.Severity
        End If
        out.WriteMessage(True, number, 1, severity, ex.Message, _serverName, 1)
    End Sub

    ' ---- RPC ----
    Private Sub HandleRpc(message As TdsMessage, out As TdsWriter)
        Dim r As New TdsReader(message.Data)
        r.SkipAllHeaders()
        Do While r.Remaining > 0
            Dim nameLength = r.ReadUInt16()
            Dim procId = 0
            Dim procName As String
            If nameLength = &HFFFF Then
                procId = r.ReadUInt16()
                procName = If(procId = 10, "sp_executesql", "procedure id " & procId)
            Else
                procName = r.ReadUnicode(nameLength)
            End If
            r.ReadUInt16() ' option flags
            Dim parameters As New List(Of TdsParameter)
            Dim last = True
            Do While r.Remaining > 0
                Dim b = r.ReadByte()
                If b = &H80 OrElse b = &HFF OrElse b = &HFE Then
                    ' next RPC of the batch
                    last = r.Remaining = 0
                    Exit Do
                End If
                r.Position -= 1
                Dim p As New TdsParameter
                p.Name = r.ReadBVarChar()
                p.IsOutput = (r.ReadByte() And &H1) <> 0
                p.Value = r.ReadTypedValue()
                parameters.Add(p)
            Loop
            RunProcedure(out, procName, parameters, last)
        Loop
    End Sub

    Private Sub RunProcedure(out As TdsWriter, procName As String, parameters As List(Of TdsParameter), last As Boolean)
        Dim shortName = procName.Trim()
        Dim dot = shortName.LastIndexOf("."c)
        If dot >= 0 Then shortName = shortName.Substring(dot + 1)
        shortName = shortName.Trim("["c, "]"c).ToLowerInvariant()
        Dim more = If(last, 0, TdsWriter.DoneMore)
        Select Case shortName
            Case "sp_executesql"
                If parameters.Count = 0 OrElse IsDBNull(parameters(0).Value) Then
                    WriteError(out, New SqlEngineException(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied."))
                    out.WriteDone(TdsWriter.TokenDoneProc, TdsWriter.DoneError Or more, 0, 0)
                    Return
                End If
                Dim sql = Convert.ToString(parameters(0).Value)
                Dim values As New List(Of SqlParameterValue)
                ' Parameters are taken from index 2, past the statement and the declaration list.
                ' The declared types are never applied, so each value keeps the type TdsReader
                ' decoded, whereas SQL Server converts values to the types named in the
                ' declaration. IsOutput is also ignored: no value is sent back for OUTPUT
                ' parameters, while SQL Server returns one for each.
                For i = 2 To parameters.Count - 1
                    Dim p = parameters(i)
                    If String.IsNullOrEmpty(p.Name) Then Continue For
                    values.Add(New SqlParameterValue(If(p.Name.StartsWith("@"), p.Name, "@" & p.Name), p.Value))
                Next
                If RunStatements(out, sql, values, True) Then
                    out.WriteByte(TdsWriter.TokenReturnStatus)
                    out.WriteInt32(0)
                    out.WriteDone(TdsWriter.TokenDoneProc, more, 0, 0)
                Else
                    out.WriteDone(TdsWriter.TokenDoneProc, TdsWriter.DoneError Or more, 0, 0)
                End If
            Case "sp_reset_connection"
                ResetSession(False)
                out.WriteDone(TdsWriter.TokenDoneProc, more, 0, 0)
            ' Only sp_executesql and sp_reset_connection are recognized. Every other procedure,
            ' including one sent by any procedure id other than 10, ends with error 2812, whereas
            ' SQL Server would run it.
            Case Else
                WriteError(out, New SqlEngineException(2812, "Could not find stored procedure '" & procName & "'."))
                out.WriteDone(TdsWriter.TokenDoneProc, TdsWriter.DoneError Or more, 0, 0)
        End Select
    End Sub

    ' ---- Transaction manager request ----
    Private Sub HandleTransaction(message As TdsMessage, out As TdsWriter)
        Dim r As New TdsReader(message.Data)
        r.SkipAllHeaders()
        Dim requestType = r.ReadUInt16()
        Try
            Select Case requestType
                Case 5 ' TM_BEGIN_XACT
                    ' The isolation level and the transaction name are read and discarded. Unlike
                    ' SQL Server, the new transaction does not take on the isolation level the
                    ' request asks for.
                    r.ReadByte() ' isolation level
                    r.ReadBVarChar() ' name
                    BeginTransaction(out)
                Case 7, 8 ' TM_COMMIT_XACT, TM_ROLLBACK_XACT
                    Dim name = r.ReadBVarChar()
                    Dim flags = If(r.Remaining > 0, r.ReadByte(), CByte(0))
                    If requestType = 8 AndAlso name <> "" Then
                        ' rollback to a savepoint: the transaction stays open
                        If Not RunStatements(out, "ROLLBACK TRANSACTION " & name, New List(Of SqlParameterValue), False) Then Return
                        Return
                    End If
                    Dim descriptor = BitConverter.GetBytes(_transactionId)
                    If requestType = 7 Then _session.CommitTransaction() Else _session.RollbackTransaction()
                    _inTransaction = False
                    out.WriteEnvChangeBinary(CByte(If(requestType = 7, 9, 10)), New Byte() {}, descriptor)
                    If (flags And &H1) <> 0 Then
                        r.ReadByte()
                        If r.Remaining > 0 Then r.ReadBVarChar()
                        BeginTransaction(out)
                    End If
                Case 9 ' TM_SAVE_XACT
                    Dim name = r.ReadBVarChar()
                    RunStatements(out, "SAVE TRANSACTION " & name, New List(Of SqlParameterValue), False)
                    Return
                Case Else
                    Throw New SqlEngineException(8509, "Transaction manager request " & requestType & " is not supported.")
            End Select
        Catch ex As Exception
            WriteError(out, ex)
            out.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneError, 0, 0)
            Return
        End Try
        out.WriteDone(TdsWriter.TokenDone, TdsWriter.DoneFinal, 0, 0)
    End Sub

    Private Sub BeginTransaction(out As TdsWriter)
        _session.BeginTransaction()
        _inTransaction = True
        _transactionId += 1
        out.WriteEnvChangeBinary(8, BitConverter.GetBytes(_transactionId), New Byte() {})
    End Sub
End Class
