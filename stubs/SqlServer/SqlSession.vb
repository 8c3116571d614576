' SQL Server stand-in (not the real server): one client connection to one database. Runs T-SQL batches:
' control flow, variables, cursors and transactions are interpreted here; each data statement is
' translated by TSqlTranslator and run by SQLite.
Option Strict On
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>
''' Interprets T-SQL batches for one connection on a SQLite database file rather than on a server.
''' Each batch starts with fresh variables, cursors and translation cache, and its statements run
''' one at a time through ExecGuarded. MapError rebuilds SQL Server error numbers from the text of
''' SQLite's messages, so an error that matches no pattern comes back as 8180 with SQLite's own
''' wording. T-SQL built-in functions are .NET functions registered on the SQLite connection, and
''' where the two disagree they follow .NET behaviour.
''' </summary>
Public Class SqlSession
    Implements IDisposable

    Private Enum Flow
        Normal
        Break
        [Continue]
        [Return]
    End Enum

    Private NotInheritable Class Variable
        Public Type As TypeInfo
        Public Value As Object = DBNull.Value
    End Class

    Private NotInheritable Class QueryOutput
        Public Result As StatementResult
        Public Raw As New List(Of Object())
        Public Types As New List(Of TypeInfo)
    End Class

    Private NotInheritable Class CursorState
        Public Name As String
        Public Statement As SelectStatement
        Public ForwardOnly As Boolean
        Public IsOpen As Boolean
        Public Output As QueryOutput
        Public Pos As Integer
    End Class

    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly StatementLevelErrors As New HashSet(Of Integer) From {
        515, 544, 547, 2601, 2627, 8102, 8115, 8134, 8152, 1222, 3902, 3903, 16905, 16911, 16915, 16916, 16917, 16924, 50000}

    Private ReadOnly _engine As SqlEngine
    Private ReadOnly _lock As New Object()
    Private _conn As SqliteConnection
    Private _database As String
    Private ReadOnly _translator As TSqlTranslator
    Friend Catalog As Catalog
    Friend ReadOnly Spid As Integer
    Friend SqliteVersion As String = ""
    Friend DateFormat As String = "mdy"

    ' connection state
    Private _identity As Object = DBNull.Value
    Private _rowCount As Long
    Private _fetchStatus As Long = -1
    Private _tranCount As Integer
    Private _error As Long
    Private _raised As Long
    Private _noCount As Boolean
    Private _fmtOnly As Boolean
    Private _browseMode As Boolean
    Private _identityInsert As String
    Private ReadOnly _savepoints As New List(Of String)
    Private _tranName As String

    ' batch state
    Private _vars As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _declaredBy As New Dictionary(Of String, TSqlFragment)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _cursors As New Dictionary(Of String, CursorState)(StringComparer.OrdinalIgnoreCase)
    Private _results As New List(Of StatementResult)
    Private _pendingError As SqlEngineException
    Private ReadOnly _cache As New Dictionary(Of TSqlFragment, Translated)
    Private _funcError As SqlEngineException
    Private ReadOnly _typeDescs As New Dictionary(Of String, TypeInfo)
    Private ReadOnly _rand As New Random()

    Friend Sub New(engine As SqlEngine, database As String)
        _engine = engine
        Spid = engine.NextSpid()
        _translator = New TSqlTranslator(Me)
        Open(database, True)
    End Sub

    Public ReadOnly Property Database As String
        Get
            Return _database
        End Get
    End Property

    ''' <summary>True after SET NO_BROWSETABLE ON in this session, False after OFF.</summary>
    Public ReadOnly Property BrowseMode As Boolean
        Get
            Return _browseMode
        End Get
    End Property

    Private Sub Open(database As String, create As Boolean)
        Dim file = _engine.PrepareFile(database, create)
        Dim conn As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = file, .Pooling = False, .DefaultTimeout = 30}.ToString())
        conn.Open()
        ' "x" is always an identifier (SQLite would otherwise take an unknown "x" for a string).
        SQLitePCL.raw.sqlite3_db_config(conn.Handle, 1013, 0, Nothing)
        SQLitePCL.raw.sqlite3_db_config(conn.Handle, 1014, 0, Nothing)
        If _conn IsNot Nothing Then _conn.Dispose()
        _conn = conn
        _database = IO.Path.GetFileNameWithoutExtension(file)
        Catalog = New Catalog(_conn)
        RegisterFunctions()
        ' sysobjects here lists only the user tables (type U) and views (type V) of the main
        ' database, with the SQLite rowid as id. SQL Server's sysobjects also lists procedures,
        ' constraints, system tables and other objects under their own object ids. sysusers here
        ' holds only dbo, while SQL Server's also holds rows such as public and guest.
        ExecSql("PRAGMA busy_timeout=30000; PRAGMA synchronous=NORMAL; PRAGMA foreign_keys=ON; " & Catalog.CreateSql("temp") &
                "CREATE TEMP VIEW sysobjects AS SELECT name COLLATE TSQL AS name, rowid AS id, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS xtype, " &
                "CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS type, 1 AS uid, 0 AS parent_obj FROM main.sqlite_master " &
                "WHERE type IN ('table','view') AND substr(name, 1, 6) <> '__tsql' AND substr(name, 1, 7) <> 'sqlite_';" &
                "CREATE TEMP VIEW sysusers AS SELECT 1 AS uid, 'dbo' AS name;")
        Dim sysObjects As New TableMeta With {.Name = "sysobjects", .IsTemp = True}
        For Each col In {"name:sysname", "id:int", "xtype:char", "type:char", "uid:smallint", "parent_obj:int"}
            Dim parts = col.Split(":"c)
            sysObjects.Columns.Add(New ColumnMeta With {.Name = parts(0), .Type = TypeInfo.FromName(parts(1), 2), .Nullable = False})
        Next
        Dim sysUsers As New TableMeta With {.Name = "sysusers", .IsTemp = True}
        sysUsers.Columns.Add(New ColumnMeta With {.Name = "uid", .Type = TypeInfo.FromName("smallint"), .Nullable = False})
        sysUsers.Columns.Add(New ColumnMeta With {.Name = "name", .Type = TypeInfo.FromName("sysname"), .Nullable = False})
        Catalog.AddColumns(sysObjects)
        Catalog.AddColumns(sysUsers)
        Using cmd = _conn.CreateCommand()
            cmd.CommandText = "SELECT sqlite_version()"
            SqliteVersion = CStr(cmd.ExecuteScalar())
        End Using
    End Sub

    Private Sub ExecSql(sql As String)
        Using cmd = _conn.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' ================================================================== batches

    ''' <summary>Runs one T-SQL batch; named parameters (with @) from sp_executesql. Throws SqlEngineException
    ''' (with PartialResults = results of statements that ran before) on error.</summary>
    Public Function Execute(sql As String, parameters As IList(Of SqlParameterValue)) As List(Of StatementResult)
        SyncLock _lock
            _results = New List(Of StatementResult)
            _vars = New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
            _declaredBy.Clear()
            _cursors.Clear()
            _cache.Clear()
            _pendingError = Nothing
            Catalog.Invalidate()
            If parameters IsNot Nothing Then
                For Each p As SqlParameterValue In parameters
                    Dim n = If(p.Name.StartsWith("@"), p.Name, "@" & p.Name)
                    _vars(n) = New Variable With {.Type = TypeInfo.FromClr(p.Value), .Value = ClrToStorage(p.Value)}
                Next
            End If
            ' With parameters the batch is the body of sp_executesql: as in SQL Server, SET options made
            ' inside it (SqlClient sends "SET FMTONLY ON;..." there) end with it.
            Dim scoped = parameters IsNot Nothing AndAlso parameters.Count > 0
            Dim saved = (_noCount, _fmtOnly, _browseMode, DateFormat, _identityInsert)
            Try
                Dim script = Parse(sql)
                For Each b In script.Batches
                    If ExecList(b.Statements) = Flow.Return Then Exit For
                Next
            Catch ex As SqlEngineException
                ex.PartialResults = _results
                Throw
            Finally
                ' Cursors are dropped at the end of every batch here. In SQL Server a cursor
                ' declared without LOCAL is global by default and lasts for the connection until
                ' it is deallocated or the connection closes.
                _cursors.Clear()
                If scoped Then
                    _noCount = saved.Item1 : _fmtOnly = saved.Item2 : _browseMode = saved.Item3 : DateFormat = saved.Item4 : _identityInsert = saved.Item5
                End If
            End Try
            If _pendingError IsNot Nothing Then
                _pendingError.PartialResults = _results
                Throw _pendingError
            End If
            Return _results
        End SyncLock
    End Function

    Private Shared Function Parse(sql As String) As TSqlScript
        Dim parser As New TSql170Parser(True)
        Dim errs As IList(Of ParseError) = Nothing
        Dim frag = parser.Parse(New IO.StringReader(If(sql, "")), errs)
        If errs IsNot Nothing AndAlso errs.Count > 0 Then
            Dim e = errs(0)
            If e.Message.StartsWith("Incorrect syntax near", StringComparison.Ordinal) Then Throw New SqlEngineException(102, e.Message)
            Dim tokens As IList(Of TSqlParserToken) = Nothing
            Dim lexErrs As IList(Of ParseError) = Nothing
            tokens = parser.GetTokenStream(New IO.StringReader(If(sql, "")), lexErrs)
            Dim near = ""
            For Each t In tokens
                If t.Offset > e.Offset Then Exit For
                If t.TokenType <> TSqlTokenType.WhiteSpace AndAlso t.TokenType <> TSqlTokenType.EndOfFile AndAlso t.TokenType <> TSqlTokenType.SingleLineComment AndAlso t.TokenType <> TSqlTokenType.MultilineComment Then near = t.Text
            Next
            Throw New SqlEngineException(102, $"Incorrect syntax near '{near}'.")
        End If
        Return DirectCast(frag, TSqlScript)
    End Function

    Private Function ExecList(stmts As IList(Of TSqlStatement)) As Flow
        For Each s In stmts
            Dim f = ExecGuarded(s)
            If f <> Flow.Normal Then Return f
        Next
        Return Flow.Normal
    End Function

    ''' <summary>Runs one statement. Errors that end only the statement in SQL Server (duplicate key, NULL
    ''' into NOT NULL, RAISERROR...) let the batch go on and are raised at its end; others end the batch.</summary>
    Private Function ExecGuarded(s As TSqlStatement) As Flow
        Try
            _funcError = Nothing
            _raised = 0
            Dim f = ExecOne(s)
            If Not TypeOf s Is IfStatement AndAlso Not TypeOf s Is WhileStatement AndAlso Not TypeOf s Is BeginEndBlockStatement Then _error = _raised
            Return f
        Catch ex As Exception When Not TypeOf ex Is SqlEngineException OrElse StatementLevelErrors.Contains(DirectCast(ex, SqlEngineException).Number)
            Dim e = MapError(ex)
            If Not StatementLevelErrors.Contains(e.Number) Then Throw e
            _error = e.Number
            If _pendingError Is Nothing Then _pendingError = e
            Return Flow.Normal
        End Try
    End Function

    Private Function MapError(ex As Exception) As SqlEngineException
        Dim se = TryCast(ex, SqlEngineException)
        If se IsNot Nothing Then Return se
        If _funcError IsNot Nothing Then
            Dim f = _funcError
            _funcError = Nothing
            Return f
        End If
        Dim sq = TryCast(ex, SqliteException)
        If sq Is Nothing Then Return New SqlEngineException(8180, ex.Message)
        Dim msg = sq.Message
        Dim m = Regex.Match(msg, "^SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline)
        If m.Success Then msg = m.Groups(1).Value
        Dim hit As Match
        hit = Regex.Match(msg, "^no such table: (?:main\.|temp\.)?(.+)$")
        If hit.Success Then Return New SqlEngineException(208, $"Invalid object name '{hit.Groups(1).Value}'.")
        hit = Regex.Match(msg, "^no such column: (.+?)(?: - should this be .*)?$")
        If hit.Success Then Return New SqlEngineException(207, $"Invalid column name '{hit.Groups(1).Value.Split("."c).Last().Trim(""""c)}'.")
        hit = Regex.Match(msg, "^ambiguous column name: (.+)$")
        If hit.Success Then Return New SqlEngineException(209, $"Ambiguous column name '{hit.Groups(1).Value.Split("."c).Last()}'.")
        hit = Regex.Match(msg, "^UNIQUE constraint failed: ([^.]+)\.([^,]+)")
        If hit.Success Then
            Dim t = hit.Groups(1).Value
            Dim meta = Catalog.GetTable(t)
            Dim col = If(meta Is Nothing, Nothing, meta.Find(hit.Groups(2).Value))
            Dim isPk = col IsNot Nothing AndAlso (col.IsKey OrElse col.IsIdentity)
            ' The constraint name is built from the table name (PK_t or UQ_t) and the duplicate
            ' key value is left out. SQL Server reports the real constraint name and also gives
            ' the duplicate key value in the message.
            Return New SqlEngineException(2627, $"Violation of {If(isPk, "PRIMARY KEY", "UNIQUE KEY")} constraint '{If(isPk, "PK_", "UQ_")}{t}'. Cannot insert duplicate key in object 'dbo.{t}'.", 14)
        End If
        hit = Regex.Match(msg, "^NOT NULL constraint failed: ([^.]+)\.(.+)$")
        If hit.Success Then Return New SqlEngineException(515, $"Cannot insert the value NULL into column '{hit.Groups(2).Value}', table '{_database}.dbo.{hit.Groups(1).Value}'; column does not allow nulls. INSERT fails.")
        ' Unlike SQL Server's message for 547, this one names no constraint, database, table or
        ' column.
        If msg.StartsWith("FOREIGN KEY constraint failed", StringComparison.Ordinal) Then Return New SqlEngineException(547, "The statement conflicted with a FOREIGN KEY constraint.")
        If sq.SqliteErrorCode = 5 OrElse sq.SqliteErrorCode = 6 Then Return New SqlEngineException(1222, "Lock request time out period exceeded.")
        hit = Regex.Match(msg, "^near ""(.*)"": syntax error$")
        If hit.Success Then Return New SqlEngineException(102, $"Incorrect syntax near '{hit.Groups(1).Value}'.")
        hit = Regex.Match(msg, "^(?:table|index) (.+) already exists$")
        If hit.Success Then Return New SqlEngineException(2714, $"There is already an object named '{hit.Groups(1).Value}' in the database.")
        hit = Regex.Match(msg, "^no such function: (.+)$")
        If hit.Success Then Return New SqlEngineException(195, $"'{hit.Groups(1).Value}' is not a recognized built-in function name.")
        If msg.Contains("Cannot add a NOT NULL column") Then Return New SqlEngineException(4901, "ALTER TABLE only allows columns to be added that can contain nulls, or have a DEFAULT definition specified.")
        If msg.Contains("sub-select returns") Then Return New SqlEngineException(116, "Only one expression can be specified in the select list when the subquery is not introduced with EXISTS.")
        If msg.Contains("misuse of aggregate") Then Return New SqlEngineException(147, "An aggregate may not appear in the WHERE clause unless it is in a subquery contained in a HAVING clause or a select list.")
        Return New SqlEngineException(8180, msg)
    End Function

    ' ================================================================== statements

    Private Function ExecOne(s As TSqlStatement) As Flow
        If TypeOf s Is SelectStatement Then
            DoSelect(DirectCast(s, SelectStatement))
        ElseIf TypeOf s Is InsertStatement OrElse TypeOf s Is UpdateStatement OrElse TypeOf s Is DeleteStatement Then
            DoDml(s)
        ElseIf TypeOf s Is IfStatement Then
            Dim st = DirectCast(s, IfStatement)
            If EvalBool(st.Predicate) Then Return ExecGuarded(st.ThenStatement)
            If st.ElseStatement IsNot Nothing Then Return ExecGuarded(st.ElseStatement)
        ElseIf TypeOf s Is WhileStatement Then
            Dim st = DirectCast(s, WhileStatement)
            While EvalBool(st.Predicate)
                Dim f = ExecGuarded(st.Statement)
                If f = Flow.Break Then Exit While
                If f = Flow.Return Then Return f
            End While
        ElseIf TypeOf s Is BeginEndBlockStatement Then
            Return ExecList(DirectCast(s, BeginEndBlockStatement).StatementList.Statements)
        ElseIf TypeOf s Is BreakStatement Then
            Return Flow.Break
        ElseIf TypeOf s Is ContinueStatement Then
            Return Flow.Continue
        ElseIf TypeOf s Is ReturnStatement Then
            Return Flow.Return
        ElseIf TypeOf s Is DeclareVariableStatement Then
            DoDeclare(DirectCast(s, DeclareVariableStatement))
        ElseIf TypeOf s Is SetVariableStatement Then
            DoSetVariable(DirectCast(s, SetVariableStatement))
        ElseIf TypeOf s Is DeclareCursorStatement Then
            DoDeclareCursor(DirectCast(s, DeclareCursorStatement))
        ElseIf TypeOf s Is OpenCursorStatement Then
            DoOpen(DirectCast(s, OpenCursorStatement))
        ElseIf TypeOf s Is FetchCursorStatement Then
            DoFetch(DirectCast(s, FetchCursorStatement))
        ElseIf TypeOf s Is CloseCursorStatement Then
            Dim c = GetCursor(DirectCast(s, CloseCursorStatement).Cursor)
            If Not c.IsOpen Then Throw New SqlEngineException(16917, "Cursor is not open.")
            c.IsOpen = False
            c.Output = Nothing
            _rowCount = 0
        ElseIf TypeOf s Is DeallocateCursorStatement Then
            Dim c = GetCursor(DirectCast(s, DeallocateCursorStatement).Cursor)
            _cursors.Remove(c.Name)
            _rowCount = 0
        ElseIf TypeOf s Is BeginTransactionStatement Then
            Dim st = DirectCast(s, BeginTransactionStatement)
            BeginTran()
            If _tranCount = 1 AndAlso st.Name IsNot Nothing AndAlso st.Name.Identifier IsNot Nothing Then _tranName = st.Name.Identifier.Value
            _rowCount = 0
        ElseIf TypeOf s Is CommitTransactionStatement Then
            CommitTran()
            _rowCount = 0
        ElseIf TypeOf s Is RollbackTransactionStatement Then
            Dim st = DirectCast(s, RollbackTransactionStatement)
            Dim name = If(st.Name IsNot Nothing AndAlso st.Name.Identifier IsNot Nothing, st.Name.Identifier.Value, Nothing)
            RollbackTran(name)
            _rowCount = 0
        ElseIf TypeOf s Is SaveTransactionStatement Then
            Dim st = DirectCast(s, SaveTransactionStatement)
            If _tranCount = 0 Then Throw New SqlEngineException(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.")
            Dim name = st.Name.Identifier.Value
            ExecSql("SAVEPOINT " & TSqlTranslator.Q("sp_" & name))
            _savepoints.Add(name)
        ElseIf TypeOf s Is PredicateSetStatement Then
            Dim st = DirectCast(s, PredicateSetStatement)
            If st.Options.HasFlag(SetOptions.NoCount) Then _noCount = st.IsOn
            If st.Options.HasFlag(SetOptions.FmtOnly) Then _fmtOnly = st.IsOn
            If st.Options.HasFlag(SetOptions.NoBrowsetable) Then _browseMode = st.IsOn
            _rowCount = 0
        ElseIf TypeOf s Is SetIdentityInsertStatement Then
            Dim st = DirectCast(s, SetIdentityInsertStatement)
            Dim meta = _translator.ResolveTable(st.Table)
            If meta.IdentityColumn Is Nothing Then Throw New SqlEngineException(8106, $"Table '{meta.Name}' does not have the identity property. Cannot perform SET operation.")
            _identityInsert = If(st.IsOn, meta.Name, Nothing)
        ElseIf TypeOf s Is SetCommandStatement Then
            For Each c In DirectCast(s, SetCommandStatement).Commands
                Dim g = TryCast(c, GeneralSetCommand)
                If g Is Nothing OrElse g.Parameter Is Nothing Then Continue For
                Dim v = TSqlTranslator.FragmentText(g.Parameter).Trim().Trim("'"c, """"c, "["c, "]"c).ToLowerInvariant()
                If g.CommandType = GeneralSetCommandType.DateFormat Then
                    DateFormat = v
                ElseIf g.CommandType = GeneralSetCommandType.Language Then
                    ' SET LANGUAGE only picks a date order here, and any language that is not
                    ' matched is taken as dmy. In SQL Server it also switches month and day names,
                    ' DATEFIRST and message language.
                    DateFormat = If(v.Contains("english"), "mdy", If(v = "japanese" OrElse v = "chinese" OrElse v = "korean", "ymd", "dmy"))
                End If
            Next
            _rowCount = 0
        ElseIf TypeOf s Is SetOnOffStatement OrElse TypeOf s Is SetTransactionIsolationLevelStatement OrElse TypeOf s Is SetRowCountStatement OrElse
               TypeOf s Is SetTextSizeStatement OrElse TypeOf s Is SetErrorLevelStatement Then
            _rowCount = 0
        ElseIf TypeOf s Is CreateTableStatement Then
            Dim meta As TableMeta = Nothing
            Dim stmts = _translator.TranslateCreateTable(DirectCast(s, CreateTableStatement), meta)
            Ddl(Sub()
                    For Each x In stmts
                        ExecSql(x)
                    Next
                    Catalog.AddColumns(meta)
                End Sub)
        ElseIf TypeOf s Is AlterTableAddTableElementStatement Then
            Dim meta As TableMeta = Nothing
            Dim added As New List(Of ColumnMeta), keys As New List(Of String)
            Dim stmts = _translator.TranslateAlterAdd(DirectCast(s, AlterTableAddTableElementStatement), meta, added, keys)
            Ddl(Sub()
                    For Each x In stmts
                        ExecSql(x)
                    Next
                    Dim t As New TableMeta With {.Name = meta.Name, .IsTemp = meta.IsTemp}
                    t.Columns.AddRange(added)
                    Catalog.AddColumns(t)
                    For Each k In keys
                        Catalog.SetKey(meta.Name, meta.IsTemp, k)
                    Next
                End Sub)
        ElseIf TypeOf s Is AlterTableDropTableElementStatement Then
            Dim st = DirectCast(s, AlterTableDropTableElementStatement)
            Dim meta = _translator.ResolveTable(st.SchemaObjectName)
            Ddl(Sub()
                    For Each el In st.AlterTableDropTableElements
                        ' Elements other than columns, such as DROP CONSTRAINT, are skipped
                        ' without error, so the constraint stays in place. SQL Server drops it, or
                        ' reports that it does not exist.
                        If el.TableElementType <> TableElementType.Column Then Continue For
                        Dim c = meta.Find(el.Name.Value)
                        If c Is Nothing Then
                            If el.IsIfExists Then Continue For
                            Throw New SqlEngineException(4924, $"ALTER TABLE DROP COLUMN failed because column '{el.Name.Value}' does not exist in table '{meta.Name}'.")
                        End If
                        ExecSql("ALTER TABLE " & TSqlTranslator.Q(meta.Name) & " DROP COLUMN " & TSqlTranslator.Q(c.Name))
                        Catalog.RemoveColumns(meta.Name, meta.IsTemp, c.Name)
                    Next
                End Sub)
        ElseIf TypeOf s Is DropTableStatement Then
            Dim st = DirectCast(s, DropTableStatement)
            Ddl(Sub()
                    For Each o In st.Objects
                        Dim meta = Catalog.GetTable(o.BaseIdentifier.Value)
                        If meta Is Nothing Then
                            If st.IsIfExists Then Continue For
                            Throw New SqlEngineException(3701, $"Cannot drop the table '{String.Join(".", o.Identifiers.Select(Function(i) i.Value))}', because it does not exist or you do not have permission.")
                        End If
                        ExecSql("DROP TABLE " & If(meta.IsTemp, "temp.", "") & TSqlTranslator.Q(meta.Name))
                        Catalog.RemoveColumns(meta.Name, meta.IsTemp)
                    Next
                End Sub)
        ElseIf TypeOf s Is CreateIndexStatement Then
            Dim st = DirectCast(s, CreateIndexStatement)
            Dim meta = _translator.ResolveTable(st.OnName)
            Ddl(Sub() ExecSql(TSqlTranslator.IndexSql(st.Name.Value, meta.Name, st.Unique, st.Columns)))
        ElseIf TypeOf s Is DropIndexStatement Then
            Dim st = DirectCast(s, DropIndexStatement)
            Ddl(Sub()
                    For Each c In st.DropIndexClauses
                        Dim dc = TryCast(c, DropIndexClause)
                        Dim table As String, index As String
                        If dc IsNot Nothing Then
                            table = dc.Object.BaseIdentifier.Value
                            index = dc.Index.Value
                        Else
                            Dim parts = TSqlTranslator.FragmentText(c).Split("."c).Select(Function(p) p.Trim().Trim("["c, "]"c)).ToArray()
                            If parts.Length < 2 Then Throw TSqlTranslator.Unsupported(c)
                            table = parts(parts.Length - 2)
                            index = parts(parts.Length - 1)
                        End If
                        Dim meta = Catalog.GetTable(table)
                        ExecSql("DROP INDEX " & TSqlTranslator.Q(If(meta IsNot Nothing, meta.Name, table) & "." & index))
                    Next
                End Sub)
        ElseIf TypeOf s Is TruncateTableStatement Then
            Dim meta = _translator.ResolveTable(DirectCast(s, TruncateTableStatement).TableName)
            Ddl(Sub()
                    ' Nothing checks for referencing foreign keys, so the DELETE runs under
                    ' whatever foreign-key rules SQLite applies. SQL Server refuses TRUNCATE TABLE
                    ' on any table that a foreign key references (error 4712), even when it is
                    ' empty.
                    ExecSql("DELETE FROM " & TSqlTranslator.Q(meta.Name))
                    If meta.IdentityColumn IsNot Nothing Then ExecSql($"DELETE FROM {If(meta.IsTemp, "temp", "main")}.sqlite_sequence WHERE name = {TSqlTranslator.Lit(meta.Name)}")
                End Sub)
        ElseIf TypeOf s Is RaiseErrorStatement Then
            DoRaiseError(DirectCast(s, RaiseErrorStatement))
        ElseIf TypeOf s Is ThrowStatement Then
            Dim st = DirectCast(s, ThrowStatement)
            If st.ErrorNumber Is Nothing Then Throw TSqlTranslator.Unsupported(st)
            ' The state argument is ignored, and the number is not checked against SQL Server's
            ' minimum of 50000. Because 50000 is in StatementLevelErrors, THROW 50000 lets the
            ' batch go on here, whereas SQL Server's THROW outside TRY...CATCH ends the batch.
            ' THROW with no arguments is rejected as unsupported.
            Throw New SqlEngineException(CInt(ToStorage(EvalScalar(st.ErrorNumber), TypeInfo.FromName("int"), Nothing, 0, DateFormat)), CStr(ToStorage(EvalScalar(st.Message), TypeInfo.FromName("nvarchar", 2048), Nothing, 0, DateFormat)))
        ElseIf TypeOf s Is PrintStatement Then
            ' The expression is evaluated, so any error in it still surfaces, but the message
            ' itself is discarded. SQL Server sends it to the client as an informational message.
            EvalScalar(DirectCast(s, PrintStatement).Expression)
        ElseIf TypeOf s Is BackupDatabaseStatement Then
            DoBackup(DirectCast(s, BackupDatabaseStatement))
        ElseIf TypeOf s Is UseStatement Then
            Dim name = DirectCast(s, UseStatement).DatabaseName.Value
            If Not String.Equals(name, _database, StringComparison.OrdinalIgnoreCase) Then
                If _tranCount > 0 Then Throw New SqlEngineException(226, "USE statement not allowed within multi-statement transaction.")
                If Not _engine.DatabaseExists(name) Then Throw New SqlEngineException(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.")
                Open(name, False)
                _cache.Clear()
            End If
        Else
            ' Any statement kind not listed above is rejected here, including TRY...CATCH, EXEC
            ' and CREATE PROCEDURE, VIEW or FUNCTION, all of which SQL Server runs.
            Throw TSqlTranslator.Unsupported(s)
        End If
        Return Flow.Normal
    End Function

    ''' <summary>Runs DDL atomically with its catalog rows.</summary>
    Private Sub Ddl(action As Action)
        If _fmtOnly Then Return
        If _tranCount = 0 Then
            ExecSql("BEGIN IMMEDIATE")
            Try
                action()
                ExecSql("COMMIT")
            Catch
                ExecSql("ROLLBACK")
                Throw
            End Try
        Else
            ExecSql("SAVEPOINT __ddl")
            Try
                action()
                ExecSql("RELEASE __ddl")
            Catch
                ExecSql("ROLLBACK TO __ddl")
                ExecSql("RELEASE __ddl")
                Throw
            End Try
        End If
        Catalog.Invalidate()
        _cache.Clear()
        _rowCount = 0
    End Sub

    Private Function Translate(f As TSqlFragment, make As Func(Of Translated)) As Translated
        Dim t As Translated = Nothing
        If _cache.TryGetValue(f, t) Then Return t
        t = make()
        _cache(f) = t
        Return t
    End Function

    Private Sub DoSelect(st As SelectStatement)
        Dim tr = Translate(st, Function() _translator.TranslateSelect(st))
        If tr.Specs.Any(Function(x) x.Variable IsNot Nothing) Then
            If tr.Specs.Any(Function(x) x.Variable Is Nothing) Then Throw New SqlEngineException(141, "A SELECT statement that assigns a value to a variable must not be combined with data-retrieval operations.")
            If _fmtOnly Then Return
            Dim o = RunQuery(tr, False)
            If o.Raw.Count > 0 Then
                Dim last = o.Raw(o.Raw.Count - 1)
                For i = 0 To tr.Specs.Count - 1
                    Assign(tr.Specs(i).Variable, last(i), o.Types(i))
                Next
            End If
            _rowCount = o.Raw.Count
            Return
        End If
        Dim res = RunQuery(tr, _fmtOnly).Result
        _results.Add(res)
        _rowCount = res.Rows.Count
    End Sub

    Private Sub DoDml(s As TSqlStatement)
        If _fmtOnly Then Return
        Dim tr As Translated
        If TypeOf s Is InsertStatement Then
            tr = Translate(s, Function() _translator.TranslateInsert(DirectCast(s, InsertStatement), _identityInsert))
        ElseIf TypeOf s Is UpdateStatement Then
            tr = Translate(s, Function() _translator.TranslateUpdate(DirectCast(s, UpdateStatement)))
        Else
            tr = Translate(s, Function() _translator.TranslateDelete(DirectCast(s, DeleteStatement)))
        End If
        Dim n As Integer
        Using cmd = NewCommand(tr)
            n = cmd.ExecuteNonQuery()
        End Using
        If TypeOf s Is InsertStatement Then
            If tr.Target.IdentityColumn Is Nothing Then
                _identity = DBNull.Value
            ElseIf n > 0 Then
                Using cmd = _conn.CreateCommand()
                    cmd.CommandText = "SELECT last_insert_rowid()"
                    _identity = cmd.ExecuteScalar()
                End Using
            End If
        End If
        _rowCount = n
        _results.Add(New StatementResult With {.RowCount = If(_noCount, -1, n)})
    End Sub

    Private Sub DoDeclare(st As DeclareVariableStatement)
        For Each d In st.Declarations
            Dim name = d.VariableName.Value
            Dim prev As TSqlFragment = Nothing
            If _declaredBy.TryGetValue(name, prev) AndAlso prev IsNot d Then
                Throw New SqlEngineException(134, $"The variable name '{name}' has already been declared. Variable names must be unique within a query batch or stored procedure.")
            End If
            If d.DataType Is Nothing Then Throw TSqlTranslator.Unsupported(d)
            _declaredBy(name) = d
            Dim v As Variable = Nothing
            If Not _vars.TryGetValue(name, v) Then
                v = New Variable With {.Type = TypeInfo.FromReference(d.DataType)}
                If v.Type.Kind = ColumnKind.NVarChar AndAlso v.Type.Length = 0 AndAlso d.DataType.Name IsNot Nothing Then v.Type.Length = 1
                _vars(name) = v
            End If
            If d.Value IsNot Nothing Then
                Dim tr = Translate(d.Value, Function() _translator.TranslateScalar(d.Value))
                Assign(name, Scalar(tr), tr.Specs(0).Type)
            End If
        Next
    End Sub

    Private Sub DoSetVariable(st As SetVariableStatement)
        If st.Variable Is Nothing OrElse st.Expression Is Nothing OrElse st.CursorDefinition IsNot Nothing Then Throw TSqlTranslator.Unsupported(st)
        Dim name = st.Variable.Name
        Dim vt = VarType(name)
        Dim e = st.Expression
        If st.AssignmentKind <> AssignmentKind.Equals Then
            Dim be As New BinaryExpression With {.FirstExpression = st.Variable, .SecondExpression = e}
            Select Case st.AssignmentKind
                Case AssignmentKind.AddEquals : be.BinaryExpressionType = BinaryExpressionType.Add
                Case AssignmentKind.SubtractEquals : be.BinaryExpressionType = BinaryExpressionType.Subtract
                Case AssignmentKind.MultiplyEquals : be.BinaryExpressionType = BinaryExpressionType.Multiply
                Case AssignmentKind.DivideEquals : be.BinaryExpressionType = BinaryExpressionType.Divide
                Case AssignmentKind.ModEquals : be.BinaryExpressionType = BinaryExpressionType.Modulo
                Case AssignmentKind.BitwiseAndEquals : be.BinaryExpressionType = BinaryExpressionType.BitwiseAnd
                Case Else : be.BinaryExpressionType = BinaryExpressionType.BitwiseOr
            End Select
            e = be
        End If
        Dim ex = e
        Dim tr = Translate(st, Function() _translator.TranslateScalar(ex))
        Assign(name, Scalar(tr), tr.Specs(0).Type)
        _rowCount = 1
    End Sub

    Private Sub Assign(name As String, value As Object, src As TypeInfo)
        Dim v = _vars(name)
        v.Value = ToStorage(value, v.Type, src, 0, DateFormat)
    End Sub

    ''' <summary>The declared type of a variable (Nothing when untyped); error 137 when it is not declared.</summary>
    Friend Function VarType(name As String) As TypeInfo
        Dim v As Variable = Nothing
        If Not _vars.TryGetValue(name, v) Then Throw New SqlEngineException(137, $"Must declare the scalar variable ""{name}"".")
        Return v.Type
    End Function

    Private Function EvalBool(b As BooleanExpression) As Boolean
        Dim tr = Translate(b, Function() _translator.TranslateCondition(b))
        Dim v = Scalar(tr)
        Return TypeOf v Is Long AndAlso CLng(v) = 1
    End Function

    Private Function EvalScalar(e As ScalarExpression) As Object
        Dim tr = Translate(e, Function() _translator.TranslateScalar(e))
        Return Scalar(tr)
    End Function

    Private Function Scalar(tr As Translated) As Object
        Using cmd = NewCommand(tr)
            Dim v = cmd.ExecuteScalar()
            Return If(v, DBNull.Value)
        End Using
    End Function

    Private Sub DoRaiseError(st As RaiseErrorStatement)
        Dim first = EvalScalar(st.FirstParameter)
        Dim sev = CInt(ToStorage(EvalScalar(st.SecondParameter), TypeInfo.FromName("int"), Nothing, 0, DateFormat))
        Dim args = st.OptionalParameters.Select(Function(p) EvalScalar(p)).ToList()
        Dim number = 50000
        Dim msg As String
        If TypeOf first Is Long Then
            number = CInt(CLng(first))
            ' A numeric message id gets a made-up text here. SQL Server takes the text from
            ' sys.messages, and when the id is missing there it raises error 18054 instead.
            msg = $"Error {number}, severity {sev}."
        Else
            Dim i = 0
            ' Flags, width and precision in a placeholder are matched but not applied, and a *
            ' width consumes no argument. SQL Server applies them, so %5d with 42 gives '   42'
            ' there but '42' here.
            msg = Regex.Replace(StorageToText(first, Nothing), "%%|%[-+ #0]*(\d+|\*)?(\.\d+)?[hlI]*[diosuxX]",
                Function(m)
                    If m.Value = "%%" Then Return "%"
                    If i >= args.Count Then Return "(null)"
                    Dim a = args(i)
                    i += 1
                    If TypeOf a Is DBNull Then Return "(null)"
                    Return StorageToText(a, Nothing)
                End Function)
        End If
        ' Severity 10 or lower produces no output here, while SQL Server returns the text to the
        ' client as an informational message.
        If sev <= 10 Then Return
        Dim ex As New SqlEngineException(number, msg, CByte(Math.Min(25, sev)))
        ' Nothing checks for WITH LOG or permissions here, and the connection stays open. SQL
        ' Server requires WITH LOG from severity 19 up and ends the connection from severity 20
        ' up.
        If sev >= 20 Then Throw ex
        _raised = number
        If _pendingError Is Nothing Then _pendingError = ex
    End Sub

    ' ================================================================== queries

    Private Function NewCommand(tr As Translated) As SqliteCommand
        Dim cmd = _conn.CreateCommand()
        cmd.CommandText = tr.Sql
        For Each kv In tr.Params
            cmd.Parameters.AddWithValue("@" & kv.Key, ParamValue(kv.Value))
        Next
        Return cmd
    End Function

    Private Function ParamValue(name As String) As Object
        If name.StartsWith("@@") Then
            Select Case name
                Case "@@IDENTITY" : Return _identity
                Case "@@ROWCOUNT" : Return _rowCount
                Case "@@FETCH_STATUS" : Return _fetchStatus
                Case "@@TRANCOUNT" : Return CLng(_tranCount)
                Case "@@ERROR" : Return _error
                ' Any other @@ function, such as @@SPID or @@VERSION, reads as 0 here instead of
                ' the value SQL Server gives.
                Case Else : Return 0L
            End Select
        End If
        Return _vars(name).Value
    End Function

    ''' <summary>Runs a query and types its columns: base column types from the catalog, else the
    ''' translator's static type, else the values.</summary>
    Private Function RunQuery(tr As Translated, schemaOnly As Boolean) As QueryOutput
        Dim o As New QueryOutput()
        Dim names As New List(Of String)
        Dim baseTables As New List(Of String), baseCols As New List(Of String)
        Using cmd = NewCommand(tr)
            Using r = cmd.ExecuteReader()
                Dim n = r.FieldCount
                For i = 0 To n - 1
                    names.Add(r.GetName(i))
                    ' the table and column a result column comes from (SQLite column metadata)
                    baseTables.Add(SQLitePCL.raw.sqlite3_column_table_name(r.Handle, i).utf8_to_string())
                    baseCols.Add(SQLitePCL.raw.sqlite3_column_origin_name(r.Handle, i).utf8_to_string())
                Next
                If Not schemaOnly Then
                    While r.Read()
                        Dim vals(n - 1) As Object
                        r.GetValues(vals)
                        o.Raw.Add(vals)
                    End While
                End If
            End Using
        End Using
        Dim count = names.Count
        ' Which select-list element each result column comes from.
        Dim colSpecs(count - 1) As ElementSpec
        Dim specs = tr.Specs
        If specs IsNot Nothing Then
            Dim fixedW = specs.Where(Function(x) Not x.IsStar OrElse x.StarWidth >= 0).Sum(Function(x) If(x.IsStar, x.StarWidth, 1))
            Dim unknown = specs.Where(Function(x) x.IsStar AndAlso x.StarWidth < 0).Count()
            If unknown <= 1 AndAlso (unknown = 1 OrElse fixedW = count) AndAlso fixedW <= count Then
                Dim p = 0
                For Each sp In specs
                    Dim w = If(sp.IsStar, If(sp.StarWidth >= 0, sp.StarWidth, count - fixedW), 1)
                    For k = 1 To w
                        If p < count Then colSpecs(p) = If(sp.IsStar, Nothing, sp)
                        p += 1
                    Next
                Next
            End If
        End If
        Dim res As New StatementResult With {.Columns = New List(Of ResultColumn), .Rows = New List(Of Object())}
        For i = 0 To count - 1
            Dim sp = colSpecs(i)
            Dim baseMeta As ColumnMeta = Nothing
            If baseTables(i) IsNot Nothing AndAlso baseCols(i) IsNot Nothing Then
                Dim tm = Catalog.GetTable(baseTables(i))
                If tm IsNot Nothing Then baseMeta = tm.Find(baseCols(i))
            End If
            Dim t As TypeInfo
            If sp IsNot Nothing AndAlso Not sp.IsColumnRef AndAlso sp.Type IsNot Nothing Then
                t = sp.Type
            ElseIf baseMeta IsNot Nothing AndAlso baseMeta.Type IsNot Nothing Then
                t = baseMeta.Type
            ElseIf sp IsNot Nothing AndAlso sp.Type IsNot Nothing Then
                t = sp.Type
            Else
                Dim idx = i
                t = InferType(o.Raw.Select(Function(row) row(idx)))
            End If
            o.Types.Add(t)
            Dim rc As New ResultColumn With {.Name = If(sp IsNot Nothing, sp.Name, names(i)), .Kind = t.Kind}
            If t.Kind = ColumnKind.Decimal OrElse t.Kind = ColumnKind.Money Then
                rc.Precision = t.Precision
                rc.Scale = t.Scale
            End If
            If baseMeta IsNot Nothing Then
                rc.BaseTable = baseMeta.Table.Name
                rc.BaseColumn = baseMeta.Name
                rc.IsKey = baseMeta.IsKey
                rc.IsIdentity = baseMeta.IsIdentity
                rc.Nullable = baseMeta.Nullable
            End If
            res.Columns.Add(rc)
        Next
        For Each raw In o.Raw
            Dim row(count - 1) As Object
            For i = 0 To count - 1
                row(i) = ToClr(raw(i), o.Types(i))
            Next
            res.Rows.Add(row)
        Next
        res.RowCount = res.Rows.Count
        o.Result = res
        Return o
    End Function

    ' ================================================================== cursors

    Private Function GetCursor(id As CursorId) As CursorState
        If id Is Nothing OrElse id.Name Is Nothing OrElse id.Name.Identifier Is Nothing Then Throw TSqlTranslator.Unsupported(id)
        Dim name = id.Name.Identifier.Value
        Dim c As CursorState = Nothing
        If Not _cursors.TryGetValue(name, c) Then Throw New SqlEngineException(16916, $"A cursor with the name '{name}' does not exist.")
        Return c
    End Function

    Private Sub DoDeclareCursor(st As DeclareCursorStatement)
        Dim name = st.Name.Value
        If _cursors.ContainsKey(name) Then Throw New SqlEngineException(16915, $"A cursor with the name '{name}' already exists.")
        Dim kinds = st.CursorDefinition.Options.Select(Function(o) o.OptionKind).ToList()
        _cursors(name) = New CursorState With {
            .Name = name, .Statement = st.CursorDefinition.Select,
            .ForwardOnly = Not kinds.Contains(CursorOptionKind.Scroll) AndAlso (kinds.Contains(CursorOptionKind.ForwardOnly) OrElse kinds.Contains(CursorOptionKind.FastForward) OrElse
                           Not (kinds.Contains(CursorOptionKind.Static) OrElse kinds.Contains(CursorOptionKind.Keyset) OrElse kinds.Contains(CursorOptionKind.Dynamic) OrElse kinds.Contains(CursorOptionKind.Insensitive)))}
    End Sub

    Private Sub DoOpen(st As OpenCursorStatement)
        Dim c = GetCursor(st.Cursor)
        If c.IsOpen Then Throw New SqlEngineException(16905, "The cursor is already open.")
        Dim tr = Translate(c.Statement, Function() _translator.TranslateSelect(c.Statement))
        If tr.Specs.Any(Function(x) x.Variable IsNot Nothing) Then Throw New SqlEngineException(154, "variable assignment is not allowed in a cursor declaration.")
        ' The whole result is read when the cursor opens, so even DYNAMIC or KEYSET cursors never
        ' see later changes, and @@FETCH_STATUS -2 (row deleted) never occurs. SQL Server cursors
        ' of those kinds do see updates and deletes.
        c.Output = RunQuery(tr, False)
        c.Pos = -1
        c.IsOpen = True
        _rowCount = 0
    End Sub

    Private Sub DoFetch(st As FetchCursorStatement)
        Dim c = GetCursor(st.Cursor)
        If Not c.IsOpen Then Throw New SqlEngineException(16917, "Cursor is not open.")
        Dim n = c.Output.Raw.Count
        Dim orient = If(st.FetchType Is Nothing, FetchOrientation.Next, st.FetchType.Orientation)
        If orient = FetchOrientation.None Then orient = FetchOrientation.Next
        If c.ForwardOnly AndAlso orient <> FetchOrientation.Next Then Throw New SqlEngineException(16911, $"fetch: The fetch type {orient.ToString().ToLowerInvariant()} cannot be used with forward only cursors.")
        Dim offset As Long = 0
        If st.FetchType IsNot Nothing AndAlso st.FetchType.RowOffset IsNot Nothing Then offset = CLng(ToStorage(EvalScalar(st.FetchType.RowOffset), TypeInfo.FromName("bigint"), Nothing, 0, DateFormat))
        Dim p As Long
        Select Case orient
            Case FetchOrientation.Next : p = c.Pos + 1
            Case FetchOrientation.Prior : p = c.Pos - 1
            Case FetchOrientation.First : p = 0
            Case FetchOrientation.Last : p = n - 1
            Case FetchOrientation.Absolute : p = If(offset > 0, offset - 1, If(offset < 0, n + offset, -1))
            Case Else : p = c.Pos + offset
        End Select
        If p < 0 OrElse p >= n Then
            c.Pos = CInt(If(p < 0, -1, n))
            _fetchStatus = -1
            _rowCount = 0
            Return
        End If
        c.Pos = CInt(p)
        Dim raw = c.Output.Raw(c.Pos)
        If st.IntoVariables IsNot Nothing AndAlso st.IntoVariables.Count > 0 Then
            If st.IntoVariables.Count <> raw.Length Then Throw New SqlEngineException(16924, "Cursorfetch: The number of variables declared in the INTO list must match that of selected columns.")
            For i = 0 To raw.Length - 1
                VarType(st.IntoVariables(i).Name)
                Assign(st.IntoVariables(i).Name, raw(i), c.Output.Types(i))
            Next
        Else
            _results.Add(New StatementResult With {.Columns = c.Output.Result.Columns, .Rows = New List(Of Object()) From {c.Output.Result.Rows(c.Pos)}, .RowCount = 1})
        End If
        _fetchStatus = 0
        _rowCount = 1
    End Sub

    ' ================================================================== transactions

    Private Sub BeginTran()
        If _tranCount = 0 Then
            ExecSql("BEGIN IMMEDIATE")
            _savepoints.Clear()
            _tranName = Nothing
        End If
        _tranCount += 1
    End Sub

    Private Sub CommitTran()
        If _tranCount = 0 Then Throw New SqlEngineException(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        _tranCount -= 1
        If _tranCount = 0 Then ExecSql("COMMIT")
    End Sub

    Private Sub RollbackTran(name As String)
        If _tranCount = 0 Then Throw New SqlEngineException(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        If name IsNot Nothing AndAlso Not String.Equals(name, _tranName, StringComparison.OrdinalIgnoreCase) Then
            Dim i = _savepoints.FindLastIndex(Function(x) String.Equals(x, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New SqlEngineException(6401, $"Cannot roll back {name}. No transaction or savepoint of that name was found.")
            ExecSql("ROLLBACK TO " & TSqlTranslator.Q("sp_" & _savepoints(i)))
            _savepoints.RemoveRange(i + 1, _savepoints.Count - i - 1)
            Return
        End If
        _tranCount = 0
        _savepoints.Clear()
        ExecSql("ROLLBACK")
    End Sub

    Public Sub BeginTransaction()
        SyncLock _lock
            Try
                BeginTran()
            Catch ex As Exception
                Throw MapError(ex)
            End Try
        End SyncLock
    End Sub

    Public Sub CommitTransaction()
        SyncLock _lock
            Try
                CommitTran()
            Catch ex As Exception
                Throw MapError(ex)
            End Try
        End SyncLock
    End Sub

    Public Sub RollbackTransaction()
        SyncLock _lock
            Try
                RollbackTran(Nothing)
            Catch ex As Exception
                Throw MapError(ex)
            End Try
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SyncLock _lock
            If _conn Is Nothing Then Return
            Try
                If _tranCount > 0 Then ExecSql("ROLLBACK")
            Catch ex As SqliteException
            End Try
            _tranCount = 0
            _conn.Dispose()
            _conn = Nothing
        End SyncLock
    End Sub

    ' ================================================================== SQLite functions

    Private Function TypeFromDesc(o As Object) As TypeInfo
        If o Is Nothing OrElse TypeOf o Is DBNull Then Return Nothing
        Dim s = CStr(o)
        Dim t As TypeInfo = Nothing
        If Not _typeDescs.TryGetValue(s, t) Then
            t = TSqlTranslator.ParseTypeDesc(s)
            _typeDescs(s) = t
        End If
        Return t
    End Function

    ''' <summary>Runs a function body; a T-SQL error inside is kept so the statement reports it.</summary>
    Private Function Guard(f As Func(Of Object)) As Object
        Try
            Return If(f(), DBNull.Value)
        Catch ex As SqlEngineException
            _funcError = ex
            Throw
        End Try
    End Function

    Private Shared Function IsNull(o As Object) As Boolean
        Return o Is Nothing OrElse TypeOf o Is DBNull
    End Function

    Private Function ToDate(o As Object) As DateTime
        Dim s = ToStorage(o, TypeInfo.FromName("datetime"), Nothing, 0, DateFormat)
        Return DateTime.ParseExact(CStr(s), DateFormatIso, Inv)
    End Function

    Private Shared Function Txt(o As Object) As String
        Return StorageToText(o, Nothing)
    End Function

    Private Shared Function Num(o As Object) As Long
        Return CLng(ToStorage(o, TypeInfo.FromName("bigint"), Nothing, 0, "mdy"))
    End Function

    Private Shared ReadOnly LikeCache As New Concurrent.ConcurrentDictionary(Of String, Regex)

    ''' <summary>T-SQL LIKE pattern (% _ [abc] [^a-c]) as a regular expression, case-insensitive.</summary>
    Private Shared Function LikeRegex(pattern As String, escape As Char?, anchorStart As Boolean, anchorEnd As Boolean) As Regex
        Dim key = pattern & ChrW(0) & If(escape.HasValue, escape.Value.ToString(), "") & anchorStart.ToString() & anchorEnd.ToString()
        Return LikeCache.GetOrAdd(key, Function(k)
                                           Dim sb As New Text.StringBuilder(If(anchorStart, "^", ""))
                                           Dim i = 0
                                           While i < pattern.Length
                                               Dim ch = pattern(i)
                                               If escape.HasValue AndAlso ch = escape.Value AndAlso i + 1 < pattern.Length Then
                                                   sb.Append(Regex.Escape(pattern(i + 1).ToString()))
                                                   i += 2
                                                   Continue While
                                               End If
                                               Select Case ch
                                                   Case "%"c : sb.Append(".*")
                                                   Case "_"c : sb.Append(".")
                                                   Case "["c
                                                       Dim close = pattern.IndexOf("]"c, i + 1)
                                                       If close < 0 Then
                                                           sb.Append("\[")
                                                       Else
                                                           Dim body = pattern.Substring(i + 1, close - i - 1)
                                                           Dim neg = body.StartsWith("^")
                                                           If neg Then body = body.Substring(1)
                                                           sb.Append("[").Append(If(neg, "^", "")).Append(body.Replace("\", "\\").Replace("[", "\[")).Append("]")
                                                           i = close
                                                       End If
                                                   Case Else : sb.Append(Regex.Escape(ch.ToString()))
                                               End Select
                                               i += 1
                                           End While
                                           If anchorEnd Then sb.Append("$")
                                           Return New Regex(sb.ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
                                       End Function)
    End Function

    Private Shared Function DatePartName(p As String) As String
        Select Case p
            Case "yy", "yyyy", "year" : Return "year"
            Case "qq", "q", "quarter" : Return "quarter"
            Case "mm", "m", "month" : Return "month"
            Case "dy", "y", "dayofyear" : Return "dayofyear"
            Case "dd", "d", "day" : Return "day"
            Case "wk", "ww", "week" : Return "week"
            Case "dw", "w", "weekday" : Return "weekday"
            Case "hh", "hour" : Return "hour"
            Case "mi", "n", "minute" : Return "minute"
            Case "ss", "s", "second" : Return "second"
            Case "ms", "millisecond" : Return "millisecond"
        End Select
        ' Date parts that SQL Server also accepts, such as microsecond, nanosecond, iso_week and
        ' tzoffset, fail here with error 155.
        Throw New SqlEngineException(155, $"'{p}' is not a recognized datepart option.")
    End Function

    Private Shared Function DatePart(p As String, d As DateTime) As Long
        Select Case DatePartName(p)
            Case "year" : Return d.Year
            Case "quarter" : Return (d.Month - 1) \ 3 + 1
            Case "month" : Return d.Month
            Case "dayofyear" : Return d.DayOfYear
            Case "day" : Return d.Day
            ' Weeks and weekdays are counted from Sunday, which matches SQL Server under DATEFIRST
            ' 7. SET DATEFIRST, which SQL Server honours, has no effect here.
            Case "week" : Return (d.DayOfYear + CInt(New DateTime(d.Year, 1, 1).DayOfWeek) - 1) \ 7 + 1
            Case "weekday" : Return CInt(d.DayOfWeek) + 1
            Case "hour" : Return d.Hour
            Case "minute" : Return d.Minute
            Case "second" : Return d.Second
            Case Else : Return d.Millisecond
        End Select
    End Function

    ''' <summary>
    ''' Results are 64-bit numbers here. SQL Server's DATEDIFF returns int and raises error 535 when
    ''' the difference overflows, so DATEDIFF_BIG is needed there for large spans.
    ''' </summary>
    Private Shared Function DateDiff(p As String, a As DateTime, b As DateTime) As Long
        Select Case DatePartName(p)
            Case "year" : Return b.Year - a.Year
            Case "quarter" : Return (b.Year - a.Year) * 4L + ((b.Month - 1) \ 3 - (a.Month - 1) \ 3)
            Case "month" : Return (b.Year - a.Year) * 12L + b.Month - a.Month
            Case "day", "dayofyear", "weekday" : Return CLng((b.Date - a.Date).TotalDays)
            Case "week" : Return CLng((b.Date.AddDays(-CInt(b.DayOfWeek)) - a.Date.AddDays(-CInt(a.DayOfWeek))).TotalDays) \ 7
            Case "hour" : Return CLng(Math.Floor((b - a.Date).TotalHours) - Math.Floor((a - a.Date).TotalHours))
            Case "minute" : Return CLng((New DateTime(b.Year, b.Month, b.Day, b.Hour, b.Minute, 0) - New DateTime(a.Year, a.Month, a.Day, a.Hour, a.Minute, 0)).TotalMinutes)
            Case "second" : Return CLng((New DateTime(b.Year, b.Month, b.Day, b.Hour, b.Minute, b.Second) - New DateTime(a.Year, a.Month, a.Day, a.Hour, a.Minute, a.Second)).TotalSeconds)
            Case Else : Return CLng((b - a).TotalMilliseconds)
        End Select
    End Function

    ''' <summary>
    ''' An out-of-range result is not turned into SQL Server's error 517. The .NET range exception
    ''' from AddYears, AddDays and the like comes through instead.
    ''' </summary>
    Private Shared Function DateAdd(p As String, n As Long, d As DateTime) As DateTime
        Select Case DatePartName(p)
            Case "year" : Return d.AddYears(CInt(n))
            Case "quarter" : Return d.AddMonths(CInt(n * 3))
            Case "month" : Return d.AddMonths(CInt(n))
            Case "week" : Return d.AddDays(n * 7)
            Case "hour" : Return d.AddHours(n)
            Case "minute" : Return d.AddMinutes(n)
            Case "second" : Return d.AddSeconds(n)
            Case "millisecond" : Return d.AddMilliseconds(n)
            Case Else : Return d.AddDays(n)
        End Select
    End Function

    Private Sub RegisterFunctions()
        Dim c = _conn
        c.CreateCollation("TSQL", Function(a As String, b As String) String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), CultureInfo.InvariantCulture, CompareOptions.IgnoreCase))
        c.CreateFunction(Of Object, Object, Object)("like", Function(p, v) Guard(Function() If(IsNull(p) OrElse IsNull(v), DBNull.Value, CObj(If(LikeRegex(Txt(p), Nothing, True, True).IsMatch(Txt(v)), 1L, 0L)))), True)
        c.CreateFunction(Of Object, Object, Object, Object)("like", Function(p, v, e) Guard(Function() If(IsNull(p) OrElse IsNull(v), DBNull.Value, CObj(If(LikeRegex(Txt(p), If(IsNull(e) OrElse Txt(e) = "", CType(Nothing, Char?), Txt(e)(0)), True, True).IsMatch(Txt(v)), 1L, 0L)))), True)
        c.CreateFunction(Of Object, Object)("tsql_upper", Function(v) If(IsNull(v), DBNull.Value, CObj(Txt(v).ToUpperInvariant())), True)
        c.CreateFunction(Of Object, Object)("tsql_lower", Function(v) If(IsNull(v), DBNull.Value, CObj(Txt(v).ToLowerInvariant())), True)
        c.CreateFunction(Of Object, Object, Object)("tsql_conv", Function(v, d) Guard(Function() ToStorage(v, TypeFromDesc(d), Nothing, 0, DateFormat)), False)
        c.CreateFunction(Of Object, Object, Object, Object, Object, Object)("tsql_cast",
            Function(v, src, dst, style, isTry) Guard(Function()
                                                          Try
                                                              Return ToStorage(v, TypeFromDesc(dst), TypeFromDesc(src), CInt(If(IsNull(style), 0L, Num(style))), DateFormat)
                                                          Catch ex As SqlEngineException When Num(isTry) <> 0
                                                              Return DBNull.Value
                                                          End Try
                                                      End Function), False)
        c.CreateFunction(Of Object, Object, Object)("tsql_left", Function(s, n) Guard(Function()
                                                                                          If IsNull(s) OrElse IsNull(n) Then Return DBNull.Value
                                                                                          Dim k = Num(n)
                                                                                          If k < 0 Then Throw New SqlEngineException(536, "Invalid length parameter passed to the left function.")
                                                                                          Dim t = Txt(s)
                                                                                          Return t.Substring(0, CInt(Math.Min(k, t.Length)))
                                                                                      End Function), True)
        c.CreateFunction(Of Object, Object, Object)("tsql_right", Function(s, n) Guard(Function()
                                                                                           If IsNull(s) OrElse IsNull(n) Then Return DBNull.Value
                                                                                           Dim k = Num(n)
                                                                                           If k < 0 Then Throw New SqlEngineException(536, "Invalid length parameter passed to the right function.")
                                                                                           Dim t = Txt(s)
                                                                                           Return t.Substring(t.Length - CInt(Math.Min(k, t.Length)))
                                                                                       End Function), True)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_replace", Function(s, f, r) Guard(Function()
                                                                                                       If IsNull(s) OrElse IsNull(f) OrElse IsNull(r) Then Return DBNull.Value
                                                                                                       Dim ff = Txt(f)
                                                                                                       If ff = "" Then Return Txt(s)
                                                                                                       Return Txt(s).Replace(ff, Txt(r), StringComparison.OrdinalIgnoreCase)
                                                                                                   End Function), True)
        Dim charIndex = Function(f As Object, s As Object, st As Object) As Object
                            If IsNull(f) OrElse IsNull(s) Then Return DBNull.Value
                            Dim ff = Txt(f), ss = Txt(s)
                            Dim start = CInt(Math.Max(0, If(IsNull(st), 1L, Num(st)) - 1))
                            If ff = "" OrElse start >= ss.Length Then Return 0L
                            Return CLng(ss.IndexOf(ff, start, StringComparison.OrdinalIgnoreCase) + 1)
                        End Function
        c.CreateFunction(Of Object, Object, Object)("tsql_charindex", Function(f, s) Guard(Function() charIndex(f, s, Nothing)), True)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_charindex", Function(f, s, st) Guard(Function() charIndex(f, s, st)), True)
        c.CreateFunction(Of Object, Object, Object)("tsql_patindex", Function(p, s) Guard(Function()
                                                                                              If IsNull(p) OrElse IsNull(s) Then Return DBNull.Value
                                                                                              Dim pat = Txt(p)
                                                                                              Dim anchorStart = Not pat.StartsWith("%")
                                                                                              Dim core = If(anchorStart, pat, pat.Substring(1))
                                                                                              Dim anchorEnd = Not core.EndsWith("%")
                                                                                              If Not anchorEnd Then core = core.Substring(0, core.Length - 1)
                                                                                              Dim st = anchorStart, en = anchorEnd
                                                                                              Dim m = LikeRegex(core, Nothing, st, en).Match(Txt(s))
                                                                                              Return If(m.Success, CLng(m.Index + 1), 0L)
                                                                                          End Function), True)
        c.CreateFunction(Of Object, Object, Object)("tsql_replicate", Function(s, n) Guard(Function()
                                                                                               If IsNull(s) OrElse IsNull(n) Then Return DBNull.Value
                                                                                               Dim k = Num(n)
                                                                                               If k < 0 Then Return DBNull.Value
                                                                                               Return String.Concat(Enumerable.Repeat(Txt(s), CInt(k)))
                                                                                           End Function), True)
        c.CreateFunction(Of Object, Object)("tsql_reverse", Function(s) If(IsNull(s), DBNull.Value, CObj(New String(Txt(s).Reverse().ToArray()))), True)
        Dim round = Function(x As Object, n As Object, f As Object) As Object
                        If IsNull(x) OrElse IsNull(n) Then Return DBNull.Value
                        Dim digits = CInt(Num(n))
                        Dim trunc = Not IsNull(f) AndAlso Num(f) <> 0
                        If TypeOf x Is Long Then
                            If digits >= 0 Then Return x
                            Dim p = CLng(Math.Pow(10, -digits))
                            Dim v = CLng(x)
                            Return If(trunc, v \ p * p, CLng(Math.Round(CDec(v) / p, MidpointRounding.AwayFromZero)) * p)
                        End If
                        Dim d = CDbl(ToStorage(x, TypeInfo.FromName("float"), Nothing, 0, "mdy"))
                        If digits >= 0 Then
                            Dim pf = Math.Pow(10, Math.Min(digits, 15))
                            Return If(trunc, Math.Truncate(d * pf) / pf, CDbl(Math.Round(CDec(d), Math.Min(digits, 15), MidpointRounding.AwayFromZero)))
                        End If
                        Dim q = Math.Pow(10, -digits)
                        Return If(trunc, Math.Truncate(d / q) * q, Math.Round(d / q, MidpointRounding.AwayFromZero) * q)
                    End Function
        c.CreateFunction(Of Object, Object, Object)("tsql_round", Function(x, n) Guard(Function() round(x, n, Nothing)), True)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_round", Function(x, n, f) Guard(Function() round(x, n, f)), True)
        Dim math1 = Function(name As Object, x As Object, y As Object) As Object
                        Dim fn = Txt(name)
                        ' Any seed argument is ignored, and a new value is drawn on every call,
                        ' even once per row. In SQL Server, RAND(seed) repeats the same value for
                        ' the same seed.
                        If fn = "rand" Then Return _rand.NextDouble()
                        If IsNull(x) Then Return DBNull.Value
                        Dim isLong = TypeOf x Is Long
                        Dim d = CDbl(ToStorage(x, TypeInfo.FromName("float"), Nothing, 0, "mdy"))
                        Select Case fn
                            Case "floor" : Return If(isLong, x, Math.Floor(d))
                            Case "ceiling" : Return If(isLong, x, Math.Ceiling(d))
                            Case "sign" : Return If(isLong, CObj(CLng(Math.Sign(d))), CDbl(Math.Sign(d)))
                            ' A negative or zero input to sqrt, log or log10 gives NaN or infinity
                            ' here. SQL Server raises error 3623 (invalid floating point
                            ' operation) for these.
                            Case "sqrt" : Return Math.Sqrt(d)
                            Case "exp" : Return Math.Exp(d)
                            ' The y argument is not used for log, so LOG(8, 2) gives the natural
                            ' log of 8 here rather than 3 as in SQL Server.
                            Case "log" : Return Math.Log(d)
                            Case "log10" : Return Math.Log10(d)
                            Case "square" : Return d * d
                            Case "power"
                                If IsNull(y) Then Return DBNull.Value
                                Dim e = CDbl(ToStorage(y, TypeInfo.FromName("float"), Nothing, 0, "mdy"))
                                Dim r = Math.Pow(d, e)
                                ' For an integer base with a negative exponent the double result
                                ' is returned, so POWER(2, -1) gives 0.5 here. SQL Server gives 0,
                                ' because POWER keeps the integer type of its first argument.
                                If isLong AndAlso e >= 0 AndAlso Math.Abs(r) < 9.2E+18 Then Return CLng(Math.Truncate(r))
                                Return r
                        End Select
                        Return DBNull.Value
                    End Function
        c.CreateFunction(Of Object, Object, Object)("tsql_math", Function(n, x) Guard(Function() math1(n, x, Nothing)), False)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_math", Function(n, x, y) Guard(Function() math1(n, x, y)), False)
        c.CreateFunction(Of Object)("tsql_newid", Function() Guid.NewGuid().ToString().ToUpperInvariant(), False)
        c.CreateFunction(Of Object, Object)("tsql_isnumeric", Function(x)
                                                                  If IsNull(x) Then Return 0L
                                                                  If TypeOf x Is Long OrElse TypeOf x Is Double Then Return 1L
                                                                  Dim d As Double
                                                                  Return If(Double.TryParse(Txt(x).Trim().TrimStart("$"c), NumberStyles.Any, Inv, d), 1L, 0L)
                                                              End Function, True)
        c.CreateFunction(Of Object, Object, Object)("tsql_datepart", Function(p, d) Guard(Function() If(IsNull(d), DBNull.Value, CObj(DatePart(Txt(p), ToDate(d))))), False)
        c.CreateFunction(Of Object, Object, Object)("tsql_datename", Function(p, d) Guard(Function()
                                                                                              If IsNull(d) Then Return DBNull.Value
                                                                                              Dim dt = ToDate(d)
                                                                                              Select Case DatePartName(Txt(p))
                                                                                                  ' Month and weekday names are always English here,
                                                                                                  ' whatever SET LANGUAGE chose, while SQL Server uses
                                                                                                  ' the session language.
                                                                                                  Case "month" : Return dt.ToString("MMMM", Inv)
                                                                                                  Case "weekday" : Return dt.ToString("dddd", Inv)
                                                                                                  Case Else : Return DatePart(Txt(p), dt).ToString(Inv)
                                                                                              End Select
                                                                                          End Function), False)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_dateadd", Function(p, n, d) Guard(Function()
                                                                                                       If IsNull(n) OrElse IsNull(d) Then Return DBNull.Value
                                                                                                       Return DateAdd(Txt(p), Num(n), ToDate(d)).ToString(DateFormatIso, Inv)
                                                                                                   End Function), False)
        c.CreateFunction(Of Object, Object, Object, Object)("tsql_datediff", Function(p, a, b) Guard(Function()
                                                                                                        If IsNull(a) OrElse IsNull(b) Then Return DBNull.Value
                                                                                                        Return DateDiff(Txt(p), ToDate(a), ToDate(b))
                                                                                                    End Function), False)
    End Sub
End Class
