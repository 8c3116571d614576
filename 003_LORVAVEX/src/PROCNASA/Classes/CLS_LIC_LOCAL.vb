Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Text

Namespace PROCNASA.Classes
    ''' <summary>
    ''' The local licence record (dbLIC_LOCAL of the System database) and the check against the licence
    ''' master server.
    ''' </summary>
    Public Class CLS_LIC_LOCAL
        ''' <summary>appSettings key of the licence master server's address.</summary>
        Public Const LicenseServerSetting As String = "LicenseServerUrl"
        Public Const DefaultLicenseServerUrl As String = "http://127.0.0.1:14331/"

        ''' <summary>LicenciaValida: the server gave no answer.</summary>
        Public Const NoAnswer As Integer = -1
        ''' <summary>LicenciaValida: the server refused the licence (HTTP 403).</summary>
        Public Const Refused As Integer = 1

        Private Shared m_LicenseServerUrl As String

        ''' <summary>
        ''' Address of the licence master server: the appSettings value LicenseServerUrl, else
        ''' http://127.0.0.1:14331/. May be set (the licence service proxy uses the same address).
        ''' </summary>
        Public Shared Property LicenseServerUrl As String
            Get
                If String.IsNullOrWhiteSpace(m_LicenseServerUrl) Then
                    Dim configured As String = ConfigurationManager.AppSettings(LicenseServerSetting)
                    Return If(String.IsNullOrWhiteSpace(configured), DefaultLicenseServerUrl, configured.Trim)
                End If
                Return m_LicenseServerUrl
            End Get
            Set(value As String)
                m_LicenseServerUrl = value
            End Set
        End Property

        ''' <summary>The System database.</summary>
        Public Property ConnectionString As String = ""
        Public Property LicenseObjectId As String = ""
        ''' <summary>"1" for a library licence.</summary>
        Public Property isLibrary As String = ""
        Public Property LastUpdate As Date?
        Public Property Enabled As Boolean

        ''' <summary>Reads the licence record of that object id; False when there is none or it cannot be read.</summary>
        Public Function ReadLicInfo(ByVal licenseObjectId As String) As Boolean
            If String.IsNullOrWhiteSpace(licenseObjectId) Then Return False
            Try
                Dim dt As New DataTable()
                Using adapter As New SqlDataAdapter("SELECT LICENSEOBJECTID, ISLIBRARY, LASTUPDATE, ENABLED FROM dbLIC_LOCAL WHERE LICENSEOBJECTID = @Id", ConnectionString)
                    adapter.SelectCommand.Parameters.AddWithValue("@Id", licenseObjectId.Trim)
                    adapter.Fill(dt)
                End Using
                If dt.Rows.Count = 0 Then Return False
                Dim r As DataRow = dt.Rows(0)
                Me.LicenseObjectId = r("LICENSEOBJECTID").ToString.Trim
                isLibrary = If(IsDBNull(r("ISLIBRARY")), "", r("ISLIBRARY").ToString.Trim)
                LastUpdate = If(IsDBNull(r("LASTUPDATE")), CType(Nothing, Date?), CDate(r("LASTUPDATE")))
                Enabled = Not IsDBNull(r("ENABLED")) AndAlso CBool(r("ENABLED"))
                Return True
            Catch ex As Exception
                Trace.WriteLine("CLS_LIC_LOCAL.ReadLicInfo: " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Age of the last update of the licence read: 0 under 2 months, 1 under 4, 2 under 6 (updates
        ''' pending), 3 from 6 months on or when it was never updated.
        ''' </summary>
        Public Function ValidateLicInfo() As Integer
            If Not LastUpdate.HasValue Then Return 3
            Dim last As Date = LastUpdate.Value
            Dim today As Date = Now
            Dim months As Integer = (today.Year - last.Year) * 12 + today.Month - last.Month
            If today.Day < last.Day Then months -= 1
            Return Math.Min(3, Math.Max(0, months \ 2))
        End Function

        ''' <summary>
        ''' Asks the licence master server (LicenseServerUrl + "licencia/validar") about the licence. The
        ''' server answers "result;requiredUpdate;updates;daysUntilExpiry" with 0 or 4 for a valid licence,
        ''' or HTTP 403 when it refuses it (Refused). NoAnswer when it cannot be reached.
        ''' </summary>
        Public Shared Function LicenciaValida(ByVal config As BusinessLayer.CLS_Config99, ByVal sistema As String, ByVal licenseCode As Integer,
                                              ByRef requiredUpdate As String, ByRef updates As String, ByRef daysUntilExpiry As Integer) As Integer
            Dim form As String = String.Format("sistema={0}&licencia={1}&serie={2}&proyecto={3}",
                Uri.EscapeDataString(If(sistema, "")), licenseCode, Uri.EscapeDataString(If(config?.LicenseSerial, "")),
                If(config Is Nothing, 0, config.ProjectCode))
            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(New Uri(New Uri(LicenseServerUrl), "licencia/validar")), HttpWebRequest)
                request.Method = "POST"
                request.Proxy = Nothing
                request.Timeout = 15000
                request.ContentType = "application/x-www-form-urlencoded"
                Dim body As Byte() = Encoding.UTF8.GetBytes(form)
                request.ContentLength = body.Length
                Using stream As Stream = request.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
                Dim answer As String
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                        answer = reader.ReadToEnd()
                    End Using
                End Using
                Dim parts As String() = answer.Trim.Split(";"c)
                Dim result As Integer
                If Not Integer.TryParse(parts(0), result) Then Return NoAnswer
                If parts.Length > 1 Then requiredUpdate = parts(1)
                If parts.Length > 2 Then updates = parts(2)
                If parts.Length > 3 Then Integer.TryParse(parts(3), daysUntilExpiry)
                Return result
            Catch ex As WebException When ex.Response IsNot Nothing AndAlso CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden
                ex.Response.Close()
                Return Refused
            Catch ex As Exception
                Trace.WriteLine("CLS_LIC_LOCAL.LicenciaValida: " & ex.Message)
                Return NoAnswer
            End Try
        End Function
    End Class
End Namespace
