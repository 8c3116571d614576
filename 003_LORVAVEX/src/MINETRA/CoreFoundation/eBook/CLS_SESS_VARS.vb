Imports System.Data.SqlClient

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>
    ''' The variables of one session: the values a caller leaves in dbSESS_VARS (Estuder database) for a module
    ''' that runs unattended, each named "&lt;module&gt;.&lt;variable&gt;", e.g. REPORTE.REPORT_ID or CALCS.BOOK_ID.
    ''' </summary>
    Public Class CLS_SESS_VARS
        Private ReadOnly m_SessionId As Integer
        Private ReadOnly m_Vars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Reads the variables of that session; a session id of 0 or less has none.</summary>
        Public Sub New(ByVal sessionId As Integer)
            If sessionId <= 0 Then Return
            Dim dt As New DataTable()
            Using adapter As New SqlDataAdapter("SELECT VAR_NAME, VAR_VALUE FROM dbSESS_VARS WHERE SESSION_ID = @SESSION_ID",
                                                PROCNASA.[GLOBAL].CONFIG.EstuderConnectionString)
                adapter.SelectCommand.Parameters.Add(New SqlParameter("@SESSION_ID", SqlDbType.Int) With {.Value = sessionId})
                adapter.Fill(dt)
            End Using
            For Each row As DataRow In dt.Rows
                m_Vars(row("VAR_NAME").ToString.Trim) = If(IsDBNull(row("VAR_VALUE")), "", row("VAR_VALUE").ToString)
            Next
            If m_Vars.Count > 0 Then m_SessionId = sessionId
        End Sub

        ''' <summary>
        ''' Writes a new session (a dbSESSIONS row for the signed-in user) with these variables, each by its full
        ''' name, and returns its id for the module that reads them (e.g. EjecutaReportes SESSIONID=id).
        ''' </summary>
        Public Shared Function newSession(ByVal vars As IDictionary(Of String, String)) As Integer
            Dim user As PROCNASA.Classes.CLS_USUARIO = PROCNASA.[GLOBAL].gUsuario
            Dim sql As New System.Text.StringBuilder("DECLARE @SESSION_ID int; INSERT INTO dbSESSIONS (CREATE_USER) VALUES (@CREATE_USER); SET @SESSION_ID = @@IDENTITY;")
            Dim parameters As New List(Of SqlParameter) From {PROCNASA.DataAccess.CLS_QUERY.Param_("@CREATE_USER", If(user Is Nothing, "", user.Iniciales))}
            For Each pair As KeyValuePair(Of String, String) In vars
                Dim i As Integer = parameters.Count
                sql.AppendFormat(" INSERT INTO dbSESS_VARS (SESSION_ID, VAR_NAME, VAR_VALUE) VALUES (@SESSION_ID, @N{0}, @V{0});", i)
                parameters.Add(PROCNASA.DataAccess.CLS_QUERY.Param_("@N" & i, pair.Key.Trim))
                parameters.Add(PROCNASA.DataAccess.CLS_QUERY.Param_("@V" & i, If(pair.Value, "")))
            Next
            sql.Append(" SELECT @SESSION_ID")
            Return CInt(PROCNASA.DataAccess.CLS_QUERY.Scalar_(sql.ToString, PROCNASA.[GLOBAL].CONFIG.EstuderConnectionString, parameters.ToArray))
        End Function

        ''' <summary>The session id as text; anything that is not a whole number is no session.</summary>
        Public Sub New(ByVal sessionId As String)
            Me.New(ToSessionId(sessionId))
        End Sub

        Private Shared Function ToSessionId(ByVal sessionId As String) As Integer
            Dim id As Integer
            If Integer.TryParse(If(sessionId, "").Trim, id) Then Return id
            Return 0
        End Function

        ''' <summary>The session id when the session has variables, else 0.</summary>
        Public Function getSessionId() As Integer
            Return m_SessionId
        End Function

        ''' <summary>The value of the variable (full name, e.g. REPORTE.REPORT_ID), or "" when the session does not have it.</summary>
        ''' <param name="isValueSet">Set to True when the session has the variable.</param>
        Public Function getVar(ByVal name As String, ByRef isValueSet As Boolean) As String
            Dim value As String = Nothing
            isValueSet = m_Vars.TryGetValue(If(name, "").Trim, value)
            Return If(value, "")
        End Function
    End Class
End Namespace
