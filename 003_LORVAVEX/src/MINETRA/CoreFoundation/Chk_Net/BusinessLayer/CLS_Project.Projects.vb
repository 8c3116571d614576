Imports System.IO

Namespace MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    ''' <summary>
    ''' The projects file that CHK_NET keeps beside the program's configuration (CONFIG.FileName):
    ''' Proyectos.xml, a DataSet with one PROYECTO row per project holding Id, Name and the connection
    ''' fields of CLS_Config99 (Server, DbEstuder, DbPass, DbSystem, UserId, Password).
    ''' </summary>
    Partial Public Class CLS_Project
        Public Const ProjectsFile As String = "Proyectos.xml"
        Private Const ProjectsTableName As String = "PROYECTO"

        ''' <summary>Full path of the projects file: in the folder of the current configuration.</summary>
        Public Shared ReadOnly Property ProjectsFileName As String
            Get
                Return Path.Combine(Path.GetDirectoryName(PROCNASA.GLOBAL.CONFIG.FileName), ProjectsFile)
            End Get
        End Property

        Private Shared Function ProjectsTable() As DataTable
            Dim data As New DataSet
            If File.Exists(ProjectsFileName) Then data.ReadXml(ProjectsFileName)
            If Not data.Tables.Contains(ProjectsTableName) Then Return New DataTable(ProjectsTableName)
            Return data.Tables(ProjectsTableName)
        End Function

        Private Shared Function Field(ByVal row As DataRow, ByVal column As String) As String
            If Not row.Table.Columns.Contains(column) OrElse IsDBNull(row(column)) Then Return ""
            Return row(column).ToString.Trim
        End Function
    End Class
End Namespace
