Imports LORVAVEX.PROCNASA.DataAccess

Namespace PROCNASA
    Partial Public Module [GLOBAL]
        ''' <summary>
        ''' When True the password is changed through the legacy dialog (Funciones.ChPass_) instead of
        ''' xChangePassword.
        ''' </summary>
        Public ForceUseOldEncrypt As Boolean = False

        ''' <summary>
        ''' Records that the user starts a session in the Pass database (dbUSUARIOS.SESIONESPW and
        ''' INISESPW). Returns the number of sessions of that login that were already open (0 = none),
        ''' or -1 when the login cannot be found or the database cannot be read. The user is found by
        ''' login, which is the same in every project's Pass database (its ID is not). lastLogin receives the
        ''' start of the previous session. isLibrary is the licence's library flag and does not change
        ''' the count.
        ''' </summary>
        Public Function UserEnters(ByVal user As Classes.CLS_USUARIO, ByVal passConnectionString As String, ByRef lastLogin As String, ByVal isLibrary As String) As Integer
            Try
                If user Is Nothing Then Return -1
                Dim dt As DataTable = CLS_QUERY.Table_("SELECT SESIONESPW, INISESPW FROM dbUSUARIOS WHERE LOGINPW=@Login", passConnectionString,
                                                       CLS_QUERY.Param_("@Login", user.Login))
                If dt.Rows.Count = 0 Then Return -1
                Dim r As DataRow = dt.Rows(0)
                Dim opened As Integer = If(IsDBNull(r("SESIONESPW")), 0, CInt(r("SESIONESPW")))
                lastLogin = If(IsDBNull(r("INISESPW")), "", CDate(r("INISESPW")).ToString("dd/MM/yyyy HH:mm:ss"))
                CLS_QUERY.Execute_("UPDATE dbUSUARIOS SET SESIONESPW=@Sesiones, INISESPW=getdate() WHERE LOGINPW=@Login", passConnectionString,
                                   CLS_QUERY.Param_("@Sesiones", Math.Max(opened, 0) + 1), CLS_QUERY.Param_("@Login", user.Login))
                Return Math.Max(opened, 0)
            Catch ex As Exception
                Trace.WriteLine("UserEnters: " & ex.Message)
                Return -1
            End Try
        End Function

        ''' <summary>Records that the user ends a session: one open session fewer (never below 0).</summary>
        Public Sub UserExits(ByVal user As Classes.CLS_USUARIO, ByVal passConnectionString As String)
            If user Is Nothing Then Return
            CLS_QUERY.Execute_("UPDATE dbUSUARIOS SET SESIONESPW = CASE WHEN ISNULL(SESIONESPW,0) > 0 THEN SESIONESPW - 1 ELSE 0 END WHERE LOGINPW=@Login",
                               passConnectionString, CLS_QUERY.Param_("@Login", user.Login))
        End Sub
    End Module
End Namespace
