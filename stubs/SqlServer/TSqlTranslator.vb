' SQL Server stand-in (not the real server): turns the ScriptDom tree of one T-SQL statement into SQLite SQL,
' and works out the T-SQL types of expressions (for result columns, string "+" and conversions).
Option Strict On
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>
''' Turns one parsed T-SQL statement into SQLite text and works out T-SQL types without running it
''' on SQL Server. Many constructs that SQL Server accepts raise error 102 through Unsupported here,
''' and several built-ins and globals return fixed values.
''' </summary>
Friend NotInheritable Class ScopeTable
    Public Exposed As String
    Public Meta As TableMeta
End Class

''' <summary>The tables of one FROM clause; Parent is the enclosing query (correlated subqueries).</summary>
Friend NotInheritable Class Scope
    Public Parent As Scope
    Public Tables As New List(Of ScopeTable)
    Public Sub New(parent As Scope)
        Me.Parent = parent
    End Sub
End Class

''' <summary>One element of a select list.</summary>
Friend NotInheritable Class ElementSpec
    Public IsStar As Boolean
    Public StarWidth As Integer = -1
    Public Name As String
    Public Type As TypeInfo
    Public Column As ColumnMeta
    Public Variable As String
    Public IsColumnRef As Boolean
End Class

''' <summary>A translated statement: SQLite text, the parameters it uses and what it returns.</summary>
Friend NotInheritable Class Translated
    Public Sql As String
    ''' <summary>Parameter name used in Sql (without @) → variable name (lower case, with @) or global (@@...).</summary>
    Public Params As New Dictionary(Of String, String)
    Public Specs As List(Of ElementSpec)
    Public Target As TableMeta
End Class

Friend NotInheritable Class TSqlTranslator
    Private ReadOnly _s As SqlSession
    Private _cur As Translated
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' The local time comes back as text with the seconds written SS.SSS, whereas SQL Server
    ''' returns a datetime value rounded to 1/300 of a second.
    ''' </summary>
    Public Const NowSql As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
    Public Const UtcNowSql As String = "strftime('%Y-%m-%d %H:%M:%f','now')"

    Public Sub New(session As SqlSession)
        _s = session
    End Sub

    Private Function Begin() As Translated
        _cur = New Translated()
        Return _cur
    End Function

    Public Shared Function Q(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Public Shared Function Lit(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    Public Shared Function FragmentText(f As TSqlFragment) As String
        If f Is Nothing OrElse f.ScriptTokenStream Is Nothing OrElse f.FirstTokenIndex < 0 Then Return ""
        Dim sb As New StringBuilder()
        For i = f.FirstTokenIndex To Math.Min(f.LastTokenIndex, f.ScriptTokenStream.Count - 1)
            sb.Append(f.ScriptTokenStream(i).Text)
        Next
        Return sb.ToString()
    End Function

    Public Shared Function Unsupported(f As TSqlFragment) As SqlEngineException
        Dim t = FragmentText(f)
        If t.Length > 60 Then t = t.Substring(0, 60) & "..."
        Return New SqlEngineException(102, $"Incorrect syntax near '{t}' (not supported by the SQL Server stand-in).")
    End Function

    Private Shared Function Eq(a As String, b As String) As Boolean
        Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function WrittenName(so As SchemaObjectName) As String
        Return String.Join(".", so.Identifiers.Select(Function(i) i.Value))
    End Function

    ''' <summary>"name|length|precision|scale": how a type travels to the SQLite conversion functions.</summary>
    Public Shared Function TypeDesc(t As TypeInfo) As String
        If t Is Nothing Then Return "''"
        Return Lit(t.Name & "|" & t.Length.ToString(Inv) & "|" & t.Precision.ToString(Inv) & "|" & t.Scale.ToString(Inv))
    End Function

    Public Shared Function ParseTypeDesc(s As String) As TypeInfo
        If String.IsNullOrEmpty(s) Then Return Nothing
        Dim p = s.Split("|"c)
        Dim t = TypeInfo.FromName(p(0), Integer.Parse(p(1), Inv))
        If t.Kind = ColumnKind.Decimal Then t = TypeInfo.FromName(p(0), Integer.Parse(p(2), Inv), Integer.Parse(p(3), Inv))
        Return t
    End Function

    ' ------------------------------------------------------------------ tables and columns

    Public Function ResolveTable(so As SchemaObjectName) As TableMeta
        ' Any INFORMATION_SCHEMA name fails with error 208 here, whereas SQL Server exposes those
        ' catalog views.
        If so.SchemaIdentifier IsNot Nothing AndAlso Eq(so.SchemaIdentifier.Value, "INFORMATION_SCHEMA") Then
            Throw New SqlEngineException(208, $"Invalid object name '{WrittenName(so)}'.")
        End If
        ' Only the last part of the name is looked up, so schema and database parts are ignored
        ' and dbo.T and sales.T reach the same table; SQL Server resolves each schema separately.
        Dim m = _s.Catalog.GetTable(so.BaseIdentifier.Value)
        If m Is Nothing Then Throw New SqlEngineException(208, $"Invalid object name '{WrittenName(so)}'.")
        Return m
    End Function

    Private Function ResolveColumn(parts As IList(Of Identifier), sc As Scope) As ColumnMeta
        Dim col = parts(parts.Count - 1).Value
        Dim qual = If(parts.Count >= 2, parts(parts.Count - 2).Value, Nothing)
        Dim s = sc
        While s IsNot Nothing
            For Each t In s.Tables
                If qual Is Nothing OrElse Eq(t.Exposed, qual) Then
                    If t.Meta IsNot Nothing Then
                        Dim c = t.Meta.Find(col)
                        If c IsNot Nothing Then Return c
                    End If
                End If
            Next
            s = s.Parent
        End While
        Return Nothing
    End Function

    Private Function StarWidth(qualifier As MultiPartIdentifier, sc As Scope) As Integer
        Dim w = 0
        For Each t In sc.Tables
            If qualifier Is Nothing OrElse Eq(t.Exposed, qualifier.Identifiers.Last().Value) Then
                If t.Meta Is Nothing OrElse t.Meta.Columns.Count = 0 Then Return -1
                w += t.Meta.Columns.Count
            End If
        Next
        Return w
    End Function

    ' ------------------------------------------------------------------ queries

    Public Function TranslateSelect(st As SelectStatement) As Translated
        Begin()
        ' Common table expressions and SELECT ... INTO raise error 102 here, while SQL Server
        ' accepts both.
        If st.WithCtesAndXmlNamespaces IsNot Nothing OrElse st.Into IsNot Nothing OrElse (st.ComputeClauses IsNot Nothing AndAlso st.ComputeClauses.Count > 0) Then Throw Unsupported(st)
        Dim specs As New List(Of ElementSpec)
        _cur.Sql = Query(st.QueryExpression, Nothing, specs)
        _cur.Specs = specs
        Return _cur
    End Function

    ''' <summary>Translates a scalar expression alone: SELECT expr.</summary>
    Public Function TranslateScalar(e As ScalarExpression) As Translated
        Begin()
        _cur.Sql = "SELECT " & Expr(e, New Scope(Nothing))
        _cur.Specs = New List(Of ElementSpec) From {New ElementSpec With {.Name = "", .Type = TypeOfExpr(e, New Scope(Nothing))}}
        Return _cur
    End Function

    ''' <summary>Translates a condition alone: SELECT 1 or 0.</summary>
    Public Function TranslateCondition(b As BooleanExpression) As Translated
        Begin()
        _cur.Sql = "SELECT CASE WHEN " & Bool(b, New Scope(Nothing)) & " THEN 1 ELSE 0 END"
        Return _cur
    End Function

    Private Function Query(q As QueryExpression, parent As Scope, specs As List(Of ElementSpec)) As String
        Dim qs = TryCast(q, QuerySpecification)
        If qs IsNot Nothing Then Return QuerySpec(qs, parent, specs)
        Dim qp = TryCast(q, QueryParenthesisExpression)
        If qp IsNot Nothing Then
            Dim inner = Query(qp.QueryExpression, parent, specs)
            Dim tail = OrderAndLimit(q, Nothing, True, Nothing)
            If tail = "" Then Return inner
            Return "SELECT * FROM (" & inner & ")" & tail
        End If
        Dim bq = TryCast(q, BinaryQueryExpression)
        If bq IsNot Nothing Then
            Dim op As String
            Select Case bq.BinaryQueryExpressionType
                Case BinaryQueryExpressionType.Union : op = If(bq.All, " UNION ALL ", " UNION ")
                Case BinaryQueryExpressionType.Except : op = " EXCEPT "
                Case Else : op = " INTERSECT "
            End Select
            Return Member(bq.FirstQueryExpression, parent, specs) & op & Member(bq.SecondQueryExpression, parent, Nothing) & OrderAndLimit(bq, Nothing, True, Nothing)
        End If
        Throw Unsupported(q)
    End Function

    ''' <summary>A member of UNION/EXCEPT/INTERSECT: SQLite allows no ORDER BY, LIMIT or parentheses there.</summary>
    Private Function Member(q As QueryExpression, parent As Scope, specs As List(Of ElementSpec)) As String
        Dim qp = TryCast(q, QueryParenthesisExpression)
        If qp IsNot Nothing AndAlso qp.OrderByClause Is Nothing AndAlso qp.OffsetClause Is Nothing Then Return Member(qp.QueryExpression, parent, specs)
        Dim qs = TryCast(q, QuerySpecification)
        If qs IsNot Nothing AndAlso qs.OrderByClause Is Nothing AndAlso qs.TopRowFilter Is Nothing AndAlso qs.OffsetClause Is Nothing Then Return QuerySpec(qs, parent, specs)
        Return "SELECT * FROM (" & Query(q, parent, specs) & ")"
    End Function

    Private Function OrderAndLimit(qe As QueryExpression, sc As Scope, compound As Boolean, top As TopRowFilter) As String
        Dim sb As New StringBuilder()
        If qe.OrderByClause IsNot Nothing Then
            sb.Append(" ORDER BY ")
            Dim first = True
            For Each o In qe.OrderByClause.OrderByElements
                If Not first Then sb.Append(", ")
                first = False
                Dim cr = TryCast(o.Expression, ColumnReferenceExpression)
                If compound AndAlso cr IsNot Nothing AndAlso cr.MultiPartIdentifier IsNot Nothing Then
                    sb.Append(Q(cr.MultiPartIdentifier.Identifiers.Last().Value))
                Else
                    Dim osc = If(sc, New Scope(Nothing))
                    sb.Append(Expr(o.Expression, osc))
                    ' text sorts case-insensitively; columns carry that collation themselves
                    Dim ot = TypeOfExpr(o.Expression, osc)
                    If cr Is Nothing AndAlso ot IsNot Nothing AndAlso ot.IsString Then sb.Append(" COLLATE TSQL")
                End If
                If o.SortOrder = SortOrder.Descending Then sb.Append(" DESC")
            Next
        End If
        If top IsNot Nothing Then
            ' TOP ... PERCENT and TOP ... WITH TIES raise error 102 here; SQL Server supports both
            ' forms.
            If top.Percent OrElse top.WithTies Then Throw Unsupported(top)
            sb.Append(" LIMIT ").Append(Expr(top.Expression, New Scope(Nothing)))
        ElseIf qe.OffsetClause IsNot Nothing Then
            sb.Append(" LIMIT ").Append(If(qe.OffsetClause.FetchExpression Is Nothing, "-1", Expr(qe.OffsetClause.FetchExpression, New Scope(Nothing))))
            sb.Append(" OFFSET ").Append(Expr(qe.OffsetClause.OffsetExpression, New Scope(Nothing)))
        End If
        ' FOR BROWSE is accepted and has no effect, while FOR XML and FOR JSON, which SQL Server
        ' supports, raise error 102.
        If qe.ForClause IsNot Nothing AndAlso Not TypeOf qe.ForClause Is BrowseForClause Then Throw Unsupported(qe.ForClause)
        Return sb.ToString()
    End Function

    Private Function QuerySpec(qs As QuerySpecification, parent As Scope, specs As List(Of ElementSpec)) As String
        Dim sc As New Scope(parent)
        Dim fromSql = ""
        If qs.FromClause IsNot Nothing Then
            fromSql = " FROM " & String.Join(", ", qs.FromClause.TableReferences.Select(Function(t) TableRef(t, sc)))
        End If
        Dim elems As New List(Of String)
        For Each el In qs.SelectElements
            Dim spec As New ElementSpec()
            Dim star = TryCast(el, SelectStarExpression)
            Dim scalar = TryCast(el, SelectScalarExpression)
            Dim setVar = TryCast(el, SelectSetVariable)
            If star IsNot Nothing Then
                spec.IsStar = True
                spec.StarWidth = StarWidth(star.Qualifier, sc)
                If star.Qualifier Is Nothing Then
                    If sc.Tables.Count = 0 Then Throw New SqlEngineException(263, "Must specify table to select from.")
                    elems.Add("*")
                Else
                    elems.Add(Q(star.Qualifier.Identifiers.Last().Value) & ".*")
                End If
            ElseIf scalar IsNot Nothing Then
                Dim text = Expr(scalar.Expression, sc)
                Dim aliasName As String = Nothing
                If scalar.ColumnName IsNot Nothing Then
                    aliasName = If(scalar.ColumnName.Identifier IsNot Nothing, scalar.ColumnName.Identifier.Value, scalar.ColumnName.Value)
                End If
                Dim cr = TryCast(scalar.Expression, ColumnReferenceExpression)
                If cr IsNot Nothing AndAlso cr.MultiPartIdentifier IsNot Nothing Then
                    spec.Column = ResolveColumn(cr.MultiPartIdentifier.Identifiers, sc)
                    spec.IsColumnRef = True
                End If
                spec.Name = If(aliasName, If(cr IsNot Nothing AndAlso cr.MultiPartIdentifier IsNot Nothing, cr.MultiPartIdentifier.Identifiers.Last().Value, ""))
                spec.Type = TypeOfExpr(scalar.Expression, sc)
                elems.Add(text & If(aliasName IsNot Nothing, " AS " & Q(aliasName), ""))
            ElseIf setVar IsNot Nothing Then
                Dim vname = setVar.Variable.Name
                _s.VarType(vname)
                spec.Variable = vname
                spec.Type = TypeOfExpr(setVar.Expression, sc)
                Dim value = Expr(setVar.Expression, sc)
                If setVar.AssignmentKind <> AssignmentKind.Equals Then value = CompoundAssign(setVar.AssignmentKind, VarRef(vname), _s.VarType(vname), value, spec.Type)
                elems.Add(value)
            Else
                Throw Unsupported(el)
            End If
            If specs IsNot Nothing Then specs.Add(spec)
        Next
        Dim sb As New StringBuilder("SELECT ")
        If qs.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
        sb.Append(String.Join(", ", elems)).Append(fromSql)
        If qs.WhereClause IsNot Nothing Then
            If qs.WhereClause.Cursor IsNot Nothing Then Throw Unsupported(qs.WhereClause)
            sb.Append(" WHERE ").Append(Bool(qs.WhereClause.SearchCondition, sc))
        End If
        If qs.GroupByClause IsNot Nothing Then
            ' GROUP BY ALL, and on the lines below ROLLUP, CUBE and GROUPING SETS, raise error 102
            ' here, while SQL Server accepts them.
            If qs.GroupByClause.All Then Throw Unsupported(qs.GroupByClause)
            Dim gs As New List(Of String)
            For Each g In qs.GroupByClause.GroupingSpecifications
                Dim eg = TryCast(g, ExpressionGroupingSpecification)
                If eg Is Nothing Then Throw Unsupported(g)
                gs.Add(Expr(eg.Expression, sc))
            Next
            sb.Append(" GROUP BY ").Append(String.Join(", ", gs))
        End If
        If qs.HavingClause IsNot Nothing Then sb.Append(" HAVING ").Append(Bool(qs.HavingClause.SearchCondition, sc))
        sb.Append(OrderAndLimit(qs, sc, False, qs.TopRowFilter))
        Return sb.ToString()
    End Function

    Private Function TableRef(tr As TableReference, sc As Scope) As String
        Dim nt = TryCast(tr, NamedTableReference)
        If nt IsNot Nothing Then
            ' TABLESAMPLE raises error 102 here, while SQL Server samples the table.
            If nt.TableSampleClause IsNot Nothing Then Throw Unsupported(nt)
            Dim meta = ResolveTable(nt.SchemaObject)
            Dim aliasName = If(nt.Alias IsNot Nothing, nt.Alias.Value, Nothing)
            sc.Tables.Add(New ScopeTable With {.Exposed = If(aliasName, nt.SchemaObject.BaseIdentifier.Value), .Meta = meta})
            Return Q(meta.Name) & If(aliasName IsNot Nothing, " AS " & Q(aliasName), If(Eq(meta.Name, nt.SchemaObject.BaseIdentifier.Value), "", " AS " & Q(nt.SchemaObject.BaseIdentifier.Value)))
        End If
        Dim qj = TryCast(tr, QualifiedJoin)
        If qj IsNot Nothing Then
            Dim l = TableRef(qj.FirstTableReference, sc)
            Dim r = TableRef(qj.SecondTableReference, sc)
            Dim j As String
            Select Case qj.QualifiedJoinType
                Case QualifiedJoinType.Inner : j = " JOIN "
                Case QualifiedJoinType.LeftOuter : j = " LEFT JOIN "
                Case QualifiedJoinType.RightOuter : j = " RIGHT JOIN "
                Case Else : j = " FULL JOIN "
            End Select
            Return l & j & r & " ON " & Bool(qj.SearchCondition, sc)
        End If
        Dim uj = TryCast(tr, UnqualifiedJoin)
        If uj IsNot Nothing Then
            ' CROSS APPLY and OUTER APPLY raise error 102 here, since only CROSS JOIN passes; SQL
            ' Server supports both APPLY forms.
            If uj.UnqualifiedJoinType <> UnqualifiedJoinType.CrossJoin Then Throw Unsupported(uj)
            Return TableRef(uj.FirstTableReference, sc) & " CROSS JOIN " & TableRef(uj.SecondTableReference, sc)
        End If
        Dim jp = TryCast(tr, JoinParenthesisTableReference)
        If jp IsNot Nothing Then Return "(" & TableRef(jp.Join, sc) & ")"
        Dim dt = TryCast(tr, QueryDerivedTable)
        If dt IsNot Nothing Then
            ' A column list after a derived table's alias, as in (SELECT ...) AS d(a, b), raises
            ' error 102 here, while SQL Server renames the columns.
            If dt.Columns IsNot Nothing AndAlso dt.Columns.Count > 0 Then Throw Unsupported(dt)
            Dim specs As New List(Of ElementSpec)
            Dim inner = Query(dt.QueryExpression, sc.Parent, specs)
            Dim meta As New TableMeta With {.Name = dt.Alias.Value}
            For Each sp In specs
                If sp.IsStar Then meta.Columns.Clear() : Exit For
                meta.Columns.Add(New ColumnMeta With {.Table = meta, .Name = sp.Name, .Type = If(sp.Type, If(sp.Column IsNot Nothing, sp.Column.Type, Nothing))})
            Next
            sc.Tables.Add(New ScopeTable With {.Exposed = dt.Alias.Value, .Meta = meta})
            Return "(" & inner & ") AS " & Q(dt.Alias.Value)
        End If
        Throw Unsupported(tr)
    End Function

    ' ------------------------------------------------------------------ expressions

    Private Function VarRef(name As String) As String
        _s.VarType(name)
        Dim key = name.ToLowerInvariant()
        Dim sb As New StringBuilder("v_")
        For Each ch In key.TrimStart("@"c)
            If Char.IsLetterOrDigit(ch) AndAlso AscW(ch) < 128 OrElse ch = "_"c Then sb.Append(ch) Else sb.Append("_x" & AscW(ch).ToString("X", Inv))
        Next
        _cur.Params(sb.ToString()) = key
        Return "@" & sb.ToString()
    End Function

    Private Function GlobalRef(name As String) As String
        Dim n = name.ToUpperInvariant()
        Select Case n
            Case "@@IDENTITY", "@@ROWCOUNT", "@@FETCH_STATUS", "@@TRANCOUNT", "@@ERROR", "@@CURSOR_ROWS"
                Dim p = "g_" & n.Substring(2).ToLowerInvariant()
                _cur.Params(p) = n
                Return "@" & p
            Case "@@SPID" : Return _s.Spid.ToString(Inv)
            ' @@VERSION, @@SERVERNAME, @@SERVICENAME, @@LANGUAGE and @@LANGID are fixed values
            ' here, while SQL Server reports the actual server and the session's language.
            Case "@@VERSION" : Return Lit("Microsoft SQL Server stand-in (SQLite " & _s.SqliteVersion & ")")
            Case "@@SERVERNAME", "@@SERVICENAME" : Return "'localhost'"
            Case "@@LANGUAGE" : Return "'us_english'"
            Case "@@LANGID" : Return "0"
            ' @@DATEFIRST, @@TEXTSIZE and @@OPTIONS are constants that SET DATEFIRST, SET TEXTSIZE
            ' and other SET options do not change here; SQL Server reports the session's current
            ' settings.
            Case "@@DATEFIRST" : Return "7"
            Case "@@MAX_PRECISION" : Return "38"
            ' @@NESTLEVEL and @@PROCID are always 0 here, while SQL Server reports the current
            ' nesting level and the running module's object id.
            Case "@@NESTLEVEL", "@@PROCID" : Return "0"
            Case "@@TEXTSIZE" : Return "2147483647"
            Case "@@OPTIONS" : Return "5496"
        End Select
        Throw New SqlEngineException(137, $"Must declare the scalar variable ""{name}"".")
    End Function

    Private Shared Function PartName(e As ScalarExpression) As String
        Dim cr = TryCast(e, ColumnReferenceExpression)
        If cr IsNot Nothing AndAlso cr.MultiPartIdentifier IsNot Nothing Then Return cr.MultiPartIdentifier.Identifiers.Last().Value.ToLowerInvariant()
        Dim sl = TryCast(e, Literal)
        If sl IsNot Nothing Then Return sl.Value.ToLowerInvariant()
        Throw Unsupported(e)
    End Function

    Public Function Expr(e As ScalarExpression, sc As Scope) As String
        If TypeOf e Is IntegerLiteral OrElse TypeOf e Is NumericLiteral OrElse TypeOf e Is RealLiteral Then Return DirectCast(e, Literal).Value
        If TypeOf e Is MoneyLiteral Then Return DirectCast(e, Literal).Value.TrimStart("$"c)
        If TypeOf e Is StringLiteral Then Return Lit(DirectCast(e, StringLiteral).Value)
        If TypeOf e Is NullLiteral Then Return "NULL"
        If TypeOf e Is BinaryLiteral Then
            Dim v = DirectCast(e, BinaryLiteral).Value
            If v.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then v = v.Substring(2)
            If v.Length Mod 2 = 1 Then v = "0" & v
            Return "X'" & v & "'"
        End If
        Dim cr = TryCast(e, ColumnReferenceExpression)
        If cr IsNot Nothing Then
            If cr.ColumnType = ColumnType.Wildcard Then Return "*"
            ' The $IDENTITY and $ROWGUID pseudo-columns raise error 102 here, while SQL Server
            ' resolves them to the table's identity or rowguid column.
            If cr.ColumnType <> ColumnType.Regular OrElse cr.MultiPartIdentifier Is Nothing Then Throw Unsupported(cr)
            Dim ids = cr.MultiPartIdentifier.Identifiers
            If ids.Count = 1 Then Return Q(ids(0).Value)
            Return Q(ids(ids.Count - 2).Value) & "." & Q(ids(ids.Count - 1).Value)
        End If
        Dim vr = TryCast(e, VariableReference)
        If vr IsNot Nothing Then Return VarRef(vr.Name)
        Dim gv = TryCast(e, GlobalVariableExpression)
        If gv IsNot Nothing Then Return GlobalRef(gv.Name)
        Dim pe = TryCast(e, ParenthesisExpression)
        If pe IsNot Nothing Then Return "(" & Expr(pe.Expression, sc) & ")"
        Dim ue = TryCast(e, UnaryExpression)
        If ue IsNot Nothing Then
            Select Case ue.UnaryExpressionType
                Case UnaryExpressionType.Negative : Return "(-" & Expr(ue.Expression, sc) & ")"
                Case UnaryExpressionType.BitwiseNot : Return "(~" & Expr(ue.Expression, sc) & ")"
                Case Else : Return Expr(ue.Expression, sc)
            End Select
        End If
        Dim be = TryCast(e, BinaryExpression)
        If be IsNot Nothing Then Return Binary(be, sc)
        Dim fc = TryCast(e, FunctionCall)
        If fc IsNot Nothing Then Return FuncCall(fc, sc)
        Dim lf = TryCast(e, LeftFunctionCall)
        If lf IsNot Nothing Then Return "tsql_left(" & String.Join(", ", lf.Parameters.Select(Function(p) Expr(p, sc))) & ")"
        Dim rf = TryCast(e, RightFunctionCall)
        If rf IsNot Nothing Then Return "tsql_right(" & String.Join(", ", rf.Parameters.Select(Function(p) Expr(p, sc))) & ")"
        Dim cc = TryCast(e, CastCall)
        If cc IsNot Nothing Then Return CastSql(cc.Parameter, cc.DataType, Nothing, False, sc)
        Dim cv = TryCast(e, ConvertCall)
        If cv IsNot Nothing Then Return CastSql(cv.Parameter, cv.DataType, cv.Style, False, sc)
        Dim tc = TryCast(e, TryCastCall)
        If tc IsNot Nothing Then Return CastSql(tc.Parameter, tc.DataType, Nothing, True, sc)
        Dim tv = TryCast(e, TryConvertCall)
        If tv IsNot Nothing Then Return CastSql(tv.Parameter, tv.DataType, tv.Style, True, sc)
        Dim pc = TryCast(e, ParameterlessCall)
        If pc IsNot Nothing Then
            If pc.ParameterlessCallType = ParameterlessCallType.CurrentTimestamp Then Return NowSql
            ' USER, CURRENT_USER, SESSION_USER and SYSTEM_USER all give the fixed 'dbo' here,
            ' while SQL Server returns the current user or login name.
            Return "'dbo'"
        End If
        Dim sce = TryCast(e, SearchedCaseExpression)
        If sce IsNot Nothing Then
            Dim sb As New StringBuilder("CASE")
            For Each w In sce.WhenClauses
                sb.Append(" WHEN ").Append(Bool(w.WhenExpression, sc)).Append(" THEN ").Append(Expr(w.ThenExpression, sc))
            Next
            If sce.ElseExpression IsNot Nothing Then sb.Append(" ELSE ").Append(Expr(sce.ElseExpression, sc))
            Return sb.Append(" END").ToString()
        End If
        Dim sce2 = TryCast(e, SimpleCaseExpression)
        If sce2 IsNot Nothing Then
            Dim sb As New StringBuilder("CASE ")
            sb.Append(Expr(sce2.InputExpression, sc))
            For Each w In sce2.WhenClauses
                sb.Append(" WHEN ").Append(Expr(w.WhenExpression, sc)).Append(" THEN ").Append(Expr(w.ThenExpression, sc))
            Next
            If sce2.ElseExpression IsNot Nothing Then sb.Append(" ELSE ").Append(Expr(sce2.ElseExpression, sc))
            Return sb.Append(" END").ToString()
        End If
        Dim co = TryCast(e, CoalesceExpression)
        If co IsNot Nothing Then Return "coalesce(" & String.Join(", ", co.Expressions.Select(Function(x) Expr(x, sc))) & ")"
        Dim ni = TryCast(e, NullIfExpression)
        If ni IsNot Nothing Then Return "nullif(" & Expr(ni.FirstExpression, sc) & ", " & Expr(ni.SecondExpression, sc) & ")"
        Dim ii = TryCast(e, IIfCall)
        If ii IsNot Nothing Then Return "CASE WHEN " & Bool(ii.Predicate, sc) & " THEN " & Expr(ii.ThenExpression, sc) & " ELSE " & Expr(ii.ElseExpression, sc) & " END"
        Dim sq = TryCast(e, ScalarSubquery)
        If sq IsNot Nothing Then Return "(" & Query(sq.QueryExpression, sc, Nothing) & ")"
        Throw Unsupported(e)
    End Function

    Private Function CastSql(p As ScalarExpression, dt As DataTypeReference, style As ScalarExpression, isTry As Boolean, sc As Scope) As String
        Dim target = CastTarget(dt)
        Return "tsql_cast(" & Expr(p, sc) & ", " & TypeDesc(TypeOfExpr(p, sc)) & ", " & TypeDesc(target) & ", " & If(style Is Nothing, "0", Expr(style, sc)) & ", " & If(isTry, "1", "0") & ")"
    End Function

    Private Shared Function CastTarget(dt As DataTypeReference) As TypeInfo
        Dim t = TypeInfo.FromReference(dt)
        Dim sq = TryCast(dt, SqlDataTypeReference)
        If t.Kind = ColumnKind.NVarChar AndAlso t.Length = 0 AndAlso sq IsNot Nothing AndAlso sq.Parameters.Count = 0 Then t.Length = 30
        Return t
    End Function

    Private Function Binary(be As BinaryExpression, sc As Scope) As String
        Dim l = Expr(be.FirstExpression, sc)
        Dim r = Expr(be.SecondExpression, sc)
        Dim lt = TypeOfExpr(be.FirstExpression, sc)
        Dim rt = TypeOfExpr(be.SecondExpression, sc)
        Select Case be.BinaryExpressionType
            Case BinaryExpressionType.Add
                If IsConcat(lt, rt) Then Return "(" & l & " || " & r & ")"
                If lt IsNot Nothing AndAlso lt.Kind = ColumnKind.DateTime AndAlso (rt Is Nothing OrElse rt.IsNumeric) Then Return "tsql_dateadd('day', " & r & ", " & l & ")"
                If rt IsNot Nothing AndAlso rt.Kind = ColumnKind.DateTime AndAlso (lt Is Nothing OrElse lt.IsNumeric) Then Return "tsql_dateadd('day', " & l & ", " & r & ")"
                Return "(" & l & " + " & r & ")"
            Case BinaryExpressionType.Subtract
                If lt IsNot Nothing AndAlso lt.Kind = ColumnKind.DateTime AndAlso (rt Is Nothing OrElse rt.IsNumeric) Then Return "tsql_dateadd('day', -(" & r & "), " & l & ")"
                Return "(" & l & " - " & r & ")"
            Case BinaryExpressionType.Multiply : Return "(" & l & " * " & r & ")"
            Case BinaryExpressionType.Divide
                If IsExact(lt) AndAlso IsExact(rt) Then Return "(" & l & " / " & r & ")"
                ' Decimal, money and float operands divide in floating point here. Decimal
                ' division can therefore lose digits that SQL Server's exact decimal division
                ' keeps.
                Return "(CAST(" & l & " AS REAL) / " & r & ")"
            Case BinaryExpressionType.Modulo : Return "(" & l & " % " & r & ")"
            Case BinaryExpressionType.BitwiseAnd : Return "(" & l & " & " & r & ")"
            Case BinaryExpressionType.BitwiseOr : Return "(" & l & " | " & r & ")"
            Case BinaryExpressionType.BitwiseXor : Return "((" & l & " | " & r & ") - (" & l & " & " & r & "))"
        End Select
        Throw Unsupported(be)
    End Function

    ''' <summary>Integer-only operands divide as integers (as in SQL Server); unknown ones are taken as such.</summary>
    Private Shared Function IsExact(t As TypeInfo) As Boolean
        Return t Is Nothing OrElse t.Kind = ColumnKind.Int OrElse t.Kind = ColumnKind.BigInt OrElse t.Kind = ColumnKind.Bit
    End Function

    Private Shared Function IsConcat(lt As TypeInfo, rt As TypeInfo) As Boolean
        If lt IsNot Nothing AndAlso lt.IsString AndAlso (rt Is Nothing OrElse rt.IsString) Then Return True
        If rt IsNot Nothing AndAlso rt.IsString AndAlso lt Is Nothing Then Return True
        Return False
    End Function

    Private Function CompoundAssign(kind As AssignmentKind, target As String, targetType As TypeInfo, value As String, valueType As TypeInfo) As String
        Select Case kind
            Case AssignmentKind.AddEquals
                If IsConcat(targetType, valueType) Then Return "(" & target & " || " & value & ")"
                Return "(" & target & " + " & value & ")"
            Case AssignmentKind.SubtractEquals : Return "(" & target & " - " & value & ")"
            Case AssignmentKind.MultiplyEquals : Return "(" & target & " * " & value & ")"
            Case AssignmentKind.DivideEquals : Return "(" & target & " / " & value & ")"
            Case AssignmentKind.ModEquals : Return "(" & target & " % " & value & ")"
            Case AssignmentKind.BitwiseAndEquals : Return "(" & target & " & " & value & ")"
            Case AssignmentKind.BitwiseOrEquals : Return "(" & target & " | " & value & ")"
        End Select
        Return value
    End Function

    Private Function FuncCall(fc As FunctionCall, sc As Scope) As String
        Dim name = fc.FunctionName.Value.ToUpperInvariant()
        If fc.CallTarget IsNot Nothing Then Throw New SqlEngineException(4121, $"Cannot find either column ""{FragmentText(fc.CallTarget).TrimEnd("."c)}"" or the user-defined function or aggregate ""{FragmentText(fc.CallTarget)}{fc.FunctionName.Value}"", or the name is ambiguous.")
        Dim ps = fc.Parameters
        Dim a As Func(Of Integer, String) = Function(i) Expr(ps(i), sc)
        Dim all As Func(Of String) = Function() String.Join(", ", ps.Select(Function(p) Expr(p, sc)))
        Dim distinct = If(fc.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "")
        Dim over = ""
        If fc.OverClause IsNot Nothing Then
            Dim parts As New List(Of String)
            If fc.OverClause.Partitions IsNot Nothing AndAlso fc.OverClause.Partitions.Count > 0 Then parts.Add("PARTITION BY " & String.Join(", ", fc.OverClause.Partitions.Select(Function(p) Expr(p, sc))))
            If fc.OverClause.OrderByClause IsNot Nothing Then
                parts.Add("ORDER BY " & String.Join(", ", fc.OverClause.OrderByClause.OrderByElements.Select(Function(o) Expr(o.Expression, sc) & If(o.SortOrder = SortOrder.Descending, " DESC", ""))))
            End If
            ' A ROWS or RANGE window frame raises error 102 here, although SQL Server supports
            ' framed windows.
            If fc.OverClause.WindowFrameClause IsNot Nothing Then Throw Unsupported(fc.OverClause)
            over = " OVER (" & String.Join(" ", parts) & ")"
        End If
        Dim argc = ps.Count
        Dim need = Sub(min As Integer, max As Integer)
                       If argc < min OrElse argc > max Then Throw New SqlEngineException(174, $"The {fc.FunctionName.Value.ToLowerInvariant()} function requires {min} argument(s).")
                   End Sub
        Select Case name
            Case "COUNT", "COUNT_BIG"
                need(1, 1)
                Return "count(" & distinct & a(0) & ")" & over
            Case "SUM", "AVG", "MIN", "MAX"
                need(1, 1)
                Return name.ToLowerInvariant() & "(" & distinct & a(0) & ")" & over
            Case "ROW_NUMBER", "RANK", "DENSE_RANK"
                If over = "" Then Throw Unsupported(fc)
                Return name.ToLowerInvariant() & "()" & over
            ' SYSDATETIME gives the same millisecond text as GETDATE, and FuncType types it as
            ' datetime, whereas SQL Server returns datetime2(7) with finer precision.
            Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP"
                Return NowSql
            Case "GETUTCDATE", "SYSUTCDATETIME"
                Return UtcNowSql
            Case "ISNULL"
                need(2, 2)
                Return "ifnull(" & a(0) & ", " & a(1) & ")"
            Case "LEN"
                need(1, 1)
                Return "length(rtrim(" & a(0) & "))"
            Case "DATALENGTH"
                need(1, 1)
                ' SQLite's length() counts characters of text, so DATALENGTH(N'ab') gives 2 here,
                ' where SQL Server returns 4 bytes for nvarchar.
                Return "length(" & a(0) & ")"
            Case "LTRIM", "RTRIM", "TRIM"
                need(1, 1)
                Return name.ToLowerInvariant() & "(" & a(0) & ")"
            Case "UPPER", "LOWER"
                need(1, 1)
                Return "tsql_" & name.ToLowerInvariant() & "(" & a(0) & ")"
            Case "SUBSTRING"
                need(3, 3)
                Return "substr(" & all() & ")"
            Case "REPLACE"
                need(3, 3)
                Return "tsql_replace(" & all() & ")"
            Case "CHARINDEX"
                need(2, 3)
                Return "tsql_charindex(" & all() & ")"
            Case "PATINDEX"
                need(2, 2)
                Return "tsql_patindex(" & all() & ")"
            Case "REPLICATE"
                need(2, 2)
                Return "tsql_replicate(" & all() & ")"
            Case "SPACE"
                need(1, 1)
                Return "tsql_replicate(' ', " & a(0) & ")"
            Case "REVERSE"
                need(1, 1)
                Return "tsql_reverse(" & a(0) & ")"
            Case "CONCAT"
                need(2, 254)
                Return "(" & String.Join(" || ", ps.Select(Function(p) "coalesce(" & Expr(p, sc) & ", '')")) & ")"
            Case "CHAR", "NCHAR"
                need(1, 1)
                Return "char(" & a(0) & ")"
            Case "ASCII", "UNICODE"
                need(1, 1)
                Return "unicode(" & a(0) & ")"
            Case "ABS"
                need(1, 1)
                Return "abs(" & a(0) & ")"
            Case "ROUND"
                need(2, 3)
                Return "tsql_round(" & all() & ")"
            Case "FLOOR", "CEILING", "SQRT", "SIGN", "EXP", "LOG", "LOG10", "SQUARE"
                need(1, 1)
                Return "tsql_math('" & name.ToLowerInvariant() & "', " & a(0) & ")"
            Case "POWER"
                need(2, 2)
                Return "tsql_math('power', " & all() & ")"
            Case "PI"
                Return Math.PI.ToString("R", Inv)
            Case "RAND"
                ' Any seed argument is ignored, so RAND(5) does not repeat its value here, unlike
                ' SQL Server, where the same seed gives the same value.
                Return "tsql_math('rand', 0)"
            Case "NEWID"
                Return "tsql_newid()"
            Case "YEAR", "MONTH", "DAY"
                need(1, 1)
                Return "tsql_datepart('" & name.ToLowerInvariant() & "', " & a(0) & ")"
            Case "DATEPART", "DATENAME"
                need(2, 2)
                Return "tsql_" & name.ToLowerInvariant() & "('" & PartName(ps(0)) & "', " & a(1) & ")"
            Case "DATEADD"
                need(3, 3)
                Return "tsql_dateadd('" & PartName(ps(0)) & "', " & a(1) & ", " & a(2) & ")"
            Case "DATEDIFF"
                need(3, 3)
                Return "tsql_datediff('" & PartName(ps(0)) & "', " & a(1) & ", " & a(2) & ")"
            Case "ISNUMERIC"
                need(1, 1)
                Return "tsql_isnumeric(" & a(0) & ")"
            Case "SCOPE_IDENTITY"
                ' SCOPE_IDENTITY reads the same value as @@IDENTITY here. SQL Server limits
                ' SCOPE_IDENTITY to inserts in the current scope, so the two differ there when a
                ' trigger inserts.
                Return GlobalRef("@@IDENTITY")
            Case "IDENT_CURRENT"
                need(1, 1)
                Return "(SELECT seq FROM sqlite_sequence WHERE name = " & a(0) & " COLLATE NOCASE)"
            Case "DB_NAME"
                ' Any argument is ignored and the session's database name is returned, while SQL
                ' Server's DB_NAME(id) names the database with that id.
                Return Lit(_s.Database)
            Case "USER_NAME", "SUSER_NAME", "SUSER_SNAME", "CURRENT_USER", "SYSTEM_USER", "USER"
                Return "'dbo'"
            Case "HOST_NAME", "APP_NAME"
                ' HOST_NAME and APP_NAME give an empty string here, while SQL Server returns the
                ' client's workstation and application names.
                Return "''"
        End Select
        Throw New SqlEngineException(195, $"'{fc.FunctionName.Value}' is not a recognized built-in function name.")
    End Function

    ' ------------------------------------------------------------------ conditions

    Public Function Bool(b As BooleanExpression, sc As Scope) As String
        Dim cmp = TryCast(b, BooleanComparisonExpression)
        If cmp IsNot Nothing Then
            Dim op As String
            Select Case cmp.ComparisonType
                Case BooleanComparisonType.Equals : op = " = "
                Case BooleanComparisonType.GreaterThan : op = " > "
                Case BooleanComparisonType.LessThan : op = " < "
                Case BooleanComparisonType.GreaterThanOrEqualTo, BooleanComparisonType.NotLessThan : op = " >= "
                Case BooleanComparisonType.LessThanOrEqualTo, BooleanComparisonType.NotGreaterThan : op = " <= "
                Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : op = " <> "
                Case Else : Throw Unsupported(cmp)
            End Select
            Dim l = Expr(cmp.FirstExpression, sc)
            Dim r = Expr(cmp.SecondExpression, sc)
            ' Strings compare case-insensitively and without trailing spaces; columns carry that
            ' collation themselves, other string expressions get it here.
            Dim lt = TypeOfExpr(cmp.FirstExpression, sc), rt = TypeOfExpr(cmp.SecondExpression, sc)
            l = AsDate(l, lt, rt)
            r = AsDate(r, rt, lt)
            If lt IsNot Nothing AndAlso rt IsNot Nothing AndAlso lt.IsString AndAlso rt.IsString AndAlso
               Not TypeOf cmp.FirstExpression Is ColumnReferenceExpression AndAlso Not TypeOf cmp.SecondExpression Is ColumnReferenceExpression Then
                r = "(" & r & ") COLLATE TSQL"
            End If
            Return "(" & l & op & r & ")"
        End If
        Dim bb = TryCast(b, BooleanBinaryExpression)
        If bb IsNot Nothing Then
            Return "(" & Bool(bb.FirstExpression, sc) & If(bb.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ") & Bool(bb.SecondExpression, sc) & ")"
        End If
        Dim bn = TryCast(b, BooleanNotExpression)
        If bn IsNot Nothing Then Return "(NOT " & Bool(bn.Expression, sc) & ")"
        Dim bp = TryCast(b, BooleanParenthesisExpression)
        If bp IsNot Nothing Then Return "(" & Bool(bp.Expression, sc) & ")"
        Dim isn = TryCast(b, BooleanIsNullExpression)
        If isn IsNot Nothing Then Return "(" & Expr(isn.Expression, sc) & If(isn.IsNot, " IS NOT NULL)", " IS NULL)")
        Dim inp = TryCast(b, InPredicate)
        If inp IsNot Nothing Then
            Dim it = TypeOfExpr(inp.Expression, sc)
            Dim list = If(inp.Subquery IsNot Nothing, Query(inp.Subquery.QueryExpression, sc, Nothing), String.Join(", ", inp.Values.Select(Function(v) AsDate(Expr(v, sc), TypeOfExpr(v, sc), it))))
            Return "(" & Expr(inp.Expression, sc) & If(inp.NotDefined, " NOT IN (", " IN (") & list & "))"
        End If
        Dim lk = TryCast(b, LikePredicate)
        If lk IsNot Nothing Then
            Return "(" & Expr(lk.FirstExpression, sc) & If(lk.NotDefined, " NOT LIKE ", " LIKE ") & Expr(lk.SecondExpression, sc) &
                If(lk.EscapeExpression IsNot Nothing, " ESCAPE " & Expr(lk.EscapeExpression, sc), "") & ")"
        End If
        Dim bt = TryCast(b, BooleanTernaryExpression)
        If bt IsNot Nothing Then
            Dim ft = TypeOfExpr(bt.FirstExpression, sc)
            Return "(" & Expr(bt.FirstExpression, sc) & If(bt.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ") &
                AsDate(Expr(bt.SecondExpression, sc), TypeOfExpr(bt.SecondExpression, sc), ft) & " AND " & AsDate(Expr(bt.ThirdExpression, sc), TypeOfExpr(bt.ThirdExpression, sc), ft) & ")"
        End If
        Dim ex = TryCast(b, ExistsPredicate)
        If ex IsNot Nothing Then Return "EXISTS (" & Query(ex.Subquery.QueryExpression, sc, Nothing) & ")"
        Dim sqc = TryCast(b, SubqueryComparisonPredicate)
        ' Only = ANY and = SOME become IN. Other operators with ANY, SOME or ALL raise error 102
        ' here, though SQL Server evaluates them all.
        If sqc IsNot Nothing AndAlso sqc.ComparisonType = BooleanComparisonType.Equals AndAlso sqc.SubqueryComparisonPredicateType <> SubqueryComparisonPredicateType.All Then
            Return "(" & Expr(sqc.Expression, sc) & " IN (" & Query(sqc.Subquery.QueryExpression, sc, Nothing) & "))"
        End If
        Throw Unsupported(b)
    End Function

    ''' <summary>A string compared with a date is read as a date (SQL Server converts it; dates are kept as ISO text).</summary>
    Private Shared Function AsDate(sql As String, t As TypeInfo, other As TypeInfo) As String
        If t IsNot Nothing AndAlso other IsNot Nothing AndAlso t.IsString AndAlso other.Kind = ColumnKind.DateTime Then Return "tsql_conv(" & sql & ", " & TypeDesc(other) & ")"
        Return sql
    End Function

    ' ------------------------------------------------------------------ static types

    Public Function TypeOfExpr(e As ScalarExpression, sc As Scope) As TypeInfo
        If TypeOf e Is IntegerLiteral Then
            Dim l As Long
            ' An integer literal above the int range is typed bigint here, while SQL Server types
            ' such a literal as numeric, for example 3000000000 as numeric(10,0).
            If Long.TryParse(DirectCast(e, Literal).Value, l) AndAlso l <= Integer.MaxValue Then Return TypeInfo.FromName("int")
            Return TypeInfo.FromName("bigint")
        End If
        If TypeOf e Is NumericLiteral Then
            Dim v = DirectCast(e, Literal).Value
            Dim dot = v.IndexOf("."c)
            Dim sc2 = If(dot < 0, 0, v.Length - dot - 1)
            Return TypeInfo.FromName("decimal", Math.Max(v.Replace(".", "").TrimStart("-"c).Length, 1), sc2)
        End If
        If TypeOf e Is RealLiteral Then Return TypeInfo.FromName("float")
        If TypeOf e Is MoneyLiteral Then Return TypeInfo.FromName("money")
        ' Every string literal is typed varchar, including N'...' literals, which SQL Server types
        ' nvarchar.
        If TypeOf e Is StringLiteral Then Return TypeInfo.FromName("varchar", Math.Max(1, DirectCast(e, StringLiteral).Value.Length))
        If TypeOf e Is BinaryLiteral Then Return TypeInfo.FromName("varbinary", -1)
        If TypeOf e Is NullLiteral Then Return Nothing
        Dim cr = TryCast(e, ColumnReferenceExpression)
        If cr IsNot Nothing Then
            If cr.MultiPartIdentifier Is Nothing Then Return Nothing
            Dim c = ResolveColumn(cr.MultiPartIdentifier.Identifiers, sc)
            Return If(c Is Nothing, Nothing, c.Type)
        End If
        Dim vr = TryCast(e, VariableReference)
        If vr IsNot Nothing Then Return _s.VarType(vr.Name)
        Dim gv = TryCast(e, GlobalVariableExpression)
        If gv IsNot Nothing Then
            Select Case gv.Name.ToUpperInvariant()
                Case "@@IDENTITY" : Return TypeInfo.FromName("numeric", 38, 0)
                Case "@@VERSION", "@@SERVERNAME", "@@SERVICENAME", "@@LANGUAGE" : Return TypeInfo.FromName("nvarchar", 256)
                Case Else : Return TypeInfo.FromName("int")
            End Select
        End If
        Dim pe = TryCast(e, ParenthesisExpression)
        If pe IsNot Nothing Then Return TypeOfExpr(pe.Expression, sc)
        Dim ue = TryCast(e, UnaryExpression)
        If ue IsNot Nothing Then Return TypeOfExpr(ue.Expression, sc)
        Dim be = TryCast(e, BinaryExpression)
        If be IsNot Nothing Then
            Dim lt = TypeOfExpr(be.FirstExpression, sc), rt = TypeOfExpr(be.SecondExpression, sc)
            If be.BinaryExpressionType = BinaryExpressionType.Add AndAlso IsConcat(lt, rt) Then
                Return TypeInfo.FromName("varchar", If(lt Is Nothing OrElse rt Is Nothing OrElse lt.Length <= 0 OrElse rt.Length <= 0, 8000, Math.Min(8000, lt.Length + rt.Length)))
            End If
            Dim hi = Higher(lt, rt)
            If hi IsNot Nothing AndAlso hi.IsString Then Return If(lt IsNot Nothing AndAlso lt.IsNumeric, lt, If(rt IsNot Nothing AndAlso rt.IsNumeric, rt, hi))
            If hi IsNot Nothing AndAlso hi.Kind = ColumnKind.Decimal AndAlso be.BinaryExpressionType = BinaryExpressionType.Divide Then Return TypeInfo.FromName("decimal", 38, Math.Max(6, CInt(hi.Scale)))
            If hi IsNot Nothing AndAlso hi.Kind = ColumnKind.Bit Then Return TypeInfo.FromName("int")
            Return hi
        End If
        Dim fc = TryCast(e, FunctionCall)
        If fc IsNot Nothing Then Return FuncType(fc, sc)
        If TypeOf e Is LeftFunctionCall OrElse TypeOf e Is RightFunctionCall Then Return TypeInfo.FromName("varchar", 8000)
        Dim cc = TryCast(e, CastCall)
        If cc IsNot Nothing Then Return CastTarget(cc.DataType)
        Dim cv = TryCast(e, ConvertCall)
        If cv IsNot Nothing Then Return CastTarget(cv.DataType)
        Dim tc = TryCast(e, TryCastCall)
        If tc IsNot Nothing Then Return CastTarget(tc.DataType)
        Dim tv = TryCast(e, TryConvertCall)
        If tv IsNot Nothing Then Return CastTarget(tv.DataType)
        Dim pc = TryCast(e, ParameterlessCall)
        If pc IsNot Nothing Then Return If(pc.ParameterlessCallType = ParameterlessCallType.CurrentTimestamp, TypeInfo.FromName("datetime"), TypeInfo.FromName("nvarchar", 128))
        Dim sce = TryCast(e, SearchedCaseExpression)
        If sce IsNot Nothing Then Return HighestOf(sce.WhenClauses.Select(Function(w) w.ThenExpression).Concat({sce.ElseExpression}), sc)
        Dim sce2 = TryCast(e, SimpleCaseExpression)
        If sce2 IsNot Nothing Then Return HighestOf(sce2.WhenClauses.Select(Function(w) w.ThenExpression).Concat({sce2.ElseExpression}), sc)
        Dim co = TryCast(e, CoalesceExpression)
        If co IsNot Nothing Then Return HighestOf(co.Expressions, sc)
        Dim ni = TryCast(e, NullIfExpression)
        If ni IsNot Nothing Then Return TypeOfExpr(ni.FirstExpression, sc)
        Dim ii = TryCast(e, IIfCall)
        If ii IsNot Nothing Then Return HighestOf({ii.ThenExpression, ii.ElseExpression}, sc)
        Dim sq = TryCast(e, ScalarSubquery)
        If sq IsNot Nothing Then
            Dim saved = _cur
            Try
                _cur = New Translated()
                Dim specs As New List(Of ElementSpec)
                Query(sq.QueryExpression, sc, specs)
                If specs.Count = 0 Then Return Nothing
                Return If(specs(0).Type, If(specs(0).Column IsNot Nothing, specs(0).Column.Type, Nothing))
            Catch ex As SqlEngineException
                Return Nothing
            Finally
                _cur = saved
            End Try
        End If
        Return Nothing
    End Function

    Private Shared Function Higher(a As TypeInfo, b As TypeInfo) As TypeInfo
        If a Is Nothing Then Return b
        If b Is Nothing Then Return a
        If b.Rank > a.Rank Then Return b
        If a.Kind = ColumnKind.Decimal AndAlso b.Kind = ColumnKind.Decimal AndAlso b.Scale > a.Scale Then Return b
        Return a
    End Function

    Private Function HighestOf(es As IEnumerable(Of ScalarExpression), sc As Scope) As TypeInfo
        Dim t As TypeInfo = Nothing
        For Each x In es
            If x IsNot Nothing Then t = Higher(t, TypeOfExpr(x, sc))
        Next
        Return t
    End Function

    Private Function FuncType(fc As FunctionCall, sc As Scope) As TypeInfo
        Dim arg0 = If(fc.Parameters.Count > 0, fc.Parameters(0), Nothing)
        Select Case fc.FunctionName.Value.ToUpperInvariant()
            Case "COUNT", "LEN", "DATALENGTH", "CHARINDEX", "PATINDEX", "DATEDIFF", "DATEPART", "YEAR", "MONTH", "DAY", "ASCII", "UNICODE", "ISNUMERIC"
                Return TypeInfo.FromName("int")
            Case "COUNT_BIG", "ROW_NUMBER", "RANK", "DENSE_RANK"
                Return TypeInfo.FromName("bigint")
            Case "SUM", "AVG"
                Dim t = If(arg0 Is Nothing, Nothing, TypeOfExpr(arg0, sc))
                If t Is Nothing Then Return Nothing
                Select Case t.Kind
                    ' SUM or AVG of bit gives int here, and of nvarchar or ntext gives float. SQL
                    ' Server rejects bit and string operands for these aggregates.
                    Case ColumnKind.Int, ColumnKind.Bit : Return TypeInfo.FromName("int")
                    Case ColumnKind.Decimal : Return TypeInfo.FromName("decimal", 38, If(fc.FunctionName.Value.ToUpperInvariant() = "AVG", Math.Max(6, CInt(t.Scale)), t.Scale))
                    Case ColumnKind.NVarChar, ColumnKind.NText : Return TypeInfo.FromName("float")
                    Case Else : Return t
                End Select
            Case "MIN", "MAX", "ABS", "ROUND", "FLOOR", "CEILING", "SIGN", "POWER"
                Return If(arg0 Is Nothing, Nothing, TypeOfExpr(arg0, sc))
            Case "ISNULL"
                Return If(TypeOfExpr(arg0, sc), If(fc.Parameters.Count > 1, TypeOfExpr(fc.Parameters(1), sc), Nothing))
            Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP", "GETUTCDATE", "SYSUTCDATETIME", "DATEADD"
                Return TypeInfo.FromName("datetime")
            Case "SQRT", "EXP", "LOG", "LOG10", "PI", "RAND", "SQUARE"
                Return TypeInfo.FromName("float")
            Case "SCOPE_IDENTITY", "IDENT_CURRENT"
                Return TypeInfo.FromName("numeric", 38, 0)
            Case "NEWID"
                Return TypeInfo.FromName("uniqueidentifier")
            Case "UPPER", "LOWER", "LTRIM", "RTRIM", "TRIM", "SUBSTRING", "REPLACE", "REPLICATE", "SPACE", "REVERSE", "CONCAT", "CHAR", "NCHAR",
                 "DATENAME", "DB_NAME", "USER_NAME", "SUSER_NAME", "SUSER_SNAME", "CURRENT_USER", "SYSTEM_USER", "USER", "HOST_NAME", "APP_NAME"
                Dim t = If(arg0 Is Nothing, Nothing, TypeOfExpr(arg0, sc))
                If t IsNot Nothing AndAlso t.IsString AndAlso fc.FunctionName.Value.ToUpperInvariant() <> "REPLICATE" Then Return t
                Return TypeInfo.FromName("varchar", 8000)
        End Select
        Return Nothing
    End Function

    ' ------------------------------------------------------------------ INSERT / UPDATE / DELETE

    ''' <summary>Makes a value fit the column's T-SQL type when it is written (SQL Server converts implicitly).</summary>
    Private Function Coerce(sql As String, col As ColumnMeta, src As ScalarExpression, sc As Scope) As String
        Dim t = col.Type
        If t Is Nothing OrElse t.IsString Then Return sql
        If TypeOf src Is NullLiteral Then Return sql
        Dim st = TypeOfExpr(src, sc)
        If st IsNot Nothing AndAlso st.Kind = t.Kind Then
            If t.Kind <> ColumnKind.Decimal AndAlso t.Kind <> ColumnKind.Money Then Return sql
            If st.Scale <= t.Scale Then Return sql
        End If
        If TypeOf src Is IntegerLiteral AndAlso t.IsNumeric AndAlso t.Kind <> ColumnKind.Bit Then Return sql
        Return "tsql_conv(" & sql & ", " & TypeDesc(t) & ")"
    End Function

    Public Function TranslateInsert(st As InsertStatement, identityInsertTable As String) As Translated
        Begin()
        Dim ins = st.InsertSpecification
        ' OUTPUT, TOP and common table expressions on INSERT raise error 102 here, while SQL
        ' Server supports them.
        If ins.OutputClause IsNot Nothing OrElse ins.OutputIntoClause IsNot Nothing OrElse ins.TopRowFilter IsNot Nothing OrElse st.WithCtesAndXmlNamespaces IsNot Nothing Then Throw Unsupported(st)
        Dim nt = TryCast(ins.Target, NamedTableReference)
        If nt Is Nothing Then Throw Unsupported(ins.Target)
        Dim meta = ResolveTable(nt.SchemaObject)
        _cur.Target = meta
        Dim identityOn = identityInsertTable IsNot Nothing AndAlso Eq(identityInsertTable, meta.Name)
        Dim cols As New List(Of ColumnMeta)
        If ins.Columns.Count > 0 Then
            For Each c In ins.Columns
                Dim cm = meta.Find(c.MultiPartIdentifier.Identifiers.Last().Value)
                If cm Is Nothing Then Throw New SqlEngineException(207, $"Invalid column name '{c.MultiPartIdentifier.Identifiers.Last().Value}'.")
                If cols.Contains(cm) Then Throw New SqlEngineException(264, $"The column name '{cm.Name}' is specified more than once in the SET clause or column list of an INSERT.")
                cols.Add(cm)
            Next
        Else
            If identityOn Then Throw New SqlEngineException(8101, $"An explicit value for the identity column in table '{meta.Name}' can only be specified when a column list is used and IDENTITY_INSERT is ON.")
            cols.AddRange(meta.Columns.Where(Function(c) Not c.IsIdentity))
        End If
        If Not identityOn AndAlso cols.Any(Function(c) c.IsIdentity) Then
            Throw New SqlEngineException(544, $"Cannot insert explicit value for identity column in table '{meta.Name}' when IDENTITY_INSERT is set to OFF.")
        End If
        Dim head = "INSERT INTO " & Q(meta.Name)
        Dim colList = Function(cs As IEnumerable(Of ColumnMeta)) " (" & String.Join(", ", cs.Select(Function(c) Q(c.Name))) & ")"
        Dim empty As New Scope(Nothing)
        Dim vs = TryCast(ins.InsertSource, ValuesInsertSource)
        If vs IsNot Nothing Then
            If vs.IsDefaultValues Then
                _cur.Sql = head & " DEFAULT VALUES"
                Return _cur
            End If
            Dim rows As New List(Of String)
            Dim hasDefault = vs.RowValues.Any(Function(r) r.ColumnValues.Any(Function(v) TypeOf v Is DefaultLiteral))
            Dim stmts As New List(Of String)
            For Each rv In vs.RowValues
                If rv.ColumnValues.Count > cols.Count Then Throw New SqlEngineException(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.")
                If rv.ColumnValues.Count < cols.Count Then Throw New SqlEngineException(109, "There are more columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.")
                Dim used As New List(Of ColumnMeta), vals As New List(Of String)
                For i = 0 To cols.Count - 1
                    Dim v = rv.ColumnValues(i)
                    If TypeOf v Is DefaultLiteral Then Continue For
                    used.Add(cols(i))
                    vals.Add(Coerce(Expr(v, empty), cols(i), v, empty))
                Next
                If hasDefault Then
                    stmts.Add(If(used.Count = 0, head & " DEFAULT VALUES", head & colList(used) & " VALUES (" & String.Join(", ", vals) & ")"))
                Else
                    rows.Add("(" & String.Join(", ", vals) & ")")
                End If
            Next
            _cur.Sql = If(hasDefault, String.Join("; ", stmts), head & colList(cols) & " VALUES " & String.Join(", ", rows))
            Return _cur
        End If
        Dim ss = TryCast(ins.InsertSource, SelectInsertSource)
        If ss IsNot Nothing Then
            Dim specs As New List(Of ElementSpec)
            Dim selSql = Query(ss.Select, Nothing, specs)
            Dim width = 0
            For Each sp In specs
                width += If(sp.IsStar, sp.StarWidth, 1)
            Next
            If specs.All(Function(sp) Not sp.IsStar OrElse sp.StarWidth >= 0) AndAlso width <> cols.Count Then
                Throw New SqlEngineException(120, "The select list for the INSERT statement contains fewer items than the insert list. The number of SELECT values must match the number of INSERT columns.")
            End If
            Dim needConv = cols.Any(Function(c) c.Type IsNot Nothing AndAlso Not c.Type.IsString)
            If Not needConv Then
                _cur.Sql = head & colList(cols) & " " & selSql
            Else
                Dim names = Enumerable.Range(1, cols.Count).Select(Function(i) "c" & i.ToString(Inv)).ToList()
                Dim conv = cols.Select(Function(c, i) If(c.Type Is Nothing OrElse c.Type.IsString, names(i), "tsql_conv(" & names(i) & ", " & TypeDesc(c.Type) & ")"))
                _cur.Sql = "WITH __src(" & String.Join(", ", names) & ") AS (" & selSql & ") " & head & colList(cols) & " SELECT " & String.Join(", ", conv) & " FROM __src"
            End If
            Return _cur
        End If
        ' INSERT ... EXEC and any row source other than VALUES or SELECT raise error 102 here.
        Throw Unsupported(ins.InsertSource)
    End Function

    ''' <summary>Flattens a FROM list of inner and cross joins; False when an outer join is there.</summary>
    Private Shared Function Flatten(refs As IEnumerable(Of TableReference), items As List(Of TableReference), conds As List(Of BooleanExpression)) As Boolean
        For Each r In refs
            Dim qj = TryCast(r, QualifiedJoin)
            If qj IsNot Nothing Then
                If qj.QualifiedJoinType <> QualifiedJoinType.Inner Then Return False
                If Not Flatten({qj.FirstTableReference, qj.SecondTableReference}, items, conds) Then Return False
                conds.Add(qj.SearchCondition)
                Continue For
            End If
            Dim uj = TryCast(r, UnqualifiedJoin)
            If uj IsNot Nothing Then
                If uj.UnqualifiedJoinType <> UnqualifiedJoinType.CrossJoin Then Return False
                If Not Flatten({uj.FirstTableReference, uj.SecondTableReference}, items, conds) Then Return False
                Continue For
            End If
            Dim jp = TryCast(r, JoinParenthesisTableReference)
            If jp IsNot Nothing Then
                If Not Flatten({jp.Join}, items, conds) Then Return False
                Continue For
            End If
            items.Add(r)
        Next
        Return True
    End Function

    ''' <summary>The table reference of the FROM clause that an UPDATE/DELETE target names (alias or table).</summary>
    Private Shared Function FindTarget(refs As IEnumerable(Of TableReference), target As SchemaObjectName) As NamedTableReference
        Dim name = target.BaseIdentifier.Value
        For Each r In refs
            Dim nt = TryCast(r, NamedTableReference)
            If nt IsNot Nothing Then
                If nt.Alias IsNot Nothing Then
                    If target.Identifiers.Count = 1 AndAlso Eq(nt.Alias.Value, name) Then Return nt
                ElseIf Eq(nt.SchemaObject.BaseIdentifier.Value, name) Then
                    Return nt
                End If
                Continue For
            End If
            Dim sub1 As IEnumerable(Of TableReference) = Nothing
            Dim qj = TryCast(r, QualifiedJoin)
            If qj IsNot Nothing Then sub1 = {qj.FirstTableReference, qj.SecondTableReference}
            Dim uj = TryCast(r, UnqualifiedJoin)
            If uj IsNot Nothing Then sub1 = {uj.FirstTableReference, uj.SecondTableReference}
            Dim jp = TryCast(r, JoinParenthesisTableReference)
            If jp IsNot Nothing Then sub1 = {jp.Join}
            If sub1 IsNot Nothing Then
                Dim f = FindTarget(sub1, target)
                If f IsNot Nothing Then Return f
            End If
        Next
        Return Nothing
    End Function

    Public Function TranslateUpdate(st As UpdateStatement) As Translated
        Begin()
        Dim u = st.UpdateSpecification
        If u.TopRowFilter IsNot Nothing OrElse u.OutputClause IsNot Nothing OrElse u.OutputIntoClause IsNot Nothing OrElse st.WithCtesAndXmlNamespaces IsNot Nothing Then Throw Unsupported(st)
        ' WHERE CURRENT OF a cursor raises error 102 here, as do TOP, OUTPUT and common table
        ' expressions just above, while SQL Server supports all of them on UPDATE.
        If u.WhereClause IsNot Nothing AndAlso u.WhereClause.Cursor IsNot Nothing Then Throw Unsupported(u.WhereClause)
        Dim tgt = TryCast(u.Target, NamedTableReference)
        If tgt Is Nothing Then Throw Unsupported(u.Target)
        Dim sc As New Scope(Nothing)
        Dim meta As TableMeta
        Dim found As NamedTableReference = Nothing
        If u.FromClause IsNot Nothing Then found = FindTarget(u.FromClause.TableReferences, tgt.SchemaObject)
        meta = ResolveTable(If(found IsNot Nothing, found.SchemaObject, tgt.SchemaObject))
        _cur.Target = meta
        Dim exposed = If(found IsNot Nothing, If(found.Alias IsNot Nothing, found.Alias.Value, found.SchemaObject.BaseIdentifier.Value),
                         If(tgt.Alias IsNot Nothing, tgt.Alias.Value, tgt.SchemaObject.BaseIdentifier.Value))
        Dim items As New List(Of TableReference), conds As New List(Of BooleanExpression)
        Dim simple = u.FromClause Is Nothing OrElse Flatten(u.FromClause.TableReferences, items, conds)

        If simple Then
            sc.Tables.Add(New ScopeTable With {.Exposed = exposed, .Meta = meta})
            Dim others As New List(Of String)
            For Each it In items
                If it Is found Then Continue For
                others.Add(TableRef(it, sc))
            Next
            Dim sets = SetList(u.SetClauses, meta, sc, exposed)
            Dim wh As New List(Of String)
            For Each c In conds
                wh.Add(Bool(c, sc))
            Next
            If u.WhereClause IsNot Nothing Then wh.Add(Bool(u.WhereClause.SearchCondition, sc))
            _cur.Sql = "UPDATE " & Q(meta.Name) & If(Eq(exposed, meta.Name), "", " AS " & Q(exposed)) & " SET " & sets &
                If(others.Count > 0, " FROM " & String.Join(", ", others), "") & If(wh.Count > 0, " WHERE " & String.Join(" AND ", wh), "")
            Return _cur
        End If

        ' Outer joins: each row of the target gets its values from a correlated copy of the whole FROM.
        Dim fromSql = String.Join(", ", u.FromClause.TableReferences.Select(Function(t) TableRef(t, sc)))
        If found Is Nothing Then
            fromSql = Q(meta.Name) & ", " & fromSql
            sc.Tables.Add(New ScopeTable With {.Exposed = exposed, .Meta = meta})
        End If
        Dim whereSql = If(u.WhereClause IsNot Nothing, " AND " & Bool(u.WhereClause.SearchCondition, sc), "")
        Dim setParts As New List(Of String)
        For Each s In u.SetClauses
            Dim a = TryCast(s, AssignmentSetClause)
            If a Is Nothing OrElse a.Column Is Nothing OrElse a.Variable IsNot Nothing Then Throw Unsupported(s)
            Dim col = SetColumn(a, meta)
            setParts.Add(Q(col.Name) & " = (SELECT " & SetValue(a, col, sc, exposed) & " FROM " & fromSql & " WHERE " & Q(exposed) & ".rowid = __t.rowid" & whereSql & " LIMIT 1)")
        Next
        _cur.Sql = "UPDATE " & Q(meta.Name) & " AS __t SET " & String.Join(", ", setParts) &
            " WHERE __t.rowid IN (SELECT " & Q(exposed) & ".rowid FROM " & fromSql & If(u.WhereClause IsNot Nothing, " WHERE " & Bool(u.WhereClause.SearchCondition, sc), "") & ")"
        Return _cur
    End Function

    Private Shared Function SetColumn(a As AssignmentSetClause, meta As TableMeta) As ColumnMeta
        Dim name = a.Column.MultiPartIdentifier.Identifiers.Last().Value
        Dim col = meta.Find(name)
        If col Is Nothing Then Throw New SqlEngineException(207, $"Invalid column name '{name}'.")
        If col.IsIdentity Then Throw New SqlEngineException(8102, $"Cannot update identity column '{col.Name}'.")
        Return col
    End Function

    Private Function SetValue(a As AssignmentSetClause, col As ColumnMeta, sc As Scope, exposed As String) As String
        Dim v = Expr(a.NewValue, sc)
        If a.AssignmentKind <> AssignmentKind.Equals Then
            v = CompoundAssign(a.AssignmentKind, Q(exposed) & "." & Q(col.Name), col.Type, v, TypeOfExpr(a.NewValue, sc))
            If col.Type IsNot Nothing AndAlso Not col.Type.IsString Then v = "tsql_conv(" & v & ", " & TypeDesc(col.Type) & ")"
            Return v
        End If
        Return Coerce(v, col, a.NewValue, sc)
    End Function

    Private Function SetList(clauses As IList(Of SetClause), meta As TableMeta, sc As Scope, exposed As String) As String
        Dim parts As New List(Of String)
        For Each s In clauses
            Dim a = TryCast(s, AssignmentSetClause)
            If a Is Nothing OrElse a.Column Is Nothing OrElse a.Variable IsNot Nothing Then Throw Unsupported(s)
            Dim col = SetColumn(a, meta)
            parts.Add(Q(col.Name) & " = " & SetValue(a, col, sc, exposed))
        Next
        Return String.Join(", ", parts)
    End Function

    Public Function TranslateDelete(st As DeleteStatement) As Translated
        Begin()
        Dim d = st.DeleteSpecification
        If d.TopRowFilter IsNot Nothing OrElse d.OutputClause IsNot Nothing OrElse d.OutputIntoClause IsNot Nothing OrElse st.WithCtesAndXmlNamespaces IsNot Nothing Then Throw Unsupported(st)
        ' WHERE CURRENT OF raises error 102 on DELETE here, as do TOP, OUTPUT and common table
        ' expressions just above, while SQL Server supports them.
        If d.WhereClause IsNot Nothing AndAlso d.WhereClause.Cursor IsNot Nothing Then Throw Unsupported(d.WhereClause)
        Dim tgt = TryCast(d.Target, NamedTableReference)
        If tgt Is Nothing Then Throw Unsupported(d.Target)
        Dim sc As New Scope(Nothing)
        If d.FromClause Is Nothing Then
            Dim meta = ResolveTable(tgt.SchemaObject)
            _cur.Target = meta
            Dim exposed = If(tgt.Alias IsNot Nothing, tgt.Alias.Value, tgt.SchemaObject.BaseIdentifier.Value)
            sc.Tables.Add(New ScopeTable With {.Exposed = exposed, .Meta = meta})
            _cur.Sql = "DELETE FROM " & Q(meta.Name) & If(Eq(exposed, meta.Name), "", " AS " & Q(exposed)) &
                If(d.WhereClause IsNot Nothing, " WHERE " & Bool(d.WhereClause.SearchCondition, sc), "")
            Return _cur
        End If
        Dim found = FindTarget(d.FromClause.TableReferences, tgt.SchemaObject)
        Dim m2 = ResolveTable(If(found IsNot Nothing, found.SchemaObject, tgt.SchemaObject))
        _cur.Target = m2
        Dim fromSql = String.Join(", ", d.FromClause.TableReferences.Select(Function(t) TableRef(t, sc)))
        Dim exp2 As String
        If found IsNot Nothing Then
            exp2 = If(found.Alias IsNot Nothing, found.Alias.Value, found.SchemaObject.BaseIdentifier.Value)
        Else
            exp2 = tgt.SchemaObject.BaseIdentifier.Value
            fromSql = Q(m2.Name) & " AS " & Q(exp2) & ", " & fromSql
            sc.Tables.Add(New ScopeTable With {.Exposed = exp2, .Meta = m2})
        End If
        _cur.Sql = "DELETE FROM " & Q(m2.Name) & " WHERE rowid IN (SELECT " & Q(exp2) & ".rowid FROM " & fromSql &
            If(d.WhereClause IsNot Nothing, " WHERE " & Bool(d.WhereClause.SearchCondition, sc), "") & ")"
        Return _cur
    End Function

    ' ------------------------------------------------------------------ DDL

    ''' <summary>SQLite statements for CREATE TABLE; <paramref name="meta"/> receives the T-SQL column types.</summary>
    Public Function TranslateCreateTable(st As CreateTableStatement, ByRef meta As TableMeta) As List(Of String)
        Begin()
        Dim name = st.SchemaObjectName.BaseIdentifier.Value
        ' Both #name and ##name become SQLite TEMP tables here, while SQL Server makes ##name a
        ' global temporary table that other sessions can see.
        Dim isTemp = name.StartsWith("#")
        If _s.Catalog.GetTable(name) IsNot Nothing Then Throw New SqlEngineException(2714, $"There is already an object named '{name}' in the database.")
        Dim def = st.Definition
        If def Is Nothing Then Throw Unsupported(st)
        meta = New TableMeta With {.Name = name, .IsTemp = isTemp}
        Dim pk As New List(Of String), uniques As New List(Of List(Of String)), fks As New List(Of String)
        Dim seed As Long = 1
        Dim defaults As New Dictionary(Of String, ScalarExpression)(StringComparer.OrdinalIgnoreCase)
        For Each cd In def.ColumnDefinitions
            ' Computed columns raise error 102 here, while SQL Server computes them from their
            ' expression.
            If cd.ComputedColumnExpression IsNot Nothing Then Throw Unsupported(cd)
            Dim c As New ColumnMeta With {.Table = meta, .Name = cd.ColumnIdentifier.Value, .Type = TypeInfo.FromReference(cd.DataType)}
            If meta.Find(c.Name) IsNot Nothing Then Throw New SqlEngineException(2705, $"Column names in each table must be unique. Column name '{c.Name}' in table '{name}' is specified more than once.")
            If cd.IdentityOptions IsNot Nothing Then
                If meta.IdentityColumn IsNot Nothing Then Throw New SqlEngineException(2744, $"Multiple identity columns specified for table '{name}'. Only one identity column per table is allowed.")
                c.IsIdentity = True
                c.Nullable = False
                If cd.IdentityOptions.IdentitySeed IsNot Nothing Then
                    ' Only the seed is read, and the increment of IDENTITY(seed, increment) is
                    ' ignored, whereas SQL Server steps by the declared increment. A seed that
                    ' does not parse leaves 1.
                    Long.TryParse(FragmentText(cd.IdentityOptions.IdentitySeed).Trim("("c, ")"c, " "c), seed)
                End If
            End If
            If cd.DefaultConstraint IsNot Nothing Then defaults(c.Name) = cd.DefaultConstraint.Expression
            ' Only NULL/NOT NULL, PRIMARY KEY, UNIQUE and FOREIGN KEY column constraints are read.
            ' CHECK constraints, here and among table constraints, are dropped without error,
            ' while SQL Server enforces them.
            For Each con In cd.Constraints
                Dim nc = TryCast(con, NullableConstraintDefinition)
                If nc IsNot Nothing Then c.Nullable = nc.Nullable
                Dim uc = TryCast(con, UniqueConstraintDefinition)
                If uc IsNot Nothing Then
                    If uc.IsPrimaryKey Then pk.Add(c.Name) Else uniques.Add(New List(Of String) From {c.Name})
                End If
                Dim fk = TryCast(con, ForeignKeyConstraintDefinition)
                If fk IsNot Nothing Then fks.Add(ForeignKey({c.Name}, fk))
            Next
            meta.Columns.Add(c)
        Next
        For Each tc In def.TableConstraints
            Dim uc = TryCast(tc, UniqueConstraintDefinition)
            If uc IsNot Nothing Then
                Dim cols = uc.Columns.Select(Function(x) x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList()
                For Each cn In cols
                    If meta.Find(cn) Is Nothing Then Throw New SqlEngineException(1911, $"Column name '{cn}' does not exist in the target table or view.")
                Next
                If uc.IsPrimaryKey Then pk = cols Else uniques.Add(cols)
            End If
            Dim fk = TryCast(tc, ForeignKeyConstraintDefinition)
            If fk IsNot Nothing Then fks.Add(ForeignKey(fk.Columns.Select(Function(x) x.Value), fk))
            Dim dc = TryCast(tc, DefaultConstraintDefinition)
            If dc IsNot Nothing AndAlso dc.Column IsNot Nothing Then defaults(dc.Column.Value) = dc.Expression
        Next
        For Each cn In pk
            Dim c = meta.Find(cn)
            c.IsKey = True
            c.Nullable = False
        Next
        Dim ident = meta.IdentityColumn
        Dim parts As New List(Of String)
        For Each c In meta.Columns
            If c Is ident Then
                ' The identity column becomes SQLite's INTEGER PRIMARY KEY whatever its declared
                ' type, so it is a key even without PRIMARY KEY. In SQL Server, IDENTITY alone
                ' adds no key.
                parts.Add(Q(c.Name) & " INTEGER PRIMARY KEY AUTOINCREMENT")
                Continue For
            End If
            Dim sb As New StringBuilder(Q(c.Name) & " " & c.Type.SqliteType())
            If Not c.Nullable Then sb.Append(" NOT NULL")
            Dim dx As ScalarExpression = Nothing
            If defaults.TryGetValue(c.Name, dx) Then sb.Append(" DEFAULT ").Append(DefaultSql(dx, c.Type))
            If c.Type.IsString Then sb.Append(" COLLATE TSQL")
            parts.Add(sb.ToString())
        Next
        If pk.Count > 0 AndAlso Not (ident IsNot Nothing AndAlso pk.Count = 1 AndAlso Eq(pk(0), ident.Name)) Then
            parts.Add(If(ident IsNot Nothing, "UNIQUE (", "PRIMARY KEY (") & String.Join(", ", pk.Select(AddressOf Q)) & ")")
        End If
        For Each u In uniques
            parts.Add("UNIQUE (" & String.Join(", ", u.Select(AddressOf Q)) & ")")
        Next
        parts.AddRange(fks)
        Dim result As New List(Of String)
        result.Add("CREATE " & If(isTemp, "TEMP ", "") & "TABLE " & Q(name) & " (" & String.Join(", ", parts) & ")")
        If ident IsNot Nothing AndAlso seed <> 1 Then
            result.Add($"INSERT INTO {If(isTemp, "temp", "main")}.sqlite_sequence (name, seq) VALUES ({Lit(name)}, {seed - 1})")
        End If
        For Each ix In def.Indexes
            result.Add(IndexSql(ix.Name.Value, name, ix.Unique, ix.Columns))
        Next
        Return result
    End Function

    Private Function ForeignKey(cols As IEnumerable(Of String), fk As ForeignKeyConstraintDefinition) As String
        Dim refMeta = ResolveTable(fk.ReferenceTableName)
        Dim refCols = fk.ReferencedTableColumns.Select(Function(x) Q(x.Value)).ToList()
        ' Only CASCADE actions are written. ON DELETE or ON UPDATE SET NULL and SET DEFAULT are
        ' dropped here, though SQL Server applies them.
        Return "FOREIGN KEY (" & String.Join(", ", cols.Select(AddressOf Q)) & ") REFERENCES " & Q(refMeta.Name) &
            If(refCols.Count > 0, " (" & String.Join(", ", refCols) & ")", "") &
            If(fk.DeleteAction = DeleteUpdateAction.Cascade, " ON DELETE CASCADE", "") & If(fk.UpdateAction = DeleteUpdateAction.Cascade, " ON UPDATE CASCADE", "")
    End Function

    Public Shared Function IndexSql(indexName As String, table As String, unique As Boolean, cols As IList(Of ColumnWithSortOrder)) As String
        Return "CREATE " & If(unique, "UNIQUE ", "") & "INDEX " & Q(table & "." & indexName) & " ON " & Q(table) & " (" &
            String.Join(", ", cols.Select(Function(c) Q(c.Column.MultiPartIdentifier.Identifiers.Last().Value) & If(c.SortOrder = SortOrder.Descending, " DESC", ""))) & ")"
    End Function

    Private Function DefaultSql(e As ScalarExpression, t As TypeInfo) As String
        While TypeOf e Is ParenthesisExpression
            e = DirectCast(e, ParenthesisExpression).Expression
        End While
        Dim neg = False
        Dim ue = TryCast(e, UnaryExpression)
        If ue IsNot Nothing AndAlso ue.UnaryExpressionType = UnaryExpressionType.Negative AndAlso TypeOf ue.Expression Is Literal Then
            neg = True
            e = ue.Expression
        End If
        Dim litExpr = TryCast(e, Literal)
        If litExpr IsNot Nothing AndAlso Not TypeOf litExpr Is DefaultLiteral AndAlso Not TypeOf litExpr Is BinaryLiteral Then
            If TypeOf litExpr Is NullLiteral Then Return "NULL"
            Dim raw As Object
            If TypeOf litExpr Is StringLiteral Then
                raw = litExpr.Value
            ElseIf TypeOf litExpr Is IntegerLiteral Then
                raw = Long.Parse(litExpr.Value, Inv) * If(neg, -1, 1)
            Else
                raw = Double.Parse(litExpr.Value.TrimStart("$"c), NumberStyles.Float, Inv) * If(neg, -1, 1)
            End If
            Dim v = TSqlValues.ToStorage(raw, t, Nothing, 0, _s.DateFormat)
            If TypeOf v Is Long Then Return CLng(v).ToString(Inv)
            If TypeOf v Is Double Then Return "(" & CDbl(v).ToString("R", Inv) & ")"
            If TypeOf v Is String Then Return Lit(CStr(v))
            Return "NULL"
        End If
        Dim saved = _cur
        _cur = New Translated()
        Try
            Dim s = Expr(If(neg, ue, e), New Scope(Nothing))
            If _cur.Params.Count > 0 Then Throw New SqlEngineException(128, "The name is not permitted in this context. Valid expressions are constants, constant expressions, and (in some contexts) variables. Column names are not permitted.")
            Return "(" & s & ")"
        Finally
            _cur = saved
        End Try
    End Function

    ''' <summary>ALTER TABLE ... ADD: SQLite statements; <paramref name="added"/> receives the new columns.</summary>
    Public Function TranslateAlterAdd(st As AlterTableAddTableElementStatement, ByRef meta As TableMeta, added As List(Of ColumnMeta), keyCols As List(Of String)) As List(Of String)
        Begin()
        meta = ResolveTable(st.SchemaObjectName)
        Dim result As New List(Of String)
        Dim def = st.Definition
        For Each cd In def.ColumnDefinitions
            ' IDENTITY and computed columns in ALTER TABLE ... ADD raise error 102 here, while SQL
            ' Server accepts both.
            If cd.IdentityOptions IsNot Nothing OrElse cd.ComputedColumnExpression IsNot Nothing Then Throw Unsupported(cd)
            If meta.Find(cd.ColumnIdentifier.Value) IsNot Nothing Then Throw New SqlEngineException(2705, $"Column names in each table must be unique. Column name '{cd.ColumnIdentifier.Value}' in table '{meta.Name}' is specified more than once.")
            Dim c As New ColumnMeta With {.Table = meta, .Name = cd.ColumnIdentifier.Value, .Type = TypeInfo.FromReference(cd.DataType)}
            Dim sb As New StringBuilder("ALTER TABLE " & Q(meta.Name) & " ADD COLUMN " & Q(c.Name) & " " & c.Type.SqliteType())
            For Each con In cd.Constraints
                Dim nc = TryCast(con, NullableConstraintDefinition)
                If nc IsNot Nothing Then c.Nullable = nc.Nullable
                Dim uc = TryCast(con, UniqueConstraintDefinition)
                If uc IsNot Nothing Then
                    result.Add("CREATE UNIQUE INDEX " & Q(meta.Name & "." & c.Name & "_unique") & " ON " & Q(meta.Name) & " (" & Q(c.Name) & ")")
                    If uc.IsPrimaryKey Then c.IsKey = True
                End If
            Next
            If Not c.Nullable Then sb.Append(" NOT NULL")
            If cd.DefaultConstraint IsNot Nothing Then
                Dim dflt = DefaultSql(cd.DefaultConstraint.Expression, c.Type)
                ' A default that is an expression rather than a literal or number, such as
                ' GETDATE(), raises error 102 here, though SQL Server allows expression defaults.
                If dflt.StartsWith("(") AndAlso Not Double.TryParse(dflt.Trim("("c, ")"c), NumberStyles.Float, Inv, Nothing) Then Throw Unsupported(cd.DefaultConstraint)
                sb.Append(" DEFAULT ").Append(dflt)
            End If
            If c.Type.IsString Then sb.Append(" COLLATE TSQL")
            result.Insert(0, sb.ToString())
            added.Add(c)
        Next
        ' Only UNIQUE and PRIMARY KEY table constraints are added, and both become unique indexes.
        ' FOREIGN KEY and CHECK constraints in ALTER TABLE ... ADD are ignored here, while SQL
        ' Server enforces them.
        For Each tc In def.TableConstraints
            Dim uc = TryCast(tc, UniqueConstraintDefinition)
            If uc IsNot Nothing Then
                Dim cols = uc.Columns.Select(Function(x) x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList()
                Dim cname = If(uc.ConstraintIdentifier IsNot Nothing, uc.ConstraintIdentifier.Value, String.Join("_", cols))
                result.Add("CREATE UNIQUE INDEX " & Q(meta.Name & "." & cname) & " ON " & Q(meta.Name) & " (" & String.Join(", ", cols.Select(AddressOf Q)) & ")")
                If uc.IsPrimaryKey Then keyCols.AddRange(cols)
            End If
        Next
        Return result
    End Function
End Class
