Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

Namespace MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    ''' <summary>
    ''' Client of the licence service (projects, training projects and licences). Each call posts its
    ''' arguments as a form to &lt;address&gt;/&lt;method&gt; and reads the answer: a number or a DataSet
    ''' in XML. The address is the licence master server's (LicenseServiceActive); a refused call raises an
    ''' exception with the service's answer.
    ''' </summary>
    Public Class CLS_LicenseServiceProxy
        Private m_Url As String

        ''' <summary>The service address in use (set by LicenseServiceActive).</summary>
        Public ReadOnly Property Url As String
            Get
                Return m_Url
            End Get
        End Property

        ''' <summary>
        ''' Takes the service address: the licence master server's, CLS_LIC_LOCAL.LicenseServerUrl (the
        ''' setting LicenseServerUrl unless another address was set there).
        ''' </summary>
        Public Sub LicenseServiceActive()
            m_Url = PROCNASA.Classes.CLS_LIC_LOCAL.LicenseServerUrl.Trim.TrimEnd("/"c)
        End Sub

        Public Function GetTrainingSatellites() As List(Of CLS_TrainingSatelliteInfo)
            Dim list As New List(Of CLS_TrainingSatelliteInfo)
            For Each r As DataRow In FirstTable(Post("GetTrainingSatellites")).Rows
                list.Add(New CLS_TrainingSatelliteInfo With {
                    .ProgramCode = Text(r, "ProgramCode"),
                    .Description = Text(r, "Description"),
                    .CreationDate = If(Text(r, "CreationDate") = "", Date.MinValue, CDate(Text(r, "CreationDate"))),
                    .TrainingProject = CInt(Val(Text(r, "TrainingProject"))),
                    .UrlTrainingVideo = Text(r, "UrlTrainingVideo"),
                    .TrainingProjectVersion = Text(r, "TrainingProjectVersion")})
            Next
            Return list
        End Function

        ''' <summary>Creates a training copy of the project for the licence; returns the new project's code.</summary>
        Public Function CreateTrainingProject(ByVal projectId As Integer, ByVal licenseSerial As String) As Integer
            Return CInt(Post("CreateTrainingProject", "projectId", projectId.ToString, "licenseSerial", licenseSerial).Trim)
        End Function

        ''' <summary>The project of that code, or Nothing when the service does not know it.</summary>
        Public Function GetProject(ByVal projectId As Integer) As CLS_ProjectInfo
            Dim dt As DataTable = FirstTable(Post("GetProject", "projectId", projectId.ToString))
            If dt.Rows.Count = 0 Then Return Nothing
            Return New CLS_ProjectInfo With {.Id = CInt(Val(Text(dt.Rows(0), "Id")))}
        End Function

        ''' <summary>Deletes the (training) project and its databases.</summary>
        Public Sub DeleteProject(ByVal projectCode As Integer)
            Post("DeleteProject", "projectCode", projectCode.ToString)
        End Sub

        Public Function GetLicense(ByVal licenseSerial As String) As CLS_LicenseInfo
            Return New CLS_LicenseInfo With {.Data = ReadDataSet(Post("GetLicense", "licenseSerial", licenseSerial))}
        End Function

        ''' <summary>Posts name/value pairs to the method; returns the answer's text or raises the refusal.</summary>
        Private Function Post(ByVal method As String, ParamArray nameValues As String()) As String
            If String.IsNullOrEmpty(m_Url) Then LicenseServiceActive()
            Dim form As New NameValueCollection
            For i As Integer = 0 To nameValues.Length - 2 Step 2
                form.Add(nameValues(i), If(nameValues(i + 1), ""))
            Next
            Using client As New WebClient With {.Encoding = Encoding.UTF8}
                Try
                    Return Encoding.UTF8.GetString(client.UploadValues(m_Url & "/" & method, "POST", form))
                Catch ex As WebException
                    Dim answer As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                    If answer Is Nothing Then Throw New Exception($"No fue posible comunicarse con el servicio de licencias: {ex.Message}", ex)
                    Dim body As String
                    Using reader As New StreamReader(answer.GetResponseStream())
                        body = reader.ReadToEnd().Trim
                    End Using
                    Throw New Exception($"El servicio de licencias rechazó la solicitud {method}: {CInt(answer.StatusCode)} {body}", ex)
                End Try
            End Using
        End Function

        Private Shared Function ReadDataSet(ByVal xml As String) As DataSet
            Dim ds As New DataSet
            If Not String.IsNullOrWhiteSpace(xml) Then ds.ReadXml(New StringReader(xml))
            Return ds
        End Function

        Private Shared Function FirstTable(ByVal xml As String) As DataTable
            Dim ds As DataSet = ReadDataSet(xml)
            Return If(ds.Tables.Count > 0, ds.Tables(0), New DataTable)
        End Function

        Private Shared Function Text(ByVal row As DataRow, ByVal column As String) As String
            If Not row.Table.Columns.Contains(column) OrElse IsDBNull(row(column)) Then Return ""
            Return row(column).ToString.Trim
        End Function
    End Class
End Namespace
