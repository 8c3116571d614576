Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Starts the report web server stand-in (stubs/ReportServer) on a free loopback port with a fresh folder for
''' the reports' XML, and prepares a folder holding EjecutaReportes as built, with web.xml and its config
''' pointing at that server. Runs of EjecutaReportes are separate Mono processes in that folder.
''' </summary>
Public Class ReportServerFixture
    Implements IDisposable

    Public ReadOnly Root As String
    Public ReadOnly Port As Integer
    Public ReadOnly XmlFolder As String
    Public ReadOnly RunFolder As String
    Private ReadOnly m_Server As Process
    Private ReadOnly m_Requests As New List(Of String)

    Public Sub New()
        Root = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(Root, "LORVAVEX.slnx"))
            Root = Path.GetDirectoryName(Root.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Dim work As String = Path.Combine(Path.GetTempPath(), "lorvavex-reports-" & Guid.NewGuid().ToString("N"))
        XmlFolder = Path.Combine(work, "xml")
        RunFolder = Path.Combine(work, "run")
        Directory.CreateDirectory(XmlFolder)
        Directory.CreateDirectory(RunFolder)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Dim info As New ProcessStartInfo("dotnet", String.Format("""{0}"" {1} ""{2}""",
            Path.Combine(Root, "stubs", "ReportServer", "bin", "Debug", "net10.0", "ReportServerStandIn.dll"), Port, XmlFolder))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        m_Server = Process.Start(info)
        Dim line As String = m_Server.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.Contains("listening") Then Throw New InvalidOperationException("Report server stand-in did not start: " & line)
        Dim reader As New Thread(Sub()
                                     Do
                                         Dim request As String = m_Server.StandardOutput.ReadLine()
                                         If request Is Nothing Then Exit Do
                                         SyncLock m_Requests
                                             m_Requests.Add(request)
                                         End SyncLock
                                     Loop
                                 End Sub)
        reader.IsBackground = True
        reader.Start()

        Dim program As String = Path.Combine(Root, "002_EjecutaReportes", "src", "bin", "Debug", "net48")
        For Each file As String In Directory.GetFiles(program)
            IO.File.Copy(file, Path.Combine(RunFolder, Path.GetFileName(file)))
        Next
        Dim server As String = "127.0.0.1:" & Port
        IO.File.WriteAllText(Path.Combine(RunFolder, "web.xml"), "<dsWEB><WEB><SERVIDOR>" & server & "</SERVIDOR></WEB></dsWEB>")
        Dim config As String = Path.Combine(RunFolder, "EjecutaReportes.exe.config")
        IO.File.WriteAllText(config, IO.File.ReadAllText(config).Replace("127.0.0.1:18080", server))

        ' The X server resets when its last client leaves, and a run started during the reset cannot open the
        ' display; a control made here keeps this process connected (Mono keeps the connection) between runs.
        Using New Control()
        End Using
    End Sub

    Public ReadOnly Property BaseUrl As String
        Get
            Return "http://127.0.0.1:" & Port
        End Get
    End Property

    ''' <summary>The requests the server has logged so far ("SOAP EscribeXML name", "GET /rpt/...").</summary>
    Public Function Requests() As List(Of String)
        SyncLock m_Requests
            Return m_Requests.ToList()
        End SyncLock
    End Function

    ''' <summary>The DataSet stored for a report (its base XML), or Nothing.</summary>
    Public Function StoredReport(nombre As String) As DataSet
        Dim file As String = Path.Combine(XmlFolder, nombre & ".xml")
        If Not IO.File.Exists(file) Then Return Nothing
        Dim ds As New DataSet()
        ds.ReadXml(file, XmlReadMode.ReadSchema)
        Return ds
    End Function

    ''' <summary>
    ''' Runs EjecutaReportes with these arguments and the project configuration given, waits until its viewer
    ''' asks the server for a page, checks the run is still waiting on the viewer, ends it, and returns the page's
    ''' path and query. Fails when the run ends or shows nothing within a minute.
    ''' </summary>
    Public Function RunUntilViewerShows(configFile As String, ParamArray args As String()) As String
        IO.File.Copy(configFile, Path.Combine(RunFolder, "Lorvavex.xml"), True)
        Dim seen As Integer = Requests().Count
        Dim info As New ProcessStartInfo("mono", """EjecutaReportes.exe"" " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        info.WorkingDirectory = RunFolder
        info.UseShellExecute = False
        info.RedirectStandardError = True
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using run As Process = Process.Start(info)
            Dim errors = run.StandardError.ReadToEndAsync()
            Try
                Dim limit As Date = Date.Now.AddMinutes(1)
                Do
                    Dim page As String = Requests().Skip(seen).FirstOrDefault(Function(r) r.StartsWith("GET /rpt/") OrElse r.StartsWith("GET /eReportesWeb/"))
                    If page IsNot Nothing Then
                        Thread.Sleep(300)
                        Assert.False(run.HasExited, "EjecutaReportes ended while its viewer should be open")
                        Return page.Substring(4)
                    End If
                    If run.HasExited Then Throw New Xunit.Sdk.XunitException("EjecutaReportes ended without showing a page: " & errors.Result)
                    If Date.Now > limit Then Throw New Xunit.Sdk.XunitException("EjecutaReportes showed no page within a minute (a message box?)")
                    Thread.Sleep(200)
                Loop
            Finally
                If Not run.HasExited Then
                    run.Kill()
                    run.WaitForExit(5000)
                End If
            End Try
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            m_Server.Kill()
            m_Server.WaitForExit(5000)
        Catch
        End Try
        Try
            Directory.Delete(Path.GetDirectoryName(XmlFolder), True)
        Catch
        End Try
    End Sub
End Class
