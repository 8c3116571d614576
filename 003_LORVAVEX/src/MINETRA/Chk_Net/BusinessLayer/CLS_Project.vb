Namespace MINETRA.Chk_Net.BusinessLayer
    ''' <summary>Creates or upgrades the databases of a project, step by step, into ProgressTable.</summary>
    Public Class CLS_Project

        ''' <summary>One row per step done: Paso (Integer) and Descripcion (String); xFrmProgress shows it.</summary>
        Public ReadOnly Property ProgressTable As DataTable

        Public Sub New()
            ProgressTable = New DataTable("Progreso")
            ProgressTable.Columns.Add("Paso", GetType(Integer))
            ProgressTable.Columns.Add("Descripcion", GetType(String))
        End Sub

        ''' <summary>Brings the project's Estuder, Pass and System databases up to this program's version.</summary>
        Public Sub VerifyProjectDatabases(ByVal project As CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo)
            Throw New NotImplementedException("issue 5: actualización de las bases de datos del proyecto (VerifyProjectDatabases)")
        End Sub
    End Class
End Namespace
