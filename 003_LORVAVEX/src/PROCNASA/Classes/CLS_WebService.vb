Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Xml

Namespace PROCNASA.Classes
    ''' <summary>Web service clients.</summary>
    Public Class CLS_WebService

        ''' <summary>
        ''' A SOAP 1.1 client for one service address: builds the envelope from the method name, the
        ''' parameters and an optional header, posts it and returns the method's result text.
        ''' </summary>
        Public Class SOAP
            ''' <summary>
            ''' The address is fixed per instance. Each Invoke builds a new HttpWebRequest to it, so
            ''' one SOAP object can serve many calls.
            ''' </summary>
            Private ReadOnly m_Url As String

            Public Sub New(ByVal url As String)
                m_Url = url
            End Sub

            Public ReadOnly Property Url As String
                Get
                    Return m_Url
                End Get
            End Property

            ''' <summary>
            ''' SoapAction goes quoted into the SOAPAction HTTP header. MethodName with Params
            ''' becomes the body element, and HeaderName with HeaderParams becomes the optional
            ''' soap:Header element, both in MethodNamespace.
            ''' </summary>
            Public Class WsRequestInfo
                Public Property SoapAction As String = ""
                Public Property MethodName As String = ""
                ''' <summary>XML namespace of the method and header elements.</summary>
                Public Property MethodNamespace As String = "http://tempuri.org/"
                ''' <summary>
                ''' Params and HeaderParams may stay Nothing, and Element then writes an empty
                ''' element. Keys are written as element names without escaping, so they must be
                ''' valid XML names.
                ''' </summary>
                Public Property Params As Dictionary(Of String, String)
                Public Property HeaderName As String = ""
                Public Property HeaderParams As Dictionary(Of String, String)
            End Class

            Public Class WsExceptionInfo
                Public Property Status As String = ""
                Public Property Message As String = ""
            End Class

            Public Class WsResponseInfo
                ''' <summary>Text of the &lt;MethodName&gt;Result element (or the whole body when there is none).</summary>
                Public Property ResponseString As String = ""
                ''' <summary>
                ''' Stays 0 when no HTTP response arrived at all.
                ''' </summary>
                Public Property StatusCode As HttpStatusCode
                ''' <summary>Nothing when the call succeeded.</summary>
                Public Property ResponseExceptionInfo As WsExceptionInfo
            End Class

            ''' <summary>
            ''' Failures inside the Try are returned in ResponseExceptionInfo rather than thrown, so
            ''' callers must test it for Nothing before trusting ResponseString.
            ''' </summary>
            Public Function Invoke(ByVal request As WsRequestInfo) As WsResponseInfo
                Dim response As New WsResponseInfo
                Try
                    ' The body is encoded first so ContentLength can be set to its exact byte
                    ' count, which must match what is written.
                    Dim body As Byte() = Encoding.UTF8.GetBytes(BuildEnvelope(request))
                    Dim http As HttpWebRequest = CType(WebRequest.Create(m_Url), HttpWebRequest)
                    http.Method = "POST"
                    http.ContentType = "text/xml; charset=utf-8"
                    http.Headers.Add("SOAPAction", """" & request.SoapAction & """")
                    http.ContentLength = body.Length
                    Using stream As Stream = http.GetRequestStream()
                        stream.Write(body, 0, body.Length)
                    End Using
                    ' A non-success HTTP status makes GetResponse throw a WebException, so only
                    ' successful answers reach ReadResult.
                    Using answer As HttpWebResponse = CType(http.GetResponse(), HttpWebResponse)
                        response.StatusCode = answer.StatusCode
                        response.ResponseString = ReadResult(ReadAll(answer), request.MethodName)
                    End Using
                Catch ex As WebException
                    ' ex.Response is Nothing for failures with no HTTP answer, such as a timeout
                    ' or a name lookup error. Then only the WebException status and message are
                    ' reported.
                    Dim answer As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                    response.ResponseExceptionInfo = New WsExceptionInfo With {.Status = ex.Status.ToString, .Message = ex.Message}
                    If answer IsNot Nothing Then
                        response.StatusCode = answer.StatusCode
                        ' Example: a SOAP fault sent with code 500 gives Status "500 Internal
                        ' Server Error". The raw body, usually the fault envelope, is returned
                        ' unparsed.
                        response.ResponseExceptionInfo.Status = CInt(answer.StatusCode).ToString & " " & answer.StatusDescription
                        response.ResponseString = ReadAll(answer)
                        answer.Close()
                    End If
                Catch ex As Exception
                    ' Other failures keep whatever StatusCode was already set: 0 for a bad
                    ' address, but the real code when the reply arrived and ReadResult could not
                    ' parse it as XML.
                    response.ResponseExceptionInfo = New WsExceptionInfo With {.Status = ex.GetType.Name, .Message = ex.Message}
                End Try
                Return response
            End Function

            Private Shared Function BuildEnvelope(ByVal request As WsRequestInfo) As String
                Dim ns As String = request.MethodNamespace
                Dim sb As New StringBuilder
                sb.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
                sb.Append("<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">")
                ' The header is written only when HeaderName is set; HeaderParams given on their
                ' own are ignored.
                If Not String.IsNullOrEmpty(request.HeaderName) Then
                    sb.Append("<soap:Header>").Append(Element(request.HeaderName, ns, request.HeaderParams)).Append("</soap:Header>")
                End If
                sb.Append("<soap:Body>").Append(Element(request.MethodName, ns, request.Params)).Append("</soap:Body>")
                sb.Append("</soap:Envelope>")
                Return sb.ToString
            End Function

            Private Shared Function Element(ByVal name As String, ByVal ns As String, ByVal values As Dictionary(Of String, String)) As String
                Dim sb As New StringBuilder
                ' The namespace is a default xmlns, so the child elements, which carry no prefix,
                ' belong to it as well.
                sb.Append("<").Append(name).Append(" xmlns=""").Append(SecurityElement.Escape(ns)).Append(""">")
                If values IsNot Nothing Then
                    For Each pair As KeyValuePair(Of String, String) In values
                        ' SecurityElement.Escape turns &, <, >, quotes and apostrophes into
                        ' entities, so "a<b" is sent as a&lt;b. A Nothing value gives an empty
                        ' element.
                        sb.Append("<").Append(pair.Key).Append(">").Append(SecurityElement.Escape(If(pair.Value, ""))).Append("</").Append(pair.Key).Append(">")
                    Next
                End If
                sb.Append("</").Append(name).Append(">")
                Return sb.ToString
            End Function

            Private Shared Function ReadAll(ByVal answer As WebResponse) As String
                ' Disposing the reader also closes the response stream.
                Using reader As New StreamReader(answer.GetResponseStream())
                    Return reader.ReadToEnd()
                End Using
            End Function

            Private Shared Function ReadResult(ByVal xml As String, ByVal methodName As String) As String
                Dim doc As New XmlDocument
                doc.LoadXml(xml)
                ' The Result element is matched by local name in any namespace, and only the first
                ' match is used.
                For Each node As XmlNode In doc.GetElementsByTagName(methodName & "Result", "*")
                    ' A result that is itself XML (a DataSet) arrives either escaped or as child elements.
                    Return If(node.HasChildNodes AndAlso node.FirstChild.NodeType = XmlNodeType.Element, node.InnerXml, node.InnerText)
                Next
                ' Without a Result element, as for a method with no return value, the whole
                ' response envelope comes back as text.
                Return xml
            End Function
        End Class
    End Class
End Namespace
