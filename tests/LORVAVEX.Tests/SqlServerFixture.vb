Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA

''' <summary>
''' Starts the SQL Server stand-in on a free loopback port with a fresh data folder and the project's
''' schema scripts, and sets up CONFIG the way the program's start does.
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Public ReadOnly Root As String
    Public ReadOnly DataFolder As String
    Public ReadOnly Port As Integer
    Private ReadOnly m_Server As Process

    Public Sub New()
        Root = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries' folder to the one holding LORVAVEX.slnx; when none
        ' does, GetDirectoryName eventually returns Nothing and Path.Combine throws.
        Do Until File.Exists(Path.Combine(Root, "LORVAVEX.slnx"))
            Root = Path.GetDirectoryName(Root.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        ' A fresh folder per fixture keeps each test run's database files and saved configuration
        ' apart from earlier runs.
        DataFolder = Path.Combine(Path.GetTempPath(), "lorvavex-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataFolder)
        ' Binding port 0 lets the system pick a free loopback port, which is then handed to the
        ' server process.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Dim scripts As String = Path.Combine(Root, "003_LORVAVEX", "src", "Database")
        ' The server gets the port, the data folder and one schema script per database name used
        ' by the configuration below.
        Dim info As New ProcessStartInfo("dotnet", String.Format("""{0}"" {1} ""{2}"" Estuder=""{3}"" Pass=""{4}"" System=""{5}""",
            Path.Combine(Root, "stubs", "SqlServer", "bin", "Debug", "net10.0", "SqlServerStandIn.dll"), Port, DataFolder,
            Path.Combine(scripts, "Estuder.sql"), Path.Combine(scripts, "Pass.sql"), Path.Combine(scripts, "System.sql")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        m_Server = Process.Start(info)
        ' Blocks until the server's first output line; anything other than "listening" stops the
        ' fixture before any test connects.
        Dim line As String = m_Server.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.Contains("listening") Then Throw New InvalidOperationException("SQL Server stand-in did not start: " & line)

        Dim config As New BusinessLayer.CLS_Config99("Lorvavex", DataFolder)
        ' SqlClient separates host and port in the data source with a comma.
        config.Server = "127.0.0.1," & Port
        config.DbEstuder = "Estuder"
        config.DbPass = "Pass"
        config.DbSystem = "System"
        config.UserId = "sa"
        config.Password = "sa"
        config.ProjectName = "PRUEBAS"
        ' Saved in the data folder, where the report runs and the program's start read it.
        config.Save()
        UseConfig(config)
    End Sub

    ''' <summary>Sets CONFIG and its working connection strings as the program's start does.</summary>
    Public Shared Sub UseConfig(config As BusinessLayer.CLS_Config99)
        [GLOBAL].CONFIG = config
        ' CONN_STRING_SIST takes Estuder and CONN_STRING_BOOK takes System; the names do not
        ' follow the databases.
        config.CONN_STRING_SIST = config.EstuderConnectionString
        config.CONN_STRING_PASS = config.PassConnectionString
        config.CONN_STRING_BOOK = config.SystemConnectionString
    End Sub

    ''' <summary>Runs a statement on the Estuder database and returns its first result set.</summary>
    Public Function Query(sql As String, Optional connectionString As String = Nothing) As DataTable
        Dim dt As New DataTable()
        ' With no connection string the statement goes to Estuder, so Pass and System statements
        ' must pass theirs.
        Using adapter As New SqlDataAdapter(sql, If(connectionString, [GLOBAL].CONFIG.EstuderConnectionString))
            adapter.Fill(dt)
        End Using
        Return dt
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            m_Server.Kill()
            m_Server.WaitForExit(5000)
        Catch
        End Try
        Try
            Directory.Delete(DataFolder, True)
        Catch
        End Try
    End Sub
End Class

<CollectionDefinition("SqlServer")>
Public Class SqlServerCollection
    Implements ICollectionFixture(Of SqlServerFixture)
End Class
