Imports System.Data.SqlClient

Namespace PROCNASA.DataAccess
    ''' <summary>
    ''' Runs T-SQL text batches. Arguments are (sql, connection string).
    ''' </summary>
    Public Class SqlHelper

        ''' <summary>Runs the batch; 0 when it ran, -1 when it failed.</summary>
        Public Shared Function ExecuteNonQuery(ByVal sql As String, ByVal connectionString As String) As Integer
            ' Any error is reduced to -1 plus a trace line, so the reason is only in the trace
            ' output. The count of affected rows is not returned.
            Try
                Using conn As New SqlConnection(connectionString), cmd As New SqlCommand(sql, conn)
                    conn.Open()
                    cmd.ExecuteNonQuery()
                End Using
                Return 0
            Catch ex As Exception
                Trace.WriteLine("SqlHelper.ExecuteNonQuery: " & ex.Message)
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Unlike ExecuteNonQuery, this lets exceptions through. It gives Nothing when the batch
        ''' returns no row and DBNull.Value when the first cell is NULL.
        ''' </summary>
        Public Shared Function ExecuteScalar(ByVal sql As String, ByVal connectionString As String) As Object
            Using conn As New SqlConnection(connectionString), cmd As New SqlCommand(sql, conn)
                conn.Open()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>The first result set of the batch.</summary>
        Public Shared Function ExecuteDatatable(ByVal sql As String, ByVal connectionString As String) As DataTable
            Dim dt As New DataTable()
            ' Fill opens and closes the connection itself.
            Using adapter As New SqlDataAdapter(sql, connectionString)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Only opening the connection is tried, so a bad server, login or database all give the
        ''' same False.
        ''' </summary>
        Public Shared Function VerifyDatabaseConnection(ByVal connectionString As String) As Boolean
            Try
                Using conn As New SqlConnection(connectionString)
                    conn.Open()
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
