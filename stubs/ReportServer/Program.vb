' Report web server stand-in (not the real server): entry point.
'   ReportServerStandIn <port> <folder>
' Serves on http://127.0.0.1:<port>/ until killed:
'   POST .../Service1.asmx     the SOAP 1.1 service WS_EscribeXML (EscribeXML, EscribeXMLTemp, ExisteRPT, BorraXMLTemp,
'                              GetTemp, JuntaTrozosXML), keeping each report's DataSet as XML in <folder>
'   GET /rpt/Default.aspx?Nombre=<report>[&Temp=<temp>][&name=value...]   the stored XML as an HTML table
'   GET /eReportesWeb/void.htm the page for an empty report
' Writes "listening on 127.0.0.1:<port>" and then one line per request on standard output.
Imports System.IO
Imports System.Net
Imports System.Text

Public Module Program
    Public Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length < 2 OrElse Not Integer.TryParse(args(0), port) OrElse port <= 0 OrElse port > 65535 Then
            Console.Error.WriteLine("usage: ReportServerStandIn <port> <folder>")
            Return 2
        End If
        Dim store As New ReportStore(Path.GetFullPath(args(1)))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim context = listener.GetContext()
            Try
                Handle(context, store)
            Catch ex As Exception
                Console.WriteLine("error " & ex.Message)
                Console.Out.Flush()
            End Try
        Loop
    End Function

    Private Sub Handle(context As HttpListenerContext, store As ReportStore)
        Dim request = context.Request
        Dim pathOnly = request.Url.AbsolutePath
        If request.HttpMethod = "POST" AndAlso pathOnly.EndsWith(".asmx", StringComparison.OrdinalIgnoreCase) Then
            Dim body As String
            Using reader As New StreamReader(request.InputStream, If(request.ContentEncoding, Encoding.UTF8))
                body = reader.ReadToEnd()
            End Using
            Dim operation As String = Nothing
            Dim status As Integer
            Dim answer = SoapService.Answer(body, store, operation, status)
            Log("SOAP " & operation)
            Send(context, status, "text/xml; charset=utf-8", answer)
        ElseIf request.HttpMethod = "GET" AndAlso pathOnly.Equals("/rpt/Default.aspx", StringComparison.OrdinalIgnoreCase) Then
            Log("GET " & request.RawUrl)
            Dim status As Integer
            Dim page = ReportPage.Render(store, request.QueryString, status)
            Send(context, status, "text/html; charset=utf-8", page)
        ElseIf request.HttpMethod = "GET" AndAlso pathOnly.Equals("/eReportesWeb/void.htm", StringComparison.OrdinalIgnoreCase) Then
            Log("GET " & request.RawUrl)
            Send(context, 200, "text/html; charset=utf-8", ReportPage.VoidPage)
        Else
            Log(request.HttpMethod & " " & request.RawUrl & " (not found)")
            Send(context, 404, "text/html; charset=utf-8", "<html><body><p>No existe " & WebUtility.HtmlEncode(pathOnly) & "</p></body></html>")
        End If
    End Sub

    Private Sub Send(context As HttpListenerContext, status As Integer, contentType As String, text As String)
        Dim bytes = Encoding.UTF8.GetBytes(text)
        context.Response.StatusCode = status
        context.Response.ContentType = contentType
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.OutputStream.Close()
    End Sub

    Private Sub Log(line As String)
        Console.WriteLine(line)
        Console.Out.Flush()
    End Sub
End Module
