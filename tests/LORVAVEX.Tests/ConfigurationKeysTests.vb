Imports System.Diagnostics
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.ABCP.Forms
Imports LORVAVEX.MINETRA.WinForms.Estuder.Forms
Imports LORVAVEX.PROCNASA.Classes

''' <summary>
''' The main window's keys F5 (general configuration), F8 (users), F11 (backup), F1 (documentation), Alt+A
''' (schedule) and its training area, each through the window's own
''' entry. The windows and message boxes they open are answered and closed from a timer.
''' </summary>
<Collection("SqlServer")>
Public Class ConfigurationKeysTests
    ''' <summary>
    ''' Fixture shared with the other classes of the "SqlServer" collection. It runs cleanup and
    ''' check queries here.
    ''' </summary>
    Private ReadOnly db As SqlServerFixture

    Public Sub New(fixture As SqlServerFixture)
        ' xUnit builds a new instance for each test, so the global CONFIG is handed to the fixture
        ' again before any test reads its connection strings.
        db = fixture
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
    End Sub

    ''' <summary>
    ''' Runs action under a <see cref="ModalAnswerer"/>: each message box is closed, its text kept in the list
    ''' returned; every other modal window is handed to answer (from the window's own message loop) on every
    ''' tick while it is open, and closed when answer returns False (all of them, without answer).
    ''' </summary>
    Private Shared Function WithModals(action As Action, Optional answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        ' Message boxes and, when answer is Nothing, every form get False and are closed. Any
        ' other form goes to answer, whose True leaves it open for the next tick.
        Using answers As New ModalAnswerer(Function(f) answer IsNot Nothing AndAlso Not ModalAnswerer.IsMessageBox(f) AndAlso answer(f))
            action()
            ' Messages is read inside the Using, before the answerer is disposed.
            Return answers.Messages
        End Using
    End Function

    ''' <summary>
    ''' Runs work on the window (work may open message boxes, answered meanwhile), then closes the window
    ''' if work left it open.
    ''' </summary>
    Private Shared Function Finish(f As Form, work As Action) As Boolean
        ' Work may press buttons that show message boxes. Those are answered meanwhile, so this
        ' call returns once work's steps are done.
        work()
        ' Work may already have closed or disposed the form, so it is closed only when still open
        ' and shown.
        If Not f.IsDisposed AndAlso f.Visible Then f.Close()
        ' True keeps the answerer from closing the form again: it is either already closed or
        ' closed just above.
        Return True
    End Function

    ''' <summary>The main window opened for the built-in user LORVAVEX (level 1), as the start does.</summary>
    Private Function OpenWindow() As xESM100010
        ' Zeroes SESIONESPW so the user opens the window signed in afresh whatever earlier tests
        ' did.
        db.Query("UPDATE dbUSUARIOS SET SESIONESPW = 0 WHERE LOGINPW = 'LORVAVEX'", PROCNASA.[GLOBAL].CONFIG.PassConnectionString)
        PROCNASA.[GLOBAL].gUsuario = CLS_USUARIO.GetUsuarioByLogin_("LORVAVEX")
        Dim window As New xESM100010
        ' Shown under WithModals so that any message box shown during the opening is closed rather
        ' than stopping the test.
        WithModals(Sub()
                       window.Show()
                       Application.DoEvents()
                   End Sub)
        Return window
    End Function

    Private Shared Sub CloseWindow(window As xESM100010)
        ' Set before Close so that the window's exit goes through. Message boxes on the way are
        ' closed by WithModals.
        window.ForceExitForm = True
        WithModals(AddressOf window.Close)
        window.Dispose()
    End Sub

    ''' <summary>The window's KeyDown handler, as for a key pressed with no child window active.</summary>
    Private Shared Sub Press(window As xESM100010, key As Keys)
        ' The private handler is called through reflection with the window as sender, so the key
        ' reaches it without focus or a real keystroke.
        GetType(xESM100010).GetMethod("xESM100010_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, {window, New KeyEventArgs(key)})
    End Sub

    <Fact>
    Public Sub F5StoresTheClientNameAndCultureReadAtTheNextLoad()
        Dim window As xESM100010 = OpenWindow()
        Try
            Dim saved As List(Of String) = WithModals(Sub() Press(window, Keys.F5),
                Function(f)
                    Dim form As xGeneralConfiguration = TryCast(f, xGeneralConfiguration)
                    ' The single-line If makes both the Close and the Return part of the Then, so
                    ' any other form is closed and the code below runs only for the configuration
                    ' form.
                    If form Is Nothing Then f.Close() : Return True
                    form.ClientNameTextBox.Text = "Cliente de F5"
                    form.CultureComboBox.Text = "es-MX"
                    Return Finish(form, AddressOf form.SaveButton.PerformClick)
                End Function)
            ' Exactly one message box, the confirmation, and no error along the way.
            Assert.Equal({"La configuración se guardó. Se aplicará la próxima vez que inicie el sistema."}, saved)

            ' What the start reads, and what the window shows the next time it opens.
            Dim general = New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()
            Assert.Equal("Cliente de F5", general.ClientName)
            Assert.Equal("es-MX", general.CultureFormat)
            Dim shown As String = ""
            WithModals(Sub() Press(window, Keys.F5),
                Function(f)
                    Dim form As xGeneralConfiguration = TryCast(f, xGeneralConfiguration)
                    ' The form is closed without saving. Only what it loaded is kept for the
                    ' assertion.
                    If form IsNot Nothing Then shown = form.ClientNameTextBox.Text & "|" & form.CultureComboBox.Text
                    f.Close()
                    Return True
                End Function)
            Assert.Equal("Cliente de F5|es-MX", shown)

            ' The user's own culture goes into the user's row; the general row keeps its own.
            WithModals(Sub() Press(window, Keys.F5),
                Function(f)
                    Dim form As xGeneralConfiguration = TryCast(f, xGeneralConfiguration)
                    If form Is Nothing Then f.Close() : Return True
                    ' With the user box checked, the culture is saved for LORVAVEX instead of the
                    ' general row.
                    form.UserCheckBox.Checked = True
                    form.CultureComboBox.Text = "en-US"
                    Return Finish(form, AddressOf form.SaveButton.PerformClick)
                End Function)
            Assert.Equal("en-US", New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig("LORVAVEX").CultureFormat)
            ' The general row still shows es-MX, so the save above did not touch it.
            Assert.Equal("es-MX", New MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig().CultureFormat)
        Finally
            CloseWindow(window)
            ' Clears the general row's columns and removes the user's row, so later tests see
            ' neither value.
            db.Query("UPDATE dbCONFIG99 SET CULTUREFORMAT = NULL, THEME = NULL, CLIENTNAME = NULL WHERE USERNAME IS NULL")
            db.Query("DELETE FROM dbCONFIG99 WHERE USERNAME = 'LORVAVEX'")
        End Try
    End Sub

    <Fact>
    Public Sub F8AddsAUserWhoCanLogInAndDisablesIt()
        Dim pass As String = PROCNASA.[GLOBAL].CONFIG.PassConnectionString
        Dim window As xESM100010 = OpenWindow()
        ' Set inside the work, between the two saves, while the user is still enabled.
        Dim canLogIn As Boolean
        Try
            Dim messages As List(Of String) = WithModals(Sub() Press(window, Keys.F8),
                Function(f)
                    Dim form As xUsers = TryCast(f, xUsers)
                    If form Is Nothing Then f.Close() : Return True
                    form.NewButton.PerformClick()
                    form.LoginTextBox.Text = "PRUEBAF8"
                    form.PasswordTextBox.Text = "clave8"
                    form.NameTextBox.Text = "Usuario de F8"
                    form.InitialsTextBox.Text = "PF8"
                    form.LevelNumericUpDown.Value = 2
                    form.PositionNumericUpDown.Value = 3
                    form.GroupNumericUpDown.Value = 4
                    ' The work runs in order: save the new user, try its login, disable it, save
                    ' again and close.
                    Return Finish(form, Sub()
                                            form.SaveButton.PerformClick()
                                            canLogIn = CLS_USUARIO.ExistUsuario_("PRUEBAF8", "clave8")
                                            ' The user added is the one shown: disabled from there.
                                            form.DisabledCheckBox.Checked = True
                                            form.SaveButton.PerformClick()
                                            form.Close()
                                        End Sub)
                End Function)
            ' Neither save shows a message box.
            Assert.Empty(messages)
            Assert.True(canLogIn)
            Dim user As CLS_USUARIO = CLS_USUARIO.GetUsuarioByLogin_("PRUEBAF8")
            ' Level, position and group are read back from the stored user: 2, 3 and 4.
            Assert.Equal({2, 3, 4}, {user.Nivel, user.PositionCode, user.GroupCode})
            Assert.Equal("PF8", user.Iniciales)
            ' After the second save the same login and password no longer pass ExistUsuario_.
            Assert.False(CLS_USUARIO.ExistUsuario_("PRUEBAF8", "clave8"))
        Finally
            CloseWindow(window)
            ' Runs even when an assertion fails, so a later run can add PRUEBAF8 again.
            db.Query("DELETE FROM dbUSUARIOS WHERE LOGINPW = 'PRUEBAF8'", pass)
        End Try
    End Sub

    <Fact>
    Public Sub F8SavesThePositionAndGroupTypedForTheFirstUserAfterItOpens()
        Dim window As xESM100010 = OpenWindow()
        Try
            WithModals(Sub() Press(window, Keys.F8),
                Function(f)
                    Dim form As xUsers = TryCast(f, xUsers)
                    If form Is Nothing Then f.Close() : Return True
                    ' New is not pressed, so the fields typed belong to the first user as the form
                    ' opens.
                    form.LoginTextBox.Text = "PRUEBAPUESTO"
                    form.InitialsTextBox.Text = "PP"
                    ' Typed into the boxes' text, as the keys do.
                    form.PositionNumericUpDown.Controls.OfType(Of TextBox).Single().Text = "3"
                    form.GroupNumericUpDown.Controls.OfType(Of TextBox).Single().Text = "5"
                    Return Finish(form, AddressOf form.SaveButton.PerformClick)
                End Function)
            Dim user As CLS_USUARIO = CLS_USUARIO.GetUsuarioByLogin_("PRUEBAPUESTO")
            Assert.Equal({3, 5}, {user.PositionCode, user.GroupCode})
        Finally
            CloseWindow(window)
            db.Query("DELETE FROM dbUSUARIOS WHERE LOGINPW = 'PRUEBAPUESTO'", PROCNASA.[GLOBAL].CONFIG.PassConnectionString)
        End Try
    End Sub

    <Fact>
    Public Sub F8RefusesALoginThatExists()
        Dim window As xESM100010 = OpenWindow()
        Try
            Dim messages As List(Of String) = WithModals(Sub() Press(window, Keys.F8),
                Function(f)
                    Dim form As xUsers = TryCast(f, xUsers)
                    If form Is Nothing Then f.Close() : Return True
                    form.NewButton.PerformClick()
                    ' Typed in lower case, yet refused against the existing LORVAVEX, so the
                    ' comparison does not depend on case. The message repeats the login as typed.
                    form.LoginTextBox.Text = "lorvavex"
                    form.InitialsTextBox.Text = "OTRO"
                    Return Finish(form, Sub()
                                            form.SaveButton.PerformClick()
                                            form.Close()
                                        End Sub)
                End Function)
            Assert.Equal({"Ya existe un usuario con el login lorvavex."}, messages)
            ' Nothing was stored with the initials OTRO.
            Assert.Equal(0, db.Query("SELECT * FROM dbUSUARIOS WHERE INICPW = 'OTRO'", PROCNASA.[GLOBAL].CONFIG.PassConnectionString).Rows.Count)
        Finally
            CloseWindow(window)
        End Try
    End Sub

    <Fact>
    Public Sub OnlyLevelOneUsersReachF5F8AndF11()
        Dim window As xESM100010 = OpenWindow()
        ' This is the same object as gUsuario, so changing Nivel takes effect in the open window
        ' without reopening it.
        Dim user As CLS_USUARIO = PROCNASA.[GLOBAL].gUsuario
        Try
            Dim opened As New List(Of String)
            user.Nivel = 2
            WithModals(Sub()
                           Press(window, Keys.F5)
                           Press(window, Keys.F8)
                           Press(window, Keys.F11)
                       End Sub,
                       Function(f)
                           opened.Add(f.Name)
                           f.Close()
                           Return True
                       End Function)
            ' With level 2 the three keys opened no form.
            Assert.Empty(opened)

            user.Nivel = 1
            WithModals(Sub()
                           Press(window, Keys.F5)
                           Press(window, Keys.F8)
                           Press(window, Keys.F11)
                       End Sub,
                       Function(f)
                           opened.Add(f.Name)
                           f.Close()
                           Return True
                       End Function)
            ' With level 1 each key opens its form, in the order pressed.
            Assert.Equal({"xGeneralConfiguration", "xUsers", "xBackupProject"}, opened)
        Finally
            ' gUsuario is restored to level 1 even when an assertion failed.
            user.Nivel = 1
            CloseWindow(window)
        End Try
    End Sub

    ''' <summary>The entries of a zip file (stored or deflated), by name.</summary>
    Private Shared Function ZipEntries(file As String) As Dictionary(Of String, Byte())
        Dim data As Byte() = IO.File.ReadAllBytes(file)
        Dim entries As New Dictionary(Of String, Byte())
        Dim pos As Integer = 0
        ' Walks the zip's local file headers from the start, stopping when fewer than 30 header
        ' bytes remain or the signature no longer matches.
        While pos + 30 <= data.Length AndAlso BitConverter.ToUInt32(data, pos) = &H4034B50UI
            ' Offset 18 holds the compressed size, 26 the name length and 28 the extra-field
            ' length. The data starts after the 30-byte header, the name and the extra field.
            Dim size As Integer = BitConverter.ToInt32(data, pos + 18)
            Dim nameLength As Integer = BitConverter.ToUInt16(data, pos + 26)
            Dim start As Integer = pos + 30 + nameLength + BitConverter.ToUInt16(data, pos + 28)
            Using raw As New MemoryStream(data, start, size), output As New MemoryStream
                ' Compression method 8 is deflate, so the data is inflated. Any other method is
                ' copied as stored.
                If BitConverter.ToUInt16(data, pos + 8) = 8 Then
                    Using inflate As New DeflateStream(raw, CompressionMode.Decompress)
                        inflate.CopyTo(output)
                    End Using
                Else
                    raw.CopyTo(output)
                End If
                ' The name is read as UTF-8 from just after the header. A repeated name keeps the
                ' later entry.
                entries(Text.Encoding.UTF8.GetString(data, pos + 30, nameLength)) = output.ToArray
            End Using
            ' Moves to the next header, which follows this entry's compressed data.
            pos = start + size
        End While
        Return entries
    End Function

    <Fact>
    Public Sub F11WritesABackupFileHoldingTheProjectsDatabases()
        ' A unique name in the fixture's data folder, already holding text, so the archive must
        ' replace an existing file.
        Dim file As String = Path.Combine(db.DataFolder, "respaldo-" & Guid.NewGuid().ToString("N") & ".bak")
        IO.File.WriteAllText(file, "un respaldo anterior")
        Dim window As xESM100010 = OpenWindow()
        Try
            Dim messages As List(Of String) = WithModals(Sub() Press(window, Keys.F11),
                Function(f)
                    Dim form As xBackupProject = TryCast(f, xBackupProject)
                    If form Is Nothing Then f.Close() : Return True
                    form.FileTextBox.Text = file
                    Return Finish(form, AddressOf form.BackupButton.PerformClick)
                End Function)
            ' One confirmation, naming the file that was written.
            Assert.Equal({$"El respaldo del proyecto quedó en {file}."}, messages)
        Finally
            CloseWindow(window)
        End Try

        ' One set per database, each a copy of its SQLite file with its tables; the earlier file was replaced.
        Dim entries As Dictionary(Of String, Byte()) = ZipEntries(file)
        ' Exactly the three database files, compared in name order.
        Assert.Equal({"Estuder.db", "Pass.db", "System.db"}, entries.Keys.OrderBy(Function(k) k).ToArray)
        For Each table As String In {"Estuder.db|dbCONFIG99", "Pass.db|dbUSUARIOS", "System.db|dbLIC_LOCAL"}
            Dim content As String = Text.Encoding.ASCII.GetString(entries(table.Split("|"c)(0)))
            ' Each entry starts with the SQLite header and holds the CREATE TABLE of a table known
            ' to its database.
            Assert.StartsWith("SQLite format 3", content)
            Assert.Contains("CREATE TABLE """ & table.Split("|"c)(1) & """", content)
        Next
    End Sub

    <Fact>
    Public Sub F1HandsTheDocumentationAddressToTheViewer()
        Dim window As xESM100010 = OpenWindow()
        Dim url As String = Nothing
        Try
            WithModals(Sub() Press(window, Keys.F1),
                Function(f)
                    Dim viewer As xVideos = TryCast(f, xVideos)
                    ' Only the viewer's address box is read. Any form is then closed without
                    ' further action.
                    If viewer IsNot Nothing Then url = viewer.UrlTextBox.Text
                    f.Close()
                    Return True
                End Function)
        Finally
            CloseWindow(window)
        End Try
        Assert.Equal("http://127.0.0.1/Documentacion/FindDocumentation.aspx?MN=LORVAVEX&FN=xESM100010", url)
        ' The same address must come from the DocumentationUrl setting formatted with LORVAVEX and
        ' the window's form name.
        Assert.Equal(String.Format(LORVAVEX.My.MySettings.Default.DocumentationUrl, "LORVAVEX", "xESM100010"), url)
    End Sub

    <Fact>
    Public Sub AltAStoresAScheduleEntry()
        Dim window As xESM100010 = OpenWindow()
        ' -1 until the schedule form reports how many rows its grid shows after adding.
        Dim rows As Integer = -1
        Try
            WithModals(Sub() Press(window, Keys.Alt Or Keys.A),
                Function(f)
                    Dim form As xSchedule = TryCast(f, xSchedule)
                    If form Is Nothing Then f.Close() : Return True
                    form.EntryDateTimePicker.Value = New Date(2030, 1, 2, 9, 30, 0)
                    form.SubjectTextBox.Text = "Junta de cierre"
                    Return Finish(form, Sub()
                                            form.AddButton.PerformClick()
                                            rows = form.EntriesDataGridView.Rows.Count
                                            form.Close()
                                        End Sub)
                End Function)
            Dim entries As DataTable = db.Query("SELECT USUARIO, FECHA, ASUNTO FROM dbAGENDA")
            ' One stored entry, and the grid also showed one row.
            Assert.Equal(1, entries.Rows.Count)
            Assert.Equal(1, rows)
            Assert.Equal("LORVAVEX", entries.Rows(0)("USUARIO"))
            Assert.Equal(New Date(2030, 1, 2, 9, 30, 0), CDate(entries.Rows(0)("FECHA")))
            Assert.Equal("Junta de cierre", entries.Rows(0)("ASUNTO"))
        Finally
            CloseWindow(window)
            ' Empties dbAGENDA so each run of the test finds only its own entry.
            db.Query("DELETE FROM dbAGENDA")
        End Try
    End Sub

    <Fact>
    Public Sub TheTrainingAreaShowsTheLicenceServicesRefusal()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        ' Port 0 lets the system pick a free port. The listener is stopped so the licence service
        ' started below can use it.
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' Starts the licence service built under db.Root through dotnet, with the port as its
        ' argument.
        Dim info As New ProcessStartInfo("dotnet", String.Format("""{0}"" {1}",
            Path.Combine(db.Root, "stubs", "LicenseServer", "bin", "Debug", "net10.0", "LicenseServerStandIn.dll"), port)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim server As Process = Process.Start(info)
        Dim window As xESM100010 = Nothing
        Try
            ' Waits for the service to report it is listening before the application is pointed at
            ' it.
            Assert.Contains("listening", server.StandardOutput.ReadLine())
            ' LicenseServerUrl is shared, so it is reset in Finally for the other tests.
            LORVAVEX.PROCNASA.Classes.CLS_LIC_LOCAL.LicenseServerUrl = "http://127.0.0.1:" & port & "/"
            window = OpenWindow()
            Dim opened As New List(Of String)
            ' The training button is clicked as a user would. Message boxes are recorded, and any
            ' other form goes to the function below.
            Dim messages As List(Of String) = WithModals(AddressOf window.XtraMinetraToolBar1.TrainingToolStripButton.PerformClick,
                Function(f)
                    Dim training As ESTUDER.xESC240010 = TryCast(f, ESTUDER.xESC240010)
                    ' Not started yet: left open, handed over again on the next tick.
                    If training IsNot Nothing AndAlso Not training.bStart Then Return True
                    opened.Add(f.Name)
                    f.Close()
                    Return True
                End Function)
            Assert.Contains("xESC240010", opened)
            ' The first message box carries the service's refusal with its status.
            Assert.Equal("El servicio de licencias rechazó la solicitud GetTrainingSatellites: 403 REFUSED", messages(0))

            ' Without a licence from the service, none is stored.
            Dim project As New MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            ' Saving with a licence whose DataSet is empty throws InvalidOperationException, and
            ' dbLIC_LOCAL stays empty.
            Assert.Throws(Of InvalidOperationException)(Sub() project.SaveLicenseToLocalServer(New MINETRA.CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo,
                New MINETRA.CoreFoundation.Chk_Net.EntityObjects.CLS_LicenseInfo With {.Data = New DataSet}))
            Assert.Equal(0, db.Query("SELECT * FROM dbLIC_LOCAL", PROCNASA.[GLOBAL].CONFIG.SystemConnectionString).Rows.Count)
        Finally
            If window IsNot Nothing Then CloseWindow(window)
            LORVAVEX.PROCNASA.Classes.CLS_LIC_LOCAL.LicenseServerUrl = Nothing
            ' The service is killed only if still running, and the test then waits up to 5000 ms
            ' for it to end.
            If Not server.HasExited Then server.Kill()
            server.WaitForExit(5000)
        End Try
    End Sub
End Class
