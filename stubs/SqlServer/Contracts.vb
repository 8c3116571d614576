' SQL Server stand-in (not the real server): the types shared by the TDS front end (TdsServer) and the
' T-SQL engine (SqlEngine/SqlSession), which runs each database as a SQLite file.
Imports System.Collections.Generic

Public Enum ColumnKind
    Int
    BigInt
    Bit
    Float
    Money
    [Decimal]
    DateTime
    NVarChar
    NText
    VarBinary
End Enum

Public Class ResultColumn
    Public Name As String
    Public Kind As ColumnKind
    Public Precision As Byte = 18
    Public Scale As Byte = 0
    ''' <summary>Base table and column, for browse mode (SET NO_BROWSETABLE ON); Nothing for computed columns.</summary>
    Public BaseTable As String
    Public BaseColumn As String
    Public IsKey As Boolean
    Public IsIdentity As Boolean
    Public Nullable As Boolean = True
End Class

Public Class StatementResult
    ''' <summary>Nothing when the statement returns no result set.</summary>
    Public Columns As List(Of ResultColumn)
    ''' <summary>Values as Integer, Long, Boolean, Double, Decimal, DateTime, String or Byte(); DBNull.Value for NULL.</summary>
    Public Rows As List(Of Object())
    ''' <summary>Rows affected (INSERT/UPDATE/DELETE) or returned (SELECT); -1 when the statement counts nothing.</summary>
    Public RowCount As Integer = -1
End Class

Public Class SqlParameterValue
    ''' <summary>With its leading @.</summary>
    Public Name As String
    Public Value As Object
    Public Sub New(name As String, value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

Public Class SqlEngineException
    Inherits Exception
    ''' <summary>The SQL Server error number (102 syntax, 207 invalid column, 208 invalid object, 2627 duplicate key, 50000 RAISERROR...).</summary>
    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Byte
    ''' <summary>Results of the statements of the batch that ran before the error.</summary>
    Public PartialResults As New List(Of StatementResult)
    Public Sub New(number As Integer, message As String, Optional severity As Byte = 16)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class
