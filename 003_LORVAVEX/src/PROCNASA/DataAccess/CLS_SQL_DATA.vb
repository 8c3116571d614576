Imports System.Data.SqlClient

Namespace PROCNASA.DataAccess
    ''' <summary>
    ''' A data adapter over one SELECT; its command builder lets Update insert, change and delete rows.
    ''' </summary>
    Public Class CLS_SQL_DATA
        Private ReadOnly m_ConnectionString As String
        Private m_Adapter As SqlDataAdapter
        Private m_Builder As SqlCommandBuilder

        Public Sub New(ByVal connectionString As String)
            m_ConnectionString = connectionString
        End Sub

        Public Sub SetDataAdapter_(ByVal sql As String)
            m_Adapter = New SqlDataAdapter(sql, m_ConnectionString)
            m_Builder = New SqlCommandBuilder(m_Adapter)
        End Sub

        Public ReadOnly Property DataAdapter As SqlDataAdapter
            Get
                Return m_Adapter
            End Get
        End Property
    End Class
End Namespace
