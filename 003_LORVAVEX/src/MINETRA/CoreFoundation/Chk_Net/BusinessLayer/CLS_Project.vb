Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

Namespace MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    ''' <summary>The projects known on this machine and the configuration of each.</summary>
    Public Class CLS_Project

        ''' <summary>The list of known projects (the projects file), in its order; empty when there is no file.</summary>
        Public Function DeserializeProjects() As List(Of CLS_ProjectInfo)
            Dim list As New List(Of CLS_ProjectInfo)
            For Each row As DataRow In ProjectsTable().Rows
                list.Add(New CLS_ProjectInfo With {.Id = CInt(Val(Field(row, "Id"))), .Name = Field(row, "Name")})
            Next
            Return list
        End Function

        ''' <summary>A configuration (server, databases, project) for the project.</summary>
        Public Function GetConnectionStringsObject(ByVal project As CLS_ProjectInfo) As PROCNASA.BusinessLayer.CLS_Config99
            Throw New NotImplementedException("issue 5: configuración de un proyecto (GetConnectionStringsObject)")
        End Function

        ''' <summary>True when the Estuder, Pass and System databases of the project can be reached.</summary>
        Public Function VerifyConnectionToProjectDatabases(ByVal project As CLS_ProjectInfo) As Boolean
            Throw New NotImplementedException("issue 5: conexión a las bases de datos de un proyecto (VerifyConnectionToProjectDatabases)")
        End Function

        ''' <summary>Stores the licence in the project's System database.</summary>
        Public Sub SaveLicenseToLocalServer(ByVal project As CLS_ProjectInfo, ByVal license As CLS_LicenseInfo)
            Throw New NotImplementedException("issue 7: licencia del proyecto de entrenamiento (SaveLicenseToLocalServer)")
        End Sub
    End Class
End Namespace
