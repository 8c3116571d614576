' Report web server stand-in (not the real server): the SOAP 1.1 service WS_EscribeXML
' (namespace http://tempuri.org/WS_EscribeXML/Service1, document/literal wrapped) that the proxy
' 002_EjecutaReportes/src/WSxml/Reference.vb calls.
Imports System.Data
Imports System.Net
Imports System.Xml

Public Module SoapService
    Public Const ServiceNamespace As String = "http://tempuri.org/WS_EscribeXML/Service1"
    Private Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"

    ''' <summary>Runs the operation in a SOAP request and returns the response envelope (a fault on error).</summary>
    Public Function Answer(body As String, store As ReportStore, ByRef operation As String, ByRef status As Integer) As String
        operation = "?"
        Try
            Dim doc As New XmlDocument()
            doc.LoadXml(body)
            Dim soapBody = doc.DocumentElement.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(e) e.LocalName = "Body")
            Dim call_ = soapBody?.ChildNodes.OfType(Of XmlElement)().FirstOrDefault()
            If call_ Is Nothing Then Throw New InvalidOperationException("La petición SOAP no tiene operación.")
            operation = call_.LocalName
            Dim nombre = Arg(call_, "Nombre")
            operation &= " " & nombre
            Dim result As Object
            Select Case call_.LocalName
                Case "EscribeXML"
                    result = store.Save(ReadDataSet(call_), nombre, Nothing)
                Case "EscribeXMLTemp"
                    Dim temp = Arg(call_, "Temp")
                    If String.IsNullOrEmpty(temp) Then Throw New ArgumentException("Falta el nombre temporal.")
                    result = store.Save(ReadDataSet(call_), nombre, temp)
                Case "ExisteRPT"
                    result = store.Exists(nombre)
                Case "BorraXMLTemp"
                    Dim temp = Arg(call_, "Temp")
                    result = Not String.IsNullOrEmpty(temp) AndAlso store.Delete(nombre, temp)
                Case "GetTemp"
                    result = store.NewTemp(nombre)
                Case "JuntaTrozosXML"
                    result = store.Join(nombre, Arg(call_, "NombreOriginal"), Arg(call_, "NombreArchTemp"))
                Case Else
                    Throw New InvalidOperationException("Operación desconocida: " & call_.LocalName)
            End Select
            status = 200
            Return Envelope("<" & call_.LocalName & "Response xmlns=""" & ServiceNamespace & """>" &
                            If(result Is Nothing, "", "<" & call_.LocalName & "Result>" & ValueText(result) & "</" & call_.LocalName & "Result>") &
                            "</" & call_.LocalName & "Response>")
        Catch ex As Exception
            status = 500
            Return Envelope("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & WebUtility.HtmlEncode(ex.Message) & "</faultstring></soap:Fault>")
        End Try
    End Function

    Private Function ValueText(value As Object) As String
        If TypeOf value Is Boolean Then Return If(CBool(value), "true", "false")
        Return WebUtility.HtmlEncode(value.ToString())
    End Function

    Private Function Envelope(content As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" &
               "<soap:Envelope xmlns:soap=""" & SoapNamespace & """ xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" &
               "<soap:Body>" & content & "</soap:Body></soap:Envelope>"
    End Function

    ''' <summary>The text of a parameter element of the call, or Nothing when it is absent or xsi:nil.</summary>
    Private Function Arg(call_ As XmlElement, name As String) As String
        Dim e = call_.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(x) x.LocalName = name)
        If e Is Nothing OrElse e.GetAttribute("nil", "http://www.w3.org/2001/XMLSchema-instance") = "true" Then Return Nothing
        Return e.InnerText
    End Function

    ''' <summary>The DataSet parameter DS: its inline XSD schema, then its data as a diffgram (or plain XML).</summary>
    Private Function ReadDataSet(call_ As XmlElement) As DataSet
        Dim dsElement = call_.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(x) x.LocalName = "DS")
        If dsElement Is Nothing Then Throw New ArgumentException("Falta el DataSet.")
        Dim ds As New DataSet()
        Dim parts = dsElement.ChildNodes.OfType(Of XmlElement)().ToList()
        Dim schema = parts.FirstOrDefault(Function(x) x.LocalName = "schema" AndAlso x.NamespaceURI = "http://www.w3.org/2001/XMLSchema")
        If schema IsNot Nothing Then ds.ReadXmlSchema(New XmlNodeReader(schema))
        For Each part In parts.Where(Function(x) x IsNot schema)
            If part.LocalName = "diffgram" Then
                ds.ReadXml(New XmlNodeReader(part), XmlReadMode.DiffGram)
            Else
                ds.ReadXml(New XmlNodeReader(part), If(schema Is Nothing, XmlReadMode.InferSchema, XmlReadMode.IgnoreSchema))
            End If
        Next
        Return ds
    End Function
End Module
