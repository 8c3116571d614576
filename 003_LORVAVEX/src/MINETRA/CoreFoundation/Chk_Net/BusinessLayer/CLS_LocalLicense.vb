Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    ''' <summary>The local licence record of the project (dbLIC_LOCAL, System database).</summary>
    Public Class CLS_LocalLicense

        ''' <summary>The record of CONFIG.LicenseObjectId, or Nothing when there is none.</summary>
        Public Function GetEntityObject() As CLS_LocalLicenseInfo
            Dim dt As DataTable = CLS_QUERY.Table_("SELECT TOP 1 ENABLED FROM dbLIC_LOCAL WHERE LICENSEOBJECTID=@Id",
                                                   PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                                                   CLS_QUERY.Param_("@Id", PROCNASA.GLOBAL.CONFIG.LicenseObjectId))
            If dt.Rows.Count = 0 Then Return Nothing
            Return New CLS_LocalLicenseInfo With {.Enabled = Not IsDBNull(dt.Rows(0)("ENABLED")) AndAlso CBool(dt.Rows(0)("ENABLED"))}
        End Function
    End Class
End Namespace
