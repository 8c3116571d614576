Imports System.Data.SqlClient

Namespace PROCNASA.DataAccess
    ''' <summary>
    ''' Runs one parameterised T-SQL statement. Arguments are (sql, connection string, parameters).
    ''' </summary>
    Public Class CLS_QUERY

        ''' <summary>The first result set of the statement.</summary>
        Public Shared Function Table_(ByVal sql As String, ByVal connectionString As String, ParamArray parameters As SqlParameter()) As DataTable
            Dim dt As New DataTable()
            Using adapter As New SqlDataAdapter(sql, connectionString)
                adapter.SelectCommand.Parameters.AddRange(parameters)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>The first column of the first row, or Nothing when there is no row.</summary>
        Public Shared Function Scalar_(ByVal sql As String, ByVal connectionString As String, ParamArray parameters As SqlParameter()) As Object
            Using conn As New SqlConnection(connectionString), cmd As New SqlCommand(sql, conn)
                cmd.Parameters.AddRange(parameters)
                conn.Open()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>The number of rows the statement changed.</summary>
        Public Shared Function Execute_(ByVal sql As String, ByVal connectionString As String, ParamArray parameters As SqlParameter()) As Integer
            Using conn As New SqlConnection(connectionString), cmd As New SqlCommand(sql, conn)
                cmd.Parameters.AddRange(parameters)
                conn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>A parameter whose Nothing value is sent as NULL.</summary>
        Public Shared Function Param_(ByVal name As String, ByVal value As Object) As SqlParameter
            Return New SqlParameter(name, If(value, DBNull.Value))
        End Function
    End Class
End Namespace
