Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace MINETRA.CoreFoundation.Estuder.DataLayer
    ''' <summary>
    ''' Reads the client configuration dbCONFIG99 of the Estuder database: the general row (USERNAME NULL)
    ''' and the optional per-user rows.
    ''' </summary>
    Public Class CLS_CONFIG99
        Private m_ConnectionString As String

        ''' <summary>The Estuder database; by default the one of the current CONFIG.</summary>
        Public Property ConnectionString As String
            Get
                If String.IsNullOrEmpty(m_ConnectionString) Then Return PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                Return m_ConnectionString
            End Get
            Set(value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>The general configuration, or Nothing when there is no general row.</summary>
        Public Function GetConfig() As CLS_EstuderConfigurationInfo
            Return Read("SELECT TOP 1 * FROM dbCONFIG99 WHERE USERNAME IS NULL OR LTRIM(RTRIM(USERNAME)) = ''")
        End Function

        ''' <summary>The configuration stored for that login, or Nothing when the user has none.</summary>
        Public Function GetConfig(ByVal login As String) As CLS_EstuderConfigurationInfo
            If String.IsNullOrWhiteSpace(login) Then Return Nothing
            Return Read("SELECT TOP 1 * FROM dbCONFIG99 WHERE USERNAME = @Login", New SqlParameter("@Login", login.Trim))
        End Function

        Private Function Read(ByVal sql As String, ParamArray parameters As SqlParameter()) As CLS_EstuderConfigurationInfo
            Dim dt As New DataTable()
            Using adapter As New SqlDataAdapter(sql, ConnectionString)
                adapter.SelectCommand.Parameters.AddRange(parameters)
                adapter.Fill(dt)
            End Using
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Return New CLS_EstuderConfigurationInfo With {
                .UserName = AsText(r("USERNAME")),
                .CultureFormat = AsText(r("CULTUREFORMAT")),
                .Theme = AsText(r("THEME")),
                .ClientName = AsText(r("CLIENTNAME")),
                .IsTraining = Not IsDBNull(r("ISTRAINING")) AndAlso CBool(r("ISTRAINING")),
                .LastProductionProjectId = If(IsDBNull(r("LASTPRODUCTIONPROJECTID")), 0, CInt(r("LASTPRODUCTIONPROJECTID"))),
                .OptionType = If(IsDBNull(r("OPTIONTYPE")), 0, CInt(r("OPTIONTYPE")))}
        End Function

        Private Shared Function AsText(ByVal value As Object) As String
            If IsDBNull(value) Then Return ""
            Return value.ToString.Trim
        End Function
    End Class
End Namespace
