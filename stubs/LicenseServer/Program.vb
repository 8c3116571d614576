' Licence server stand-in, not the real licence master server nor the real licence service.
' It listens on 127.0.0.1 at the port given on its command line and refuses every request, whatever its
' path or method: HTTP 403 with the body "REFUSED". LORVAVEX's licence check (CLS_LIC_LOCAL.LicenciaValida)
' and its licence service client (CLS_LicenseServiceProxy) call it; no licence is ever granted.
Imports System.Net
Imports System.Text

Module Program
    Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length < 1 OrElse Not Integer.TryParse(args(0), port) OrElse port <= 0 OrElse port > 65535 Then
            Console.Error.WriteLine("usage: LicenseServerStandIn <port>")
            Return 2
        End If

        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Console.WriteLine("Licence server stand-in listening on 127.0.0.1:{0} (refuses every request)", port)
        Console.Out.Flush()

        Dim refusal As Byte() = Encoding.ASCII.GetBytes("REFUSED")
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                ' The request body is read to its end so the client's send completes.
                context.Request.InputStream.CopyTo(IO.Stream.Null)
                context.Response.StatusCode = 403
                context.Response.ContentType = "text/plain"
                context.Response.ContentLength64 = refusal.Length
                context.Response.OutputStream.Write(refusal, 0, refusal.Length)
                context.Response.Close()
            Catch ex As Exception
                Console.Error.WriteLine("LicenseServerStandIn: " & ex.Message)
            End Try
        End While
        Return 0
    End Function
End Module
