Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    ''' <summary>The client configuration: the general row of dbCONFIG99 (Estuder database).</summary>
    Public Class CLS_ClientConfiguration

        ''' <summary>The general configuration, or Nothing when there is none.</summary>
        Public Function GetConfig() As CLS_EstuderConfigurationInfo
            Return (New DataLayer.CLS_CONFIG99).GetConfig()
        End Function

        ''' <summary>The menu item to run at start-up; 0 or less for none.</summary>
        Public Function GetOptionType() As Integer
            Dim config As CLS_EstuderConfigurationInfo = GetConfig()
            Return If(config Is Nothing, 0, config.OptionType)
        End Function

        ''' <summary>
        ''' Marks the current project as a training project and remembers the production project to
        ''' return to (read back through GetConfig: IsTraining, LastProductionProjectId).
        ''' </summary>
        Public Sub UpdateTrainingProject(ByVal productionProjectCode As Integer)
            Dim conn As String = PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
            Dim changed As Integer = CLS_QUERY.Execute_("UPDATE dbCONFIG99 SET ISTRAINING=1, LASTPRODUCTIONPROJECTID=@Proyecto " &
                                                        "WHERE USERNAME IS NULL OR LTRIM(RTRIM(USERNAME)) = ''", conn,
                                                        CLS_QUERY.Param_("@Proyecto", productionProjectCode))
            If changed = 0 Then
                CLS_QUERY.Execute_("INSERT INTO dbCONFIG99 (USERNAME, ISTRAINING, LASTPRODUCTIONPROJECTID, OPTIONTYPE) VALUES (NULL, 1, @Proyecto, 0)",
                                   conn, CLS_QUERY.Param_("@Proyecto", productionProjectCode))
            End If
        End Sub

        ''' <summary>
        ''' Stores the configuration: the general row when UserName is blank, else that user's row
        ''' (created when missing). The training marks are left as they are.
        ''' </summary>
        Public Sub Save(ByVal config As CLS_EstuderConfigurationInfo)
            Dim conn As String = PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
            Dim user As String = If(config.UserName, "").Trim
            Dim values As Func(Of SqlClient.SqlParameter()) = Function() {
                CLS_QUERY.Param_("@Usuario", If(user = "", Nothing, user)), CLS_QUERY.Param_("@Cultura", config.CultureFormat),
                CLS_QUERY.Param_("@Tema", config.Theme), CLS_QUERY.Param_("@Cliente", config.ClientName), CLS_QUERY.Param_("@Opcion", config.OptionType)}
            Dim changed As Integer = CLS_QUERY.Execute_("UPDATE dbCONFIG99 SET CULTUREFORMAT=@Cultura, THEME=@Tema, CLIENTNAME=@Cliente, OPTIONTYPE=@Opcion WHERE " &
                                                        If(user = "", "USERNAME IS NULL OR LTRIM(RTRIM(USERNAME)) = ''", "USERNAME=@Usuario"), conn, values())
            If changed = 0 Then
                CLS_QUERY.Execute_("INSERT INTO dbCONFIG99 (USERNAME, CULTUREFORMAT, THEME, CLIENTNAME, ISTRAINING, LASTPRODUCTIONPROJECTID, OPTIONTYPE) " &
                                   "VALUES (@Usuario, @Cultura, @Tema, @Cliente, 0, 0, @Opcion)", conn, values())
            End If
        End Sub
    End Class
End Namespace
