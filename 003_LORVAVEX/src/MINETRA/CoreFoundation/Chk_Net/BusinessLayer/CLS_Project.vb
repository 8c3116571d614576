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

        ''' <summary>
        ''' A configuration (server, databases, project) for the project, found by its Id in the
        ''' projects file. It is written to the same file as the current one; the licence identifiers
        ''' and the system key stay those in use.
        ''' </summary>
        Public Function GetConnectionStringsObject(ByVal project As CLS_ProjectInfo) As PROCNASA.BusinessLayer.CLS_Config99
            Dim row As DataRow = ProjectsTable().Rows.Cast(Of DataRow).FirstOrDefault(Function(r) CInt(Val(Field(r, "Id"))) = project.Id)
            If row Is Nothing Then Throw New Exception($"El proyecto {project.Id} no está registrado en {ProjectsFile}.")
            Dim current As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG
            Dim config As New PROCNASA.BusinessLayer.CLS_Config99(IO.Path.GetFileNameWithoutExtension(current.FileName), IO.Path.GetDirectoryName(current.FileName)) With {
                .Server = Field(row, "Server"), .DbEstuder = Field(row, "DbEstuder"), .DbPass = Field(row, "DbPass"), .DbSystem = Field(row, "DbSystem"),
                .UserId = Field(row, "UserId"), .Password = Field(row, "Password"), .ProjectName = Field(row, "Name"), .ProjectCode = project.Id,
                .ProjectStatus = current.ProjectStatus, .LicenseSerial = current.LicenseSerial, .LicenseCode = current.LicenseCode,
                .LicenseObjectId = current.LicenseObjectId, .CLAVE_SISTEMA = current.CLAVE_SISTEMA}
            config.CONN_STRING_SIST = config.EstuderConnectionString
            config.CONN_STRING_PASS = config.PassConnectionString
            config.CONN_STRING_BOOK = config.SystemConnectionString
            Return config
        End Function

        ''' <summary>True when the Estuder, Pass and System databases of the project can be reached.</summary>
        Public Function VerifyConnectionToProjectDatabases(ByVal project As CLS_ProjectInfo) As Boolean
            Try
                Dim config As PROCNASA.BusinessLayer.CLS_Config99 = GetConnectionStringsObject(project)
                Return PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(config.EstuderConnectionString) AndAlso
                       PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(config.PassConnectionString) AndAlso
                       PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(config.SystemConnectionString)
            Catch ex As Exception
                Trace.WriteLine("VerifyConnectionToProjectDatabases: " & ex.Message)
                Return False
            End Try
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
