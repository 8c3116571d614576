Imports System.Data.SqlClient

Namespace PROCNASA.Classes
    ''' <summary>
    ''' A user of the Pass database (dbUSUARIOS).
    ''' </summary>
    Partial Public Class CLS_USUARIO
        Public Property ID As Integer
        Public Property Login As String = ""
        Public Property Password As String = ""
        Public Property Nombre As String = ""
        ''' <summary>
        ''' Nivel, PositionCode and GroupCode become 0 when their column is NULL (see FirstUser), so
        ''' 0 stands both for a stored 0 and for no value.
        ''' </summary>
        Public Property Nivel As Integer
        Public Property Iniciales As String = ""
        Public Property Correo As String = ""
        Public Property PositionCode As Integer
        Public Property GroupCode As Integer
        ''' <summary>
        ''' FirstUser does not set IniSesion, so users read through this class keep its empty
        ''' default.
        ''' </summary>
        Public Property IniSesion As String = ""

        Public Shared Function ExistUsuario_(ByVal login As String, ByVal password As String) As Boolean
            ' Reads the Pass database named in [GLOBAL].CONFIG, so CONFIG must be loaded before
            ' the first call.
            Return ExistUsuario_(login, password, [GLOBAL].CONFIG.PassConnectionString)
        End Function

        ''' <summary>True when the login exists with that password and is not disabled.</summary>
        Public Shared Function ExistUsuario_(ByVal login As String, ByVal password As String, ByVal passConnectionString As String) As Boolean
            ' The login is trimmed but the password is compared exactly as given. A NULL PASSPW
            ' counts as empty, so an empty or Nothing password matches a user stored with NULL. A
            ' NULL BAJAPW counts as not disabled, and any one matching row is enough.
            Return DataAccess.CLS_QUERY.Table_("SELECT * FROM dbUSUARIOS WHERE LOGINPW=@Login AND ISNULL(PASSPW,'')=@Password AND ISNULL(BAJAPW,0)=0", passConnectionString,
                         New SqlParameter("@Login", If(login, "").Trim), New SqlParameter("@Password", If(password, ""))).Rows.Count > 0
        End Function

        ''' <summary>The user of that login, or Nothing.</summary>
        Public Shared Function GetUsuarioByLogin_(ByVal login As String) As CLS_USUARIO
            ' When several rows share the login, FirstUser takes the first one returned. BAJAPW is
            ' not checked, so disabled users are found too.
            Return FirstUser(DataAccess.CLS_QUERY.Table_("SELECT * FROM dbUSUARIOS WHERE LOGINPW=@Login", [GLOBAL].CONFIG.PassConnectionString,
                                   New SqlParameter("@Login", If(login, "").Trim)))
        End Function

        ''' <summary>The user linked to that directory account, or Nothing.</summary>
        Public Shared Function GetUsuarioByActiveDirectoryGUID_(ByVal guid As Object) As CLS_USUARIO
            ' The GUID is compared as its ToString text, so guid must not be Nothing and its text
            ' must match the stored format.
            Return FirstUser(DataAccess.CLS_QUERY.Table_("SELECT * FROM dbUSUARIOS WHERE GUIDPW=@Guid", [GLOBAL].CONFIG.PassConnectionString,
                                   New SqlParameter("@Guid", guid.ToString)))
        End Function

        Public Shared Function GetAllUsuario_() As DataTable
            ' Returns the raw rows with every column, sorted by login, rather than CLS_USUARIO
            ' objects.
            Return DataAccess.CLS_QUERY.Table_("SELECT * FROM dbUSUARIOS ORDER BY LOGINPW", [GLOBAL].CONFIG.PassConnectionString)
        End Function

        Private Shared Function FirstUser(ByVal dt As DataTable) As CLS_USUARIO
            ' An empty result gives Nothing rather than an empty user; the lookups return this
            ' as-is for callers to test.
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            ' Text columns are trimmed except PASSPW, which is kept as stored so it compares the
            ' same way as in ExistUsuario_. NULL text becomes "" through DBNull.ToString and NULL
            ' numbers become 0, but ID is cast directly and must not be NULL.
            Return New CLS_USUARIO With {
                .ID = CInt(r("ID")),
                .Login = r("LOGINPW").ToString.Trim,
                .Password = r("PASSPW").ToString,
                .Nombre = r("NOMBREPW").ToString.Trim,
                .Nivel = If(IsDBNull(r("NIVELPW")), 0, CInt(r("NIVELPW"))),
                .Iniciales = r("INICPW").ToString.Trim,
                .Correo = r("CORREOPW").ToString.Trim,
                .PositionCode = If(IsDBNull(r("PUESTOPW")), 0, CInt(r("PUESTOPW"))),
                .GroupCode = If(IsDBNull(r("GRUPOPW")), 0, CInt(r("GRUPOPW")))}
        End Function
    End Class
End Namespace
