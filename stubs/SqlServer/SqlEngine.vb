' SQL Server stand-in (not the real server): the T-SQL engine. Each database is one SQLite file
' <dataFolder>/<name>.db. This file holds the engine, the catalog of T-SQL column types kept beside the
' SQLite tables, and the T-SQL type and value conversions. SqlSession.vb runs batches and
' TSqlTranslator.vb turns T-SQL statements into SQLite SQL.
Option Strict On
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Class SqlEngine
    Private ReadOnly _folder As String
    Private ReadOnly _initLock As New Object()
    Private _nextSpid As Integer = 51

    Public Sub New(dataFolder As String)
        _folder = Path.GetFullPath(dataFolder)
        Directory.CreateDirectory(_folder)
    End Sub

    Public Function DatabaseExists(name As String) As Boolean
        Return FindFile(name) IsNot Nothing
    End Function

    ''' <summary>Opens a session (one client connection); creates the database file if missing.</summary>
    Public Function OpenSession(database As String) As SqlSession
        Return New SqlSession(Me, database)
    End Function

    Friend Function NextSpid() As Integer
        Return Threading.Interlocked.Increment(_nextSpid)
    End Function

    ''' <summary>The existing file of database <paramref name="name"/> (case-insensitive), or Nothing.</summary>
    Friend Function FindFile(name As String) As String
        If Not IsValidName(name) Then Return Nothing
        For Each f In Directory.GetFiles(_folder, "*.db")
            If String.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase) Then Return f
        Next
        Return Nothing
    End Function

    Friend Shared Function IsValidName(name As String) As Boolean
        If String.IsNullOrWhiteSpace(name) OrElse name.Length > 128 Then Return False
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse name.Contains("/"c) OrElse name.Contains("\"c) Then Return False
        Return name <> "." AndAlso name <> ".."
    End Function

    ''' <summary>Path of the database file; creates and prepares it (WAL, catalog table) when missing.</summary>
    Friend Function PrepareFile(name As String, create As Boolean) As String
        If Not IsValidName(name) Then Throw New SqlEngineException(4060, $"Cannot open database ""{name}"" requested by the login. The login failed.", 11)
        SyncLock _initLock
            Dim f = FindFile(name)
            ' With create set, a missing database is made here as a new file; SQL Server opens
            ' only databases made by CREATE DATABASE.
            If f Is Nothing Then
                If Not create Then Throw New SqlEngineException(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.")
                f = Path.Combine(_folder, name & ".db")
            End If
            Using c As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = f, .Pooling = False}.ToString())
                c.Open()
                Using cmd = c.CreateCommand()
                    cmd.CommandText = "PRAGMA journal_mode=WAL; " & Catalog.CreateSql("main")
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return f
        End SyncLock
    End Function
End Class

''' <summary>A T-SQL data type as far as the engine needs it.</summary>
Friend NotInheritable Class TypeInfo
    Public Kind As ColumnKind
    ''' <summary>T-SQL type name, lower case (int, varchar, datetime ...).</summary>
    Public Name As String
    ''' <summary>Declared length of char/binary types; -1 = max; 0 = none given.</summary>
    Public Length As Integer
    Public Precision As Byte = 18
    Public Scale As Byte

    Public ReadOnly Property IsString As Boolean
        Get
            Return Kind = ColumnKind.NVarChar OrElse Kind = ColumnKind.NText
        End Get
    End Property

    Public ReadOnly Property IsNumeric As Boolean
        Get
            Select Case Kind
                Case ColumnKind.Int, ColumnKind.BigInt, ColumnKind.Bit, ColumnKind.Float, ColumnKind.Money, ColumnKind.Decimal
                    Return True
            End Select
            Return False
        End Get
    End Property

    ''' <summary>SQL Server's data type precedence (higher wins in an expression).</summary>
    Public ReadOnly Property Rank As Integer
        Get
            ' sql_variant and xml, which SQL Server ranks above every date type, get the ranks of
            ' NVarChar and NText here.
            Select Case Kind
                Case ColumnKind.DateTime : Return 10
                Case ColumnKind.Float : Return 9
                Case ColumnKind.Decimal : Return 8
                Case ColumnKind.Money : Return 7
                Case ColumnKind.BigInt : Return 6
                Case ColumnKind.Int : Return 5
                Case ColumnKind.Bit : Return 4
                Case ColumnKind.NText : Return 3
                Case ColumnKind.NVarChar : Return 2
                Case Else : Return 1
            End Select
        End Get
    End Property

    ''' <summary>Type from its T-SQL name and parameters (length, or precision and scale).</summary>
    Public Shared Function FromName(name As String, Optional p1 As Integer = 0, Optional p2 As Integer = 0) As TypeInfo
        Dim t As New TypeInfo With {.Name = name.ToLowerInvariant()}
        Select Case t.Name
            ' smallint and tinyint share the Int kind, and ToStorage checks the range only for
            ' int, so CAST(300 AS tinyint) succeeds here where SQL Server raises an arithmetic
            ' overflow.
            Case "int", "smallint", "tinyint" : t.Kind = ColumnKind.Int
            Case "bigint" : t.Kind = ColumnKind.BigInt
            Case "bit" : t.Kind = ColumnKind.Bit
            ' real is kept as a double, not rounded to single precision as in SQL Server.
            Case "float", "real" : t.Kind = ColumnKind.Float
            Case "money", "smallmoney"
                ' smallmoney gets money's precision 19 and no range check; SQL Server gives it
                ' precision 10.
                t.Kind = ColumnKind.Money : t.Precision = 19 : t.Scale = 4
            Case "decimal", "numeric", "dec"
                t.Kind = ColumnKind.Decimal
                ' A precision above 38 and a scale above the precision are cut down, e.g.
                ' decimal(40, 50) to decimal(38, 38), where SQL Server rejects the declaration.
                t.Precision = CByte(If(p1 > 0, Math.Min(p1, 38), 18))
                t.Scale = CByte(Math.Max(0, Math.Min(p2, t.Precision)))
            Case "datetime", "smalldatetime", "date", "datetime2", "time", "datetimeoffset" : t.Kind = ColumnKind.DateTime
            Case "text", "ntext", "xml" : t.Kind = ColumnKind.NText : t.Length = -1
            Case "binary", "varbinary", "image", "timestamp", "rowversion"
                t.Kind = ColumnKind.VarBinary : t.Length = If(t.Name = "image", -1, p1)
            Case Else
                ' char, varchar, nchar, nvarchar, uniqueidentifier, sysname, sql_variant ...
                t.Kind = ColumnKind.NVarChar
                ' char and nchar are not padded to their length as in SQL Server: CAST('ab' AS
                ' char(5)) gives 'ab' here, not 'ab   '.
                t.Length = If(t.Name = "sysname", 128, If(t.Name = "uniqueidentifier", 36, p1))
                If p1 = -1 Then t.Kind = ColumnKind.NText
        End Select
        Return t
    End Function

    Public Shared Function FromReference(dt As DataTypeReference) As TypeInfo
        Dim name As String = Nothing
        Dim ps As New List(Of Integer)
        Dim sq = TryCast(dt, SqlDataTypeReference)
        If sq IsNot Nothing Then
            name = sq.SqlDataTypeOption.ToString()
            For Each l In sq.Parameters
                If l.LiteralType = LiteralType.Max Then
                    ps.Add(-1)
                Else
                    Dim v As Integer
                    Integer.TryParse(l.Value, v)
                    ps.Add(v)
                End If
            Next
        ElseIf dt IsNot Nothing AndAlso dt.Name IsNot Nothing Then
            name = dt.Name.BaseIdentifier.Value
        End If
        If name Is Nothing Then Return FromName("sql_variant")
        Return FromName(name, If(ps.Count > 0, ps(0), 0), If(ps.Count > 1, ps(1), 0))
    End Function

    ''' <summary>Type of a .NET value passed as a parameter.</summary>
    Public Shared Function FromClr(v As Object) As TypeInfo
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is SByte OrElse TypeOf v Is UShort Then Return FromName("int")
        If TypeOf v Is Long OrElse TypeOf v Is UInteger OrElse TypeOf v Is ULong Then Return FromName("bigint")
        If TypeOf v Is Boolean Then Return FromName("bit")
        If TypeOf v Is Double OrElse TypeOf v Is Single Then Return FromName("float")
        If TypeOf v Is Decimal Then
            Dim sc = (Decimal.GetBits(CDec(v))(3) >> 16) And &HFF
            Return FromName("decimal", 38, sc)
        End If
        If TypeOf v Is DateTime OrElse TypeOf v Is DateTimeOffset Then Return FromName("datetime")
        If TypeOf v Is Byte() Then Return FromName("varbinary", -1)
        Return FromName("nvarchar", 4000)
    End Function

    ''' <summary>Type name for the SQLite table: gives the right column affinity.</summary>
    Public Function SqliteType() As String
        Select Case Kind
            Case ColumnKind.Int, ColumnKind.BigInt, ColumnKind.Bit : Return "INT" ' not INTEGER: that would make a one-column key the rowid
            Case ColumnKind.Float : Return "REAL"
            Case ColumnKind.Money, ColumnKind.Decimal : Return "NUMERIC"
            Case ColumnKind.VarBinary : Return "BLOB"
            Case Else : Return "TEXT"
        End Select
    End Function
End Class

Friend NotInheritable Class ColumnMeta
    Public Table As TableMeta
    Public Name As String
    Public Type As TypeInfo
    Public IsIdentity As Boolean
    Public IsKey As Boolean
    Public Nullable As Boolean = True
End Class

Friend NotInheritable Class TableMeta
    Public Name As String
    Public IsTemp As Boolean
    Public Columns As New List(Of ColumnMeta)

    Public Function Find(col As String) As ColumnMeta
        For Each c In Columns
            If String.Equals(c.Name, col, StringComparison.OrdinalIgnoreCase) Then Return c
        Next
        Return Nothing
    End Function

    Public ReadOnly Property IdentityColumn As ColumnMeta
        Get
            Return Columns.FirstOrDefault(Function(c) c.IsIdentity)
        End Get
    End Property
End Class

''' <summary>The T-SQL column types of the tables, kept in the side table __tsql_columns (temp tables in temp.__tsql_columns).</summary>
Friend NotInheritable Class Catalog
    Private ReadOnly _conn As SqliteConnection
    Private ReadOnly _cache As New Dictionary(Of String, TableMeta)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(conn As SqliteConnection)
        _conn = conn
    End Sub

    Public Shared Function CreateSql(schema As String) As String
        Return $"CREATE TABLE IF NOT EXISTS {schema}.__tsql_columns (tbl TEXT NOT NULL COLLATE NOCASE, col TEXT NOT NULL COLLATE NOCASE, ord INTEGER, type TEXT, len INTEGER, prec INTEGER, scale INTEGER, is_identity INTEGER, is_key INTEGER, nullable INTEGER, PRIMARY KEY (tbl, col));"
    End Function

    Public Sub Invalidate()
        _cache.Clear()
    End Sub

    ''' <summary>The table or view named <paramref name="name"/>, or Nothing when it does not exist.</summary>
    Public Function GetTable(name As String) As TableMeta
        Dim t As TableMeta = Nothing
        If _cache.TryGetValue(name, t) Then Return t
        t = Load(name)
        If t IsNot Nothing Then _cache(name) = t
        Return t
    End Function

    Private Function Load(name As String) As TableMeta
        Dim schema As String = Nothing, realName As String = Nothing
        For Each s In {"temp", "main"}
            Using cmd = _conn.CreateCommand()
                cmd.CommandText = $"SELECT name FROM {s}.sqlite_master WHERE type IN ('table','view') AND name = $n COLLATE NOCASE"
                cmd.Parameters.AddWithValue("$n", name)
                Dim r = cmd.ExecuteScalar()
                If r IsNot Nothing Then schema = s : realName = CStr(r) : Exit For
            End Using
        Next
        If schema Is Nothing OrElse realName.StartsWith("__tsql", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim t As New TableMeta With {.Name = realName, .IsTemp = schema = "temp"}
        Using cmd = _conn.CreateCommand()
            cmd.CommandText = $"SELECT col, type, len, prec, scale, is_identity, is_key, nullable FROM {schema}.__tsql_columns WHERE tbl = $n ORDER BY ord"
            cmd.Parameters.AddWithValue("$n", realName)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim ty = TypeInfo.FromName(r.GetString(1), CInt(r.GetInt64(2)))
                    If ty.Kind = ColumnKind.Decimal Then ty = TypeInfo.FromName(r.GetString(1), CInt(r.GetInt64(3)), CInt(r.GetInt64(4)))
                    t.Columns.Add(New ColumnMeta With {.Table = t, .Name = r.GetString(0), .Type = ty, .IsIdentity = r.GetInt64(5) <> 0, .IsKey = r.GetInt64(6) <> 0, .Nullable = r.GetInt64(7) <> 0})
                End While
            End Using
        End Using
        If t.Columns.Count = 0 Then
            ' A view or a table made without the catalog: take SQLite's declared types.
            Using cmd = _conn.CreateCommand()
                cmd.CommandText = $"PRAGMA {schema}.table_info(""{realName.Replace("""", """""")}"")"
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim decl = If(r.IsDBNull(2), "", r.GetString(2)).ToUpperInvariant()
                        Dim ty As TypeInfo = Nothing
                        If decl.Contains("INT") Then
                            ty = TypeInfo.FromName("int")
                        ElseIf decl.Contains("CHAR") OrElse decl.Contains("TEXT") OrElse decl.Contains("CLOB") Then
                            ty = TypeInfo.FromName("nvarchar", 4000)
                        ElseIf decl.Contains("REAL") OrElse decl.Contains("FLOA") OrElse decl.Contains("DOUB") Then
                            ty = TypeInfo.FromName("float")
                        ElseIf decl.Contains("BLOB") Then
                            ty = TypeInfo.FromName("varbinary", -1)
                        End If
                        t.Columns.Add(New ColumnMeta With {.Table = t, .Name = r.GetString(1), .Type = ty, .Nullable = r.GetInt64(3) = 0, .IsKey = r.GetInt64(5) <> 0})
                    End While
                End Using
            End Using
        End If
        Return t
    End Function

    Public Sub AddColumns(t As TableMeta)
        Dim schema = If(t.IsTemp, "temp", "main")
        Dim ord As Integer
        Using cmd = _conn.CreateCommand()
            cmd.CommandText = $"SELECT coalesce(max(ord), 0) FROM {schema}.__tsql_columns WHERE tbl = $n"
            cmd.Parameters.AddWithValue("$n", t.Name)
            ord = CInt(CLng(cmd.ExecuteScalar()))
        End Using
        For Each c In t.Columns
            ord += 1
            Using cmd = _conn.CreateCommand()
                cmd.CommandText = $"INSERT OR REPLACE INTO {schema}.__tsql_columns VALUES ($t, $c, $o, $ty, $l, $p, $s, $i, $k, $n)"
                cmd.Parameters.AddWithValue("$t", t.Name)
                cmd.Parameters.AddWithValue("$c", c.Name)
                cmd.Parameters.AddWithValue("$o", ord)
                cmd.Parameters.AddWithValue("$ty", c.Type.Name)
                cmd.Parameters.AddWithValue("$l", c.Type.Length)
                cmd.Parameters.AddWithValue("$p", CInt(c.Type.Precision))
                cmd.Parameters.AddWithValue("$s", CInt(c.Type.Scale))
                cmd.Parameters.AddWithValue("$i", If(c.IsIdentity, 1, 0))
                cmd.Parameters.AddWithValue("$k", If(c.IsKey, 1, 0))
                cmd.Parameters.AddWithValue("$n", If(c.Nullable, 1, 0))
                cmd.ExecuteNonQuery()
            End Using
        Next
        Invalidate()
    End Sub

    Public Sub SetKey(table As String, temp As Boolean, column As String)
        Using cmd = _conn.CreateCommand()
            cmd.CommandText = $"UPDATE {If(temp, "temp", "main")}.__tsql_columns SET is_key = 1, nullable = 0 WHERE tbl = $t AND col = $c"
            cmd.Parameters.AddWithValue("$t", table)
            cmd.Parameters.AddWithValue("$c", column)
            cmd.ExecuteNonQuery()
        End Using
        Invalidate()
    End Sub

    Public Sub RemoveColumns(table As String, temp As Boolean, Optional column As String = Nothing)
        Using cmd = _conn.CreateCommand()
            cmd.CommandText = $"DELETE FROM {If(temp, "temp", "main")}.__tsql_columns WHERE tbl = $t" & If(column Is Nothing, "", " AND col = $c")
            cmd.Parameters.AddWithValue("$t", table)
            If column IsNot Nothing Then cmd.Parameters.AddWithValue("$c", column)
            cmd.ExecuteNonQuery()
        End Using
        Invalidate()
    End Sub
End Class

''' <summary>T-SQL value conversions. "Storage" values are what SQLite keeps: Long, Double, String (dates as
''' 'yyyy-MM-dd HH:mm:ss.fff'), Byte() or DBNull.</summary>
Friend Module TSqlValues
    Public Const DateFormatIso As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly BaseDate As New DateTime(1900, 1, 1)

    ''' <summary>Converts a .NET parameter value to its storage form.</summary>
    Public Function ClrToStorage(v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is SByte OrElse TypeOf v Is UShort OrElse TypeOf v Is UInteger OrElse TypeOf v Is Long Then Return Convert.ToInt64(v)
        If TypeOf v Is ULong Then Return CLng(CULng(v))
        ' decimal and money parameters become doubles, so digits past a double's precision are
        ' lost, unlike SQL Server's exact types.
        If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return Convert.ToDouble(v)
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFormatIso, Inv)
        ' The offset is dropped and the clock time kept; SQL Server's datetimeoffset keeps the
        ' offset.
        If TypeOf v Is DateTimeOffset Then Return DirectCast(v, DateTimeOffset).DateTime.ToString(DateFormatIso, Inv)
        If TypeOf v Is Byte() Then Return v
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        If TypeOf v Is TimeSpan Then Return DirectCast(v, TimeSpan).ToString()
        Return v.ToString()
    End Function

    Private Function ConvFail(v As Object, target As TypeInfo) As SqlEngineException
        Dim s = StorageToText(v, Nothing)
        Select Case target.Kind
            Case ColumnKind.DateTime
                Return New SqlEngineException(241, "Conversion failed when converting date and/or time from character string.")
            Case ColumnKind.Float, ColumnKind.Decimal
                Return New SqlEngineException(8114, $"Error converting data type varchar to {If(target.Kind = ColumnKind.Float, "float", "numeric")}.")
            Case ColumnKind.Money
                Return New SqlEngineException(235, "Cannot convert a char value to money. The char value has incorrect syntax.")
            Case Else
                Return New SqlEngineException(245, $"Conversion failed when converting the varchar value '{s}' to data type {target.Name}.")
        End Select
    End Function

    ''' <summary>Converts a storage value to the storage form of type <paramref name="target"/> (CAST/CONVERT,
    ''' assignment to a variable or a column). <paramref name="src"/> is the static source type when known.</summary>
    Public Function ToStorage(v As Object, target As TypeInfo, src As TypeInfo, style As Integer, dateFormat As String) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        If target Is Nothing Then Return v
        Select Case target.Kind
            Case ColumnKind.Int, ColumnKind.BigInt
                Dim r As Long
                If TypeOf v Is Long Then
                    r = CLng(v)
                ElseIf TypeOf v Is Double Then
                    r = CLng(Math.Truncate(CDbl(v)))
                ElseIf TypeOf v Is String Then
                    Dim s = CStr(v).Trim()
                    If s = "" Then
                        r = 0
                    ElseIf Not Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, r) Then
                        Throw ConvFail(v, target)
                    End If
                Else
                    Throw ConvFail(v, target)
                End If
                If target.Kind = ColumnKind.Int AndAlso (r > Integer.MaxValue OrElse r < Integer.MinValue) AndAlso target.Name = "int" Then
                    Throw New SqlEngineException(8115, "Arithmetic overflow error converting expression to data type int.")
                End If
                Return r
            Case ColumnKind.Bit
                If TypeOf v Is Long Then Return If(CLng(v) <> 0, 1L, 0L)
                If TypeOf v Is Double Then Return If(CDbl(v) <> 0, 1L, 0L)
                If TypeOf v Is String Then
                    Dim s = CStr(v).Trim()
                    If s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return 1L
                    If s.Equals("false", StringComparison.OrdinalIgnoreCase) OrElse s = "" Then Return 0L
                    Dim d As Double
                    If Double.TryParse(s, NumberStyles.Float, Inv, d) Then Return If(d <> 0, 1L, 0L)
                End If
                Throw ConvFail(v, target)
            Case ColumnKind.Float, ColumnKind.Money, ColumnKind.Decimal
                Dim d As Double
                If TypeOf v Is Long Then
                    d = CLng(v)
                ElseIf TypeOf v Is Double Then
                    d = CDbl(v)
                ElseIf TypeOf v Is String Then
                    Dim s = CStr(v).Trim()
                    If target.Kind = ColumnKind.Money Then s = s.TrimStart("$"c).Replace(",", "")
                    If s = "" AndAlso target.Kind <> ColumnKind.Decimal Then
                        d = 0
                    ElseIf Not Double.TryParse(s, NumberStyles.Float, Inv, d) Then
                        Throw ConvFail(v, target)
                    End If
                Else
                    Throw ConvFail(v, target)
                End If
                ' Only the scale is applied, and the result is a double: 12345.678 into
                ' decimal(5,2) gives 12345.68 here, where SQL Server raises an arithmetic
                ' overflow.
                If target.Kind <> ColumnKind.Float Then d = Math.Round(d, target.Scale, MidpointRounding.AwayFromZero)
                If target.Kind = ColumnKind.Decimal AndAlso target.Scale = 0 AndAlso Math.Abs(d) < 9.2E+18 Then Return CLng(d)
                Return d
            Case ColumnKind.DateTime
                ' A number is taken as days after 1900-01-01 for every date kind, with its time
                ' part kept even for date, e.g. 1.5 gives 1900-01-02 12:00:00.000. SQL Server
                ' allows this only for datetime and smalldatetime.
                If TypeOf v Is Long OrElse TypeOf v Is Double Then Return BaseDate.AddDays(Convert.ToDouble(v)).ToString(DateFormatIso, Inv)
                If TypeOf v Is String Then
                    Dim dt = ParseDate(CStr(v), dateFormat)
                    If dt.HasValue Then
                        If target.Name = "date" Then Return dt.Value.Date.ToString(DateFormatIso, Inv)
                        ' Milliseconds are kept as given, where SQL Server rounds datetime to
                        ' 1/300 second and smalldatetime to the minute.
                        Return dt.Value.ToString(DateFormatIso, Inv)
                    End If
                End If
                Throw ConvFail(v, target)
            Case ColumnKind.VarBinary
                If TypeOf v Is Byte() Then Return v
                ' Text becomes UTF-8 bytes: CAST(N'ab' AS varbinary) is 0x6162 here and
                ' 0x61006200, UTF-16, in SQL Server.
                If TypeOf v Is String Then Return Text.Encoding.UTF8.GetBytes(CStr(v))
                If TypeOf v Is Long Then
                    Dim b = BitConverter.GetBytes(CLng(v))
                    Array.Reverse(b)
                    ' The width follows the value, not the type: a bigint holding 5 gives the 4
                    ' bytes 0x00000005, where SQL Server gives 8.
                    Return If(CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue, b.Skip(4).ToArray(), b)
                End If
                Throw ConvFail(v, target)
            Case Else
                Dim s = StorageToText(v, src, style)
                ' Length 0 sets no limit, so CAST(x AS varchar) keeps all the text where SQL
                ' Server cuts it to 30 characters. Longer text is cut silently here, where SQL
                ' Server's INSERT and UPDATE raise a truncation error.
                If target.Length > 0 AndAlso s.Length > target.Length Then s = s.Substring(0, target.Length)
                If target.Name = "uniqueidentifier" AndAlso Not Guid.TryParse(s, Nothing) Then
                    Throw New SqlEngineException(8169, "Conversion failed when converting from a character string to uniqueidentifier.")
                End If
                Return s
        End Select
    End Function

    ''' <summary>Text form of a storage value, as CAST(x AS varchar) gives it for the source type.</summary>
    Public Function StorageToText(v As Object, src As TypeInfo, Optional style As Integer = 0) As String
        If TypeOf v Is String Then
            Dim s = CStr(v)
            If src IsNot Nothing AndAlso src.Kind = ColumnKind.DateTime Then
                Dim d = ParseDate(s, "ymd")
                If d.HasValue Then Return FormatDate(d.Value, style, src.Name)
            End If
            Return s
        End If
        If TypeOf v Is Long Then
            Dim l = CLng(v)
            If src IsNot Nothing Then
                Select Case src.Kind
                    Case ColumnKind.Money : Return l.ToString(Inv) & ".00"
                    Case ColumnKind.Decimal : If src.Scale > 0 Then Return l.ToString(Inv) & "." & New String("0"c, src.Scale)
                    Case ColumnKind.DateTime : Return FormatDate(BaseDate.AddDays(l), style, src.Name)
                End Select
            End If
            Return l.ToString(Inv)
        End If
        If TypeOf v Is Double Then
            Dim d = CDbl(v)
            If src IsNot Nothing Then
                Select Case src.Kind
                    Case ColumnKind.Money : Return Math.Round(d, 2, MidpointRounding.AwayFromZero).ToString("0.00", Inv)
                    Case ColumnKind.Decimal : Return Math.Round(d, src.Scale, MidpointRounding.AwayFromZero).ToString("F" & src.Scale, Inv)
                    Case ColumnKind.Int, ColumnKind.BigInt : Return CLng(Math.Truncate(d)).ToString(Inv)
                    Case ColumnKind.Float : Return FloatText(d)
                End Select
            End If
            Return d.ToString("R", Inv)
        End If
        If TypeOf v Is Byte() Then Return Text.Encoding.UTF8.GetString(DirectCast(v, Byte()))
        Return Convert.ToString(v, Inv)
    End Function

    ''' <summary>float to varchar (style 0): six significant digits, scientific as 1.23457e+006.</summary>
    Private Function FloatText(d As Double) As String
        Dim s = d.ToString("G6", Inv)
        Dim e = s.IndexOf("E"c)
        If e < 0 Then Return s
        Dim mant = s.Substring(0, e)
        Dim sign = s(e + 1)
        Dim ex = s.Substring(e + 2).TrimStart("0"c).PadLeft(3, "0"c)
        Return mant & "e" & sign & ex
    End Function

    Public Function FormatDate(d As DateTime, style As Integer, Optional typeName As String = "datetime") As String
        Select Case style
            Case 1 : Return d.ToString("MM/dd/yy", Inv)
            Case 101 : Return d.ToString("MM/dd/yyyy", Inv)
            Case 2 : Return d.ToString("yy.MM.dd", Inv)
            Case 102 : Return d.ToString("yyyy.MM.dd", Inv)
            Case 3 : Return d.ToString("dd/MM/yy", Inv)
            Case 103 : Return d.ToString("dd/MM/yyyy", Inv)
            Case 4 : Return d.ToString("dd.MM.yy", Inv)
            Case 104 : Return d.ToString("dd.MM.yyyy", Inv)
            Case 5 : Return d.ToString("dd-MM-yy", Inv)
            Case 105 : Return d.ToString("dd-MM-yyyy", Inv)
            Case 6 : Return d.ToString("dd MMM yy", Inv)
            Case 106 : Return d.ToString("dd MMM yyyy", Inv)
            Case 7 : Return d.ToString("MMM dd, yy", Inv)
            Case 107 : Return d.ToString("MMM dd, yyyy", Inv)
            Case 8, 108 : Return d.ToString("HH:mm:ss", Inv)
            Case 10 : Return d.ToString("MM-dd-yy", Inv)
            Case 110 : Return d.ToString("MM-dd-yyyy", Inv)
            Case 11 : Return d.ToString("yy/MM/dd", Inv)
            Case 111 : Return d.ToString("yyyy/MM/dd", Inv)
            Case 12 : Return d.ToString("yyMMdd", Inv)
            Case 112 : Return d.ToString("yyyyMMdd", Inv)
            Case 20, 120 : Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
            Case 21, 121, 25 : Return d.ToString(DateFormatIso, Inv)
            Case 23 : Return d.ToString("yyyy-MM-dd", Inv)
            ' SQL Server leaves out the .mmm part in style 126 for a datetime whose milliseconds
            ' are 0; here it is always written.
            Case 126, 127 : Return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv)
            Case 9, 109 : Return d.ToString("MMM dd yyyy  h:mm:ss:ffftt", Inv).Replace("  ", If(d.Hour Mod 12 = 0 OrElse d.Hour Mod 12 >= 10, " ", "  "))
            Case 13, 113 : Return d.ToString("dd MMM yyyy HH:mm:ss:fff", Inv)
            Case 14, 114 : Return d.ToString("HH:mm:ss:fff", Inv)
            Case Else
                ' time, datetime2 and datetimeoffset also fall to the month-name form below, e.g.
                ' a time of 12:30 gives 'Jan  1 1900 12:30PM', where SQL Server writes them in ISO
                ' form.
                If typeName = "date" Then Return d.ToString("yyyy-MM-dd", Inv)
                Dim day = d.Day.ToString(Inv).PadLeft(2)
                Dim h = d.Hour Mod 12
                If h = 0 Then h = 12
                Return d.ToString("MMM", Inv) & " " & day & " " & d.Year.ToString(Inv) & " " & h.ToString(Inv).PadLeft(2) & ":" & d.ToString("mm", Inv) & If(d.Hour < 12, "AM", "PM")
        End Select
    End Function

    Private ReadOnly IsoFormats As String() = {
        "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd",
        "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm",
        "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.FFF", "yyyyMMdd HH:mm",
        "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "yyyy.MM.dd", "HH:mm:ss", "HH:mm:ss.FFF", "HH:mm"}

    ''' <summary>Parses a date string as SQL Server does for the session's DATEFORMAT (mdy, dmy, ymd ...).</summary>
    Public Function ParseDate(s As String, dateFormat As String) As DateTime?
        s = s.Trim()
        If s = "" Then Return BaseDate
        Dim d As DateTime
        ' ISO text is always read year-month-day here. SQL Server reads 'yyyy-mm-dd' for datetime
        ' by DATEFORMAT, so under dmy it takes '2020-01-02' as 1 February, whereas here it is 2
        ' January.
        If DateTime.TryParseExact(s, IsoFormats, Inv, DateTimeStyles.AllowWhiteSpaces Or DateTimeStyles.NoCurrentDateDefault, d) Then
            If d.Year = 1 Then d = BaseDate.Add(d.TimeOfDay)
            Return d
        End If
        ' numeric forms with / - . separators, ordered by DATEFORMAT
        Dim m = Text.RegularExpressions.Regex.Match(s, "^(\d{1,4})[/\-.](\d{1,2})[/\-.](\d{1,4})(?:[ T]+(.*))?$")
        If m.Success Then
            Dim a = Integer.Parse(m.Groups(1).Value, Inv), b = Integer.Parse(m.Groups(2).Value, Inv), c = Integer.Parse(m.Groups(3).Value, Inv)
            Dim y, mo, dd As Integer
            If m.Groups(1).Value.Length >= 3 Then
                y = a : mo = b : dd = c
            Else
                Select Case If(dateFormat, "mdy").ToLowerInvariant()
                    Case "dmy" : dd = a : mo = b : y = c
                    Case "ymd" : y = a : mo = b : dd = c
                    Case "ydm" : y = a : dd = b : mo = c
                    Case "myd" : mo = a : y = b : dd = c
                    Case "dym" : dd = a : y = b : mo = c
                    Case Else : mo = a : dd = b : y = c
                End Select
            End If
            If y < 100 Then y += If(y < 50, 2000, 1900)
            ' Years down to 1 pass, so '1/2/1600' is accepted here, while SQL Server's datetime
            ' starts at 1753.
            If mo < 1 OrElse mo > 12 OrElse dd < 1 OrElse y < 1 OrElse y > 9999 OrElse dd > DateTime.DaysInMonth(y, mo) Then Return Nothing
            Dim result As New DateTime(y, mo, dd)
            If m.Groups(4).Success AndAlso m.Groups(4).Value.Trim() <> "" Then
                Dim t As DateTime
                Dim ts = m.Groups(4).Value.Trim()
                If Not DateTime.TryParse(ts, Inv, DateTimeStyles.NoCurrentDateDefault, t) Then Return Nothing
                result = result.Add(t.TimeOfDay)
            End If
            Return result
        End If
        If DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
        Return Nothing
    End Function

    ''' <summary>Converts a storage value to the .NET value of a result column of kind <paramref name="t"/>.</summary>
    Public Function ToClr(v As Object, t As TypeInfo) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        Select Case t.Kind
            Case ColumnKind.Int, ColumnKind.BigInt
                Dim l = CLng(ToStorage(v, TypeInfo.FromName("bigint"), Nothing, 0, "ymd"))
                If t.Kind = ColumnKind.Int Then
                    If l > Integer.MaxValue OrElse l < Integer.MinValue Then Throw New SqlEngineException(8115, "Arithmetic overflow error converting expression to data type int.")
                    Return CInt(l)
                End If
                Return l
            Case ColumnKind.Bit
                Return CLng(ToStorage(v, t, Nothing, 0, "ymd")) <> 0
            Case ColumnKind.Float
                Return Convert.ToDouble(ToStorage(v, t, Nothing, 0, "ymd"), Inv)
            Case ColumnKind.Money, ColumnKind.Decimal
                Dim s = ToStorage(v, t, Nothing, 0, "ymd")
                If TypeOf s Is Long Then Return CDec(CLng(s))
                Dim d = CDbl(s)
                If Double.IsNaN(d) OrElse Double.IsInfinity(d) OrElse Math.Abs(d) > 7.9E+28 Then Throw New SqlEngineException(8115, "Arithmetic overflow error converting float to data type numeric.")
                Return Math.Round(CDec(d), t.Scale, MidpointRounding.AwayFromZero)
            Case ColumnKind.DateTime
                Dim s = ToStorage(v, t, Nothing, 0, "mdy")
                Return DateTime.ParseExact(CStr(s), DateFormatIso, Inv)
            Case ColumnKind.VarBinary
                Return ToStorage(v, t, Nothing, 0, "ymd")
            Case Else
                If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
                Return StorageToText(v, Nothing)
        End Select
    End Function

    ''' <summary>The type that values of an untyped result column suggest.</summary>
    Public Function InferType(values As IEnumerable(Of Object)) As TypeInfo
        Dim hasLong = False, hasBig = False, hasDouble = False, hasText = False, hasBlob = False
        For Each v In values
            If TypeOf v Is Long Then
                hasLong = True
                If CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue Then hasBig = True
            ElseIf TypeOf v Is Double Then
                hasDouble = True
            ElseIf TypeOf v Is String Then
                hasText = True
            ElseIf TypeOf v Is Byte() Then
                hasBlob = True
            End If
        Next
        If hasText Then Return TypeInfo.FromName("nvarchar", 4000)
        If hasBlob Then Return TypeInfo.FromName("varbinary", -1)
        If hasDouble Then Return TypeInfo.FromName("float")
        If hasBig Then Return TypeInfo.FromName("bigint")
        Return TypeInfo.FromName("int")
    End Function
End Module
