Namespace PROCNASA.DataAccess
    ''' <summary>The SQL Server data access the forms create.</summary>
    Public Class CLS_DATA
        Inherits CLS_SQL_DATA

        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
        End Sub
    End Class
End Namespace
