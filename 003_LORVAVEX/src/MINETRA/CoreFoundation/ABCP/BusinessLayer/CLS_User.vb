Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.ABCP.BusinessLayer
    ''' <summary>Users of a Pass database (dbUSUARIOS).</summary>
    Public Class CLS_User
        Private m_ConnectionString As String

        ''' <summary>The Pass database; by default the one of the current CONFIG.</summary>
        Public Property ConnectionString As String
            Get
                ' The fallback is read on every access, so while no string is set a change of
                ' CONFIG is followed. Setting an empty string restores the fallback.
                If String.IsNullOrEmpty(m_ConnectionString) Then Return PROCNASA.GLOBAL.CONFIG.PassConnectionString
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>Adds an administrator (level 1) with that name, initials, e-mail, login and password.</summary>
        Public Sub CreateAdminUser(ByVal nombre As String, ByVal iniciales As String, ByVal correo As String, ByVal login As String, ByVal password As String)
            ' Login and initials are trimmed and a Nothing password is stored as empty text. Name
            ' and e-mail are stored as given, and the row starts with 0 sessions.
            CLS_QUERY.Execute_("INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW, CORREOPW, SESIONESPW) " &
                               "VALUES (@Login, @Password, @Nombre, 1, @Iniciales, @Correo, 0)", ConnectionString,
                               CLS_QUERY.Param_("@Login", If(login, "").Trim), CLS_QUERY.Param_("@Password", If(password, "")),
                               CLS_QUERY.Param_("@Nombre", nombre), CLS_QUERY.Param_("@Iniciales", If(iniciales, "").Trim),
                               CLS_QUERY.Param_("@Correo", correo))
        End Sub

        ''' <summary>Adds the user (enabled). A login that already exists is refused.</summary>
        Public Sub AddUser(ByVal user As PROCNASA.Classes.CLS_USUARIO)
            ' The login is trimmed before both the duplicate check and the insert, so " ana" and
            ' "ana" count as the same login.
            Dim login As String = If(user.Login, "").Trim
            ' Any count above 0 rejects the user with InvalidOperationException before anything is
            ' written.
            If CInt(CLS_QUERY.Scalar_("SELECT COUNT(*) FROM dbUSUARIOS WHERE LOGINPW=@Login", ConnectionString, CLS_QUERY.Param_("@Login", login))) > 0 Then
                Throw New InvalidOperationException($"Ya existe un usuario con el login {login}.")
            End If
            ' New users start with 0 sessions and BAJAPW 0 (enabled). The shared parameter set is
            ' built here with disabled False.
            CLS_QUERY.Execute_("INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW, CORREOPW, PUESTOPW, GRUPOPW, SESIONESPW, BAJAPW) " &
                               "VALUES (@Login, @Password, @Nombre, @Nivel, @Iniciales, @Correo, @Puesto, @Grupo, 0, 0)", ConnectionString, UserParameters(user, False))
        End Sub

        ''' <summary>Changes the user of that ID (all but its login), and whether it is disabled.</summary>
        Public Sub UpdateUser(ByVal user As PROCNASA.Classes.CLS_USUARIO, ByVal disabled As Boolean)
            ' Rows are matched by ID, so the login is never changed here. The password is written
            ' every time, so a Nothing password overwrites the stored one with empty text.
            CLS_QUERY.Execute_("UPDATE dbUSUARIOS SET PASSPW=@Password, NOMBREPW=@Nombre, NIVELPW=@Nivel, INICPW=@Iniciales, CORREOPW=@Correo, " &
                               "PUESTOPW=@Puesto, GRUPOPW=@Grupo, BAJAPW=@Baja WHERE ID=@Id", ConnectionString, UserParameters(user, disabled))
        End Sub

        Private Shared Function UserParameters(ByVal user As PROCNASA.Classes.CLS_USUARIO, ByVal disabled As Boolean) As SqlClient.SqlParameter()
            ' One parameter set serves both the insert and the update. Login and initials are
            ' trimmed, and a Nothing login, password or initials is sent as empty text. Name,
            ' level, e-mail, position and group are passed as they stand, and the disabled flag
            ' becomes @Baja.
            Return {CLS_QUERY.Param_("@Id", user.ID), CLS_QUERY.Param_("@Login", If(user.Login, "").Trim), CLS_QUERY.Param_("@Password", If(user.Password, "")),
                    CLS_QUERY.Param_("@Nombre", user.Nombre), CLS_QUERY.Param_("@Nivel", user.Nivel), CLS_QUERY.Param_("@Iniciales", If(user.Iniciales, "").Trim),
                    CLS_QUERY.Param_("@Correo", user.Correo), CLS_QUERY.Param_("@Puesto", user.PositionCode), CLS_QUERY.Param_("@Grupo", user.GroupCode),
                    CLS_QUERY.Param_("@Baja", disabled)}
        End Function
    End Class
End Namespace
