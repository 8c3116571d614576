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

        ''' <summary>
        ''' Stores the licence the licence service returned in the project's System database: its record
        ''' (LICENSEOBJECTID, ISLIBRARY, ENABLED) replaces the one of dbLIC_LOCAL with that object id,
        ''' updated now. Without a licence record from the service nothing is stored.
        ''' </summary>
        Public Sub SaveLicenseToLocalServer(ByVal project As CLS_ProjectInfo, ByVal license As CLS_LicenseInfo)
            Dim record As DataTable = If(license Is Nothing OrElse license.Data Is Nothing OrElse license.Data.Tables.Count = 0, Nothing, license.Data.Tables(0))
            If record Is Nothing OrElse record.Rows.Count = 0 OrElse Not record.Columns.Contains("LICENSEOBJECTID") OrElse IsDBNull(record.Rows(0)("LICENSEOBJECTID")) Then
                Throw New InvalidOperationException("El servicio de licencias no entregó la licencia del proyecto.")
            End If
            Dim r As DataRow = record.Rows(0)
            PROCNASA.DataAccess.CLS_QUERY.Execute_("DELETE FROM dbLIC_LOCAL WHERE LICENSEOBJECTID=@Id; " &
                               "INSERT INTO dbLIC_LOCAL (LICENSEOBJECTID, ISLIBRARY, LASTUPDATE, ENABLED) VALUES (@Id, @Library, getdate(), @Enabled)",
                               GetConnectionStringsObject(project).SystemConnectionString,
                               PROCNASA.DataAccess.CLS_QUERY.Param_("@Id", r("LICENSEOBJECTID").ToString.Trim),
                               PROCNASA.DataAccess.CLS_QUERY.Param_("@Library", If(record.Columns.Contains("ISLIBRARY"), r("ISLIBRARY"), DBNull.Value)),
                               PROCNASA.DataAccess.CLS_QUERY.Param_("@Enabled", record.Columns.Contains("ENABLED") AndAlso Not IsDBNull(r("ENABLED")) AndAlso CBool(r("ENABLED"))))
        End Sub
    End Class
End Namespace
