Imports LORVAVEX.PROCNASA.DataAccess

Namespace PROCNASA.Classes
    Partial Public Class CLS_USUARIO

        ''' <summary>Stores the new password of the login in the Pass database, as ExistUsuario_ compares it.</summary>
        Public Shared Sub ChangePassword_(ByVal login As String, ByVal newPassword As String)
            CLS_QUERY.Execute_("UPDATE dbUSUARIOS SET PASSPW=@Password WHERE LOGINPW=@Login", [GLOBAL].CONFIG.PassConnectionString,
                               CLS_QUERY.Param_("@Password", If(newPassword, "")), CLS_QUERY.Param_("@Login", If(login, "").Trim))
        End Sub
    End Class
End Namespace
