Imports System.Diagnostics
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports LORVAVEX.ESTUDER
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Chk_Net

''' <summary>
''' The program's start (My/MyApplication.vb): the splash, CHK_NET when there is no project,
''' the licence that is not there and the licence server stand-in that refuses, and the steps behind the
''' licence (general configuration, culture and theme from the Estuder configuration, the directory login).
''' No test reaches a MessageBox.
''' </summary>
<Collection("SqlServer")>
Public Class StartTests
    Private ReadOnly db As SqlServerFixture

    Public Sub New(fixture As SqlServerFixture)
        db = fixture
        ' Re-applied because tests such as
        ' GetConfiguracionGeneralReadsTheConfigurationAndReachesTheDatabases clear the working
        ' connection strings of the shared CONFIG.
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        ' The system picks a free port; the listener is stopped so the licence server process can
        ' bind it.
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    Private Shared Sub StopProcess(p As Process)
        ' Accepts Nothing and ignores failures from a process that has already ended or cannot be
        ' reached, so Finally blocks can always call it.
        If p Is Nothing Then Return
        Try
            If Not p.HasExited Then p.Kill()
            p.WaitForExit(5000)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub SplashShowsTheProgramNameAndTheStep()
        Using splash As New SP100011
            splash.Show()
            Application.DoEvents()
            Assert.Equal("LORVAVEX", splash.lblTitle.Text)
            ' The start writes each step into lblInfo; the test checks that the label shows the
            ' text after the form handles its messages.
            splash.lblInfo.Text = "Leyendo Configuracion..."
            Application.DoEvents()
            Assert.Equal("Leyendo Configuracion...", splash.lblInfo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteChkNetStartsTheChkNetStandInAndDoesNotWait()
        Dim chkNet As Process = Nothing
        Dim satellites As Process = Nothing
        Try
            chkNet = New CLS_ChkNet().ExecuteChkNet()
            satellites = New CLS_ChkNet().ExecuteSatelliteManagmentFormWithPermissions(1)
            Assert.NotNull(chkNet)
            Assert.NotNull(satellites)
            Assert.True(IO.File.Exists(CLS_ChkNet.ProgramPath))
            Assert.Contains(CLS_ChkNet.ProgramPath, chkNet.StartInfo.FileName & " " & chkNet.StartInfo.Arguments)
            ' The satellite arguments end with "SATELITES" and the permission level given, here 1.
            Assert.EndsWith("SATELITES 1", satellites.StartInfo.Arguments)
            ' ExecuteChkNet starts the program in the current working folder.
            Assert.Equal(Environment.CurrentDirectory, chkNet.StartInfo.WorkingDirectory)
            ' The stand-in keeps its window open until it is closed: ExecuteChkNet did not wait for it.
            Thread.Sleep(1500)
            Assert.False(chkNet.HasExited)
            Assert.False(satellites.HasExited)
        Finally
            StopProcess(chkNet)
            StopProcess(satellites)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutALicenceRecordReadLicInfoFails()
        Dim license As New Classes.CLS_LIC_LOCAL With {.ConnectionString = PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK}
        ' Precondition: the System database holds no licence record, so both the configured id and
        ' any other id fail.
        Assert.Equal(0, db.Query("SELECT * FROM dbLIC_LOCAL", PROCNASA.[GLOBAL].CONFIG.SystemConnectionString).Rows.Count)
        Assert.False(license.ReadLicInfo(PROCNASA.[GLOBAL].CONFIG.LicenseObjectId))
        Assert.False(license.ReadLicInfo("LIC-0001"))
        ' An unreachable server (port 1, two-second timeout) also gives False rather than an
        ' exception.
        Assert.False(New Classes.CLS_LIC_LOCAL With {.ConnectionString = "Data Source=127.0.0.1,1;Initial Catalog=System;User ID=sa;Password=sa;Connection Timeout=2"}.ReadLicInfo("LIC-0001"))
    End Sub

    <Fact>
    Public Sub TheLicenceServerStandInRefusesTheLicence()
        Dim port As Integer = FreePort()
        Dim info As New ProcessStartInfo("dotnet", String.Format("""{0}"" {1}",
            Path.Combine(db.Root, "stubs", "LicenseServer", "bin", "Debug", "net10.0", "LicenseServerStandIn.dll"), port))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Dim server As Process = Process.Start(info)
        Try
            Dim line As String = server.StandardOutput.ReadLine()
            ' The first output line must say the server is listening before the URL is pointed at
            ' it.
            Assert.Contains("listening", line)
            Classes.CLS_LIC_LOCAL.LicenseServerUrl = "http://127.0.0.1:" & port & "/"

            Dim requiredUpdate As String = "", updates As String = "", days As Integer = 0
            ' requiredUpdate, updates and days are returned by reference; a refusal leaves
            ' requiredUpdate empty and days at 0.
            Dim resp As Integer = Classes.CLS_LIC_LOCAL.LicenciaValida(PROCNASA.[GLOBAL].CONFIG, ESTUDER.GLOBAL.gSISTEMA, 0, requiredUpdate, updates, days)
            Assert.Equal(Classes.CLS_LIC_LOCAL.Refused, resp)
            ' Whatever value Refused has, the result must differ from 0 and 4.
            Assert.False(resp = 0 Or resp = 4)
            Assert.Equal("", requiredUpdate)
            Assert.Equal(0, days)

            StopProcess(server)
            ' With the server stopped the same call gets no connection at all, which is reported
            ' as NoAnswer, not as a refusal.
            resp = Classes.CLS_LIC_LOCAL.LicenciaValida(PROCNASA.[GLOBAL].CONFIG, ESTUDER.GLOBAL.gSISTEMA, 0, requiredUpdate, updates, days)
            Assert.Equal(Classes.CLS_LIC_LOCAL.NoAnswer, resp)
        Finally
            ' Done in Finally so a failed assertion does not leave later tests pointed at a dead
            ' port; setting Nothing brings back DefaultLicenseServerUrl, as the line after the Try
            ' checks.
            Classes.CLS_LIC_LOCAL.LicenseServerUrl = Nothing
            StopProcess(server)
        End Try
        Assert.Equal(Classes.CLS_LIC_LOCAL.DefaultLicenseServerUrl, Classes.CLS_LIC_LOCAL.LicenseServerUrl)
    End Sub

    <Fact>
    Public Sub GetConfiguracionGeneralReadsTheConfigurationAndReachesTheDatabases()
        Dim config As BusinessLayer.CLS_Config99 = PROCNASA.[GLOBAL].CONFIG
        ' The working strings and the system key are cleared so GetConfiguracionGeneral must fill
        ' them again on the same CONFIG object.
        config.CONN_STRING_SIST = ""
        config.CONN_STRING_PASS = ""
        config.CONN_STRING_BOOK = ""
        config.CLAVE_SISTEMA = ""

        Assert.True(MOD_FUNCIONES.GetConfiguracionGeneral())

        Assert.Same(config, PROCNASA.[GLOBAL].CONFIG)
        Assert.Equal(config.EstuderConnectionString, config.CONN_STRING_SIST)
        Assert.Equal(config.PassConnectionString, config.CONN_STRING_PASS)
        Assert.Equal(config.SystemConnectionString, config.CONN_STRING_BOOK)
        Assert.Equal("eBOOK", config.CLAVE_SISTEMA)
        Assert.Equal("PRUEBAS", config.ProjectName)
    End Sub

    <Fact>
    Public Sub EstuderConfigurationGoesIntoCustomization()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim skin As String = DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName
        Dim saved As Object = PROCNASA.[GLOBAL].Customization
        Try
            ' The row with no USERNAME is the general configuration; the PRUEBACFG row is one
            ' user's own.
            db.Query("UPDATE dbCONFIG99 SET CULTUREFORMAT = 'es-MX', THEME = 'Office 2016 Colorful', CLIENTNAME = 'Cliente' WHERE USERNAME IS NULL")
            db.Query("INSERT INTO dbCONFIG99 (USERNAME, CULTUREFORMAT, THEME, ISTRAINING, LASTPRODUCTIONPROJECTID, OPTIONTYPE) VALUES ('PRUEBACFG', 'en-US', '', 1, 7, 3)")

            ' As the start does: the general configuration into GLOBAL.Customization.
            PROCNASA.[GLOBAL].Customization = Nothing
            ' With no argument GetConfig reads the general row, whose UserName comes back as ""
            ' rather than Nothing.
            Dim estuderConfig As MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()
            Assert.NotNull(estuderConfig)
            If PROCNASA.[GLOBAL].Customization Is Nothing Then PROCNASA.[GLOBAL].Customization = New CLS_Customization()
            ' Empty values leave the Customization's own culture and theme untouched.
            If Not String.IsNullOrEmpty(estuderConfig.CultureFormat) Then PROCNASA.[GLOBAL].Customization.CultureFormat = estuderConfig.CultureFormat
            If Not String.IsNullOrEmpty(estuderConfig.Theme) Then PROCNASA.[GLOBAL].Customization.Theme = estuderConfig.Theme
            Assert.Equal("", estuderConfig.UserName)
            Assert.Equal("Cliente", estuderConfig.ClientName)
            Assert.False(estuderConfig.IsTraining)

            ' Apply sets the thread's culture and the DevExpress default skin.
            PROCNASA.[GLOBAL].Customization.Apply()
            Assert.Equal("es-MX", Thread.CurrentThread.CurrentCulture.Name)
            Assert.Equal("Office 2016 Colorful", DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName)

            ' A user's own row; an unknown culture leaves the culture as it is.
            Dim own = New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig("PRUEBACFG")
            Assert.Equal("PRUEBACFG", own.UserName)
            Assert.Equal("en-US", own.CultureFormat)
            Assert.True(own.IsTraining)
            Assert.Equal(7, own.LastProductionProjectId)
            Assert.Equal(3, own.OptionType)
            ' A user with no row of its own gets Nothing.
            Assert.Null(New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig("NADIE"))
            Dim unknown As New CLS_Customization With {.CultureFormat = "zz-NO-EXISTE"}
            unknown.Apply()
            ' The culture set from the general row (es-MX) stays, since zz-NO-EXISTE names no
            ' known culture.
            Assert.Equal("es-MX", Thread.CurrentThread.CurrentCulture.Name)
        Finally
            ' Culture, skin, Customization and the general row are shared by every test, so all
            ' are put back whether or not the test passed.
            db.Query("UPDATE dbCONFIG99 SET CULTUREFORMAT = NULL, THEME = NULL, CLIENTNAME = NULL WHERE USERNAME IS NULL")
            db.Query("DELETE FROM dbCONFIG99 WHERE USERNAME = 'PRUEBACFG'")
            Thread.CurrentThread.CurrentCulture = culture
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = skin
            PROCNASA.[GLOBAL].Customization = saved
        End Try
    End Sub

    <Fact>
    Public Sub ActiveDirectoryLoginFindsTheUserByTheDirectoryGuid()
        Dim folder As String = Environment.CurrentDirectory
        Dim work As String = Path.Combine(db.DataFolder, "ad-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
        Dim objectGuid As Guid = Guid.NewGuid()
        Dim pass As String = PROCNASA.[GLOBAL].CONFIG.PassConnectionString
        Try
            Environment.CurrentDirectory = work
            ' With no users file in the working folder there is no current user.
            Assert.Null(BusinessLayer.CLS_ActiveDirectory.GetCurrentUser())

            ' Each line is name=guid, and the line whose name is the current OS user is the one
            ' taken; the "otro" line must be skipped.
            IO.File.WriteAllLines(Path.Combine(work, BusinessLayer.CLS_ActiveDirectory.UsersFile),
                               {"otro=" & Guid.NewGuid().ToString(), Environment.UserName & "=" & objectGuid.ToString()})
            Dim user As EntityObjects.CLS_ADUser_Info = BusinessLayer.CLS_ActiveDirectory.GetCurrentUser()
            Assert.NotNull(user)
            Assert.Equal(objectGuid, user.Guid)
            Assert.Equal(Environment.UserName, user.Name)

            ' GUIDPW links this login to the directory guid written to the users file.
            db.Query("INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW, GUIDPW) VALUES ('PRUEBAAD', 'clave', 'Usuario AD', 2, 'PAD', '" & objectGuid.ToString() & "')", pass)
            Dim usuario As Classes.CLS_USUARIO = Classes.CLS_USUARIO.GetUsuarioByActiveDirectoryGUID_(user.Guid)
            Assert.NotNull(usuario)
            Assert.Equal("PRUEBAAD", usuario.Login)
            ' The user found by guid must also pass the ordinary login and password check.
            Assert.True(Classes.CLS_USUARIO.ExistUsuario_(usuario.Login, usuario.Password))
        Finally
            Environment.CurrentDirectory = folder
            db.Query("DELETE FROM dbUSUARIOS WHERE LOGINPW = 'PRUEBAAD'", pass)
        End Try
    End Sub


    Private Shared Function NeedChangeInstance(ParamArray args As String()) As Boolean
        ' NeedChangeInstance is a private Shared method of MyApplication, reached by reflection
        ' with StartupEventArgs built from the given arguments.
        Dim method As Reflection.MethodInfo = GetType(LORVAVEX.My.MyApplication).GetMethod("NeedChangeInstance",
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim e As New ApplicationServices.StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)(args))
        Return CBool(method.Invoke(Nothing, New Object() {e}))
    End Function

    ''' <summary>A shortcut file whose first line is a script that writes its folder and arguments beside it.</summary>
    Private Shared Function ShortcutToScript(work As String, name As String) As String
        Dim script As String = Path.Combine(work, name & ".sh")
        ' The script writes its working folder and arguments to a .tmp file and then renames it to
        ' .out, so StartedWith never reads a half-written file.
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "pwd > ""$0.tmp""" & vbLf & "echo ""$@"" >> ""$0.tmp""" & vbLf & "mv ""$0.tmp"" ""$0.out""" & vbLf)
        ' chmod makes the script runnable when started directly from the path in the shortcut.
        Process.Start("chmod", "+x """ & script & """").WaitForExit()
        Dim shortcut As String = Path.Combine(work, name & ".lvx")
        ' The shortcut's first line is the script's path, the program the shortcut names.
        IO.File.WriteAllLines(shortcut, {script})
        Return shortcut
    End Function

    ''' <summary>The folder and the arguments the shortcut's script was started with.</summary>
    Private Shared Function StartedWith(shortcut As String) As String()
        Dim output As String = Path.ChangeExtension(shortcut, ".sh") & ".out"
        Dim waited As Integer = 0
        ' Polls every 100 ms for about ten seconds; if the script never ran, ReadAllLines throws
        ' because no .out file exists.
        Do Until IO.File.Exists(output) OrElse waited > 10000
            Thread.Sleep(100)
            waited += 100
        Loop
        Return IO.File.ReadAllLines(output)
    End Function

    <Fact>
    Public Sub NeedChangeInstanceFollowsTheShortcutFile()
        Dim folder As String = Environment.CurrentDirectory
        Dim work As String = Path.Combine(db.DataFolder, "acceso-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
        Try
            ' With no arguments, or only the directory login flag, there is no shortcut file to
            ' follow.
            Assert.False(NeedChangeInstance())
            Assert.False(NeedChangeInstance("[ACTIVE_DIRECTORY_LOGIN]"))

            ' The file names this same program: no restart, the working folder becomes the file's.
            Dim same As String = Path.Combine(work, "mismo.lvx")
            IO.File.WriteAllLines(same, {Application.ExecutablePath})
            Assert.False(NeedChangeInstance(same, "[ACTIVE_DIRECTORY_LOGIN]"))
            ' The working folder has moved to the shortcut file's folder.
            Assert.Equal(work, Environment.CurrentDirectory)

            ' The file names another program: it is started on the file (with the directory login flag
            ' when given), in the file's folder, and this start is to end.
            Environment.CurrentDirectory = folder
            Dim plain As String = ShortcutToScript(work, "uno")
            Assert.True(NeedChangeInstance(plain))
            ' The script's first line is its working folder and the second its arguments: the
            ' shortcut path alone.
            Assert.Equal({work, plain}, StartedWith(plain))
            Dim withLogin As String = ShortcutToScript(work, "dos")
            Assert.True(NeedChangeInstance(withLogin, "[ACTIVE_DIRECTORY_LOGIN]"))
            ' The directory login flag follows the shortcut path.
            Assert.Equal({work, withLogin & " [ACTIVE_DIRECTORY_LOGIN]"}, StartedWith(withLogin))
            ' Starting another program leaves this process's working folder where it was.
            Assert.Equal(folder, Environment.CurrentDirectory)
        Finally
            Environment.CurrentDirectory = folder
        End Try
    End Sub

    <Fact>
    Public Sub TheProgramWithNoProjectNameStartsChkNetAndEnds()
        Dim work As String = Path.Combine(db.DataFolder, "sinproyecto-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
        ' A separate folder keeps this configuration, with an empty project name, apart from the
        ' fixture's saved one.
        Dim config As New BusinessLayer.CLS_Config99("Lorvavex", work)
        config.Server = PROCNASA.[GLOBAL].CONFIG.Server
        config.DbEstuder = "Estuder"
        config.DbPass = "Pass"
        config.DbSystem = "System"
        config.UserId = "sa"
        config.Password = "sa"
        config.ProjectName = ""
        config.Save()

        ' LORVAVEX.exe sits beside the assembly that holds CLS_ChkNet.
        Dim program As String = Path.Combine(Path.GetDirectoryName(GetType(CLS_ChkNet).Assembly.Location), "LORVAVEX.exe")
        ' Runs in the new folder so the program reads the configuration saved there.
        Dim info As New ProcessStartInfo("mono", """" & program & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = work}
        Dim lorvavex As Process = Process.Start(info)
        Dim chkNet As Process = Nothing
        Try
            ' CHK_NET inherits the program's standard output and says who it is there.
            Dim line As String = lorvavex.StandardOutput.ReadLine()
            Assert.StartsWith("CHK_NET stand-in: pid=", line)
            ' The pid is the text between "=" and the next space: "pid=1234 …" gives 1234.
            chkNet = Process.GetProcessById(CInt(line.Split("="c)(1).Split(" "c)(0)))
            ' The program must end within 30 seconds without waiting for CHK_NET, which keeps
            ' running and is stopped in Finally.
            Assert.True(lorvavex.WaitForExit(30000))
        Finally
            StopProcess(chkNet)
            StopProcess(lorvavex)
        End Try
    End Sub
End Class
