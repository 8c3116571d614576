Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.ABCP.BusinessLayer
    ''' <summary>Users of a Pass database (dbUSUARIOS).</summary>
    Public Class CLS_User
        Private m_ConnectionString As String

        ''' <summary>The Pass database; by default the one of the current CONFIG.</summary>
        Public Property ConnectionString As String
            Get
                If String.IsNullOrEmpty(m_ConnectionString) Then Return PROCNASA.GLOBAL.CONFIG.PassConnectionString
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>Adds an administrator (level 1) with that name, initials, e-mail, login and password.</summary>
        Public Sub CreateAdminUser(ByVal nombre As String, ByVal iniciales As String, ByVal correo As String, ByVal login As String, ByVal password As String)
            CLS_QUERY.Execute_("INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW, CORREOPW, SESIONESPW) " &
                               "VALUES (@Login, @Password, @Nombre, 1, @Iniciales, @Correo, 0)", ConnectionString,
                               CLS_QUERY.Param_("@Login", If(login, "").Trim), CLS_QUERY.Param_("@Password", If(password, "")),
                               CLS_QUERY.Param_("@Nombre", nombre), CLS_QUERY.Param_("@Iniciales", If(iniciales, "").Trim),
                               CLS_QUERY.Param_("@Correo", correo))
        End Sub
    End Class
End Namespace
