Imports System.Drawing
Imports System.Reflection
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.WinForms.ABCP.Forms

''' <summary>
''' The main window xESM100010 opens for a user behind the licence, set up as the start does:
''' the permitted menu tree with its icons, the ribbon, the shortcuts, the alerts, the satellite and
''' product checks, the duplicate-session warning, the project permission and the login dialog.
''' </summary>
<Collection("SqlServer")>
Public Class MainWindowTests
    Private ReadOnly db As SqlServerFixture

    Public Sub New(fixture As SqlServerFixture)
        ' xUnit builds a new instance for each test, so the global CONFIG is pointed at the
        ' fixture's databases again before each test's MainWindowData writes through it.
        db = fixture
        SqlServerFixture.UseConfig([GLOBAL].CONFIG)
    End Sub

    ''' <summary>
    ''' Entries the application menu shows after the permitted items in every expected tree; the
    ''' two-space indent matches the nesting that MenuTree writes, and each test concatenates these
    ''' after its own items.
    ''' </summary>
    Private Shared ReadOnly FixedEntries As String() = {"&W. Miscelaneos", "  &A. Cambiar Contraseña", "  &B. Acerca de este programa", "  C. Bitácora", "&Z. Salir"}

    ''' <summary>
    ''' Finds the ribbon button whose Tag is the given menu item ID; the IsNotNothing and IsNumeric
    ''' checks skip buttons without a numeric Tag before CInt could throw, and First fails the test
    ''' when no button matches.
    ''' </summary>
    Private Shared Function Button(w As xESM100010, id As Integer) As BarButtonItem
        Return w.RibbonControl.Items.OfType(Of BarButtonItem).First(Function(b) b.Tag IsNot Nothing AndAlso IsNumeric(b.Tag) AndAlso CInt(b.Tag) = id)
    End Function

    ''' <summary>
    ''' Writes a licence row through parameters into the system database; MainWindowData.Dispose
    ''' deletes every dbSATELITES row, so these rows do not outlive the test.
    ''' </summary>
    Private Sub Satellite(code As String, version As String, expiration As Date)
        PROCNASA.DataAccess.CLS_QUERY.Execute_("INSERT INTO dbSATELITES (PROGRAMCODE, VERSION, EXPIRATIONDATE, SERIALKEY, LICENSEENABLED) VALUES (@Codigo, @Version, @Fecha, '', 0)",
                                               [GLOBAL].CONFIG.SystemConnectionString, PROCNASA.DataAccess.CLS_QUERY.Param_("@Codigo", code),
                                               PROCNASA.DataAccess.CLS_QUERY.Param_("@Version", version), PROCNASA.DataAccess.CLS_QUERY.Param_("@Fecha", expiration))
    End Sub

    ''' <summary>The CHK_NET stand-ins running with these arguments.</summary>
    Private Shared Function ChkNetRunning(arguments As String) As List(Of Integer)
        ' pgrep -f matches the pattern against each process's full command line and prints one
        ' process ID per line.
        Dim info As New ProcessStartInfo("pgrep", $"-f ""CHK_NET.exe {arguments}""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd
            p.WaitForExit()
            ' RemoveEmptyEntries drops the trailing newline's empty piece, so no match gives an
            ' empty list rather than a CInt failure.
            Return output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) CInt(s.Trim)).ToList
        End Using
    End Function

    <Fact>
    Public Sub TheWindowOpensWithExactlyThePermittedMenuTreeAndItsIcons()
        ' Using disposes in reverse order: answers first (rethrowing any error raised while
        ' answering a dialog), then data, which still removes its rows.
        Using data As New MainWindowData(db, "41"), answers As New ModalAnswerer
            Dim w As xESM100010 = MainWindowData.Open()
            ' The window is closed in Finally, before answers stops, so a failed assertion leaves
            ' no window open.
            Try
                ' Ventas and Facturas by the user's own permission, Compras and Pedidos by its position,
                ' Reportes by its group; Clientes is denied.
                Assert.Equal({"&A. Ventas", "  &A. Facturas", "&B. Compras", "  &A. Pedidos", "&C. Reportes"}.Concat(FixedEntries), MainWindowData.MenuTree(w))
                ' Png fills all of the 32x32 icon with one colour, so any pixel, here (8,8), shows
                ' whether Facturas got its red icon.
                Dim icon As New Bitmap(w.LargeImage.Images(Button(w, data.Facturas).LargeImageIndex))
                Assert.Equal(Color.Red.ToArgb, icon.GetPixel(8, 8).ToArgb)
                ' Pedidos's file row was written with DBNull as its icon, so this pins the index
                ' the window gives an item in that case.
                Assert.Equal(29, Button(w, data.Pedidos).LargeImageIndex)
                Assert.Equal("LORVAVEX", w.Text)
                ' The caption joins the login and NOMBREPW, which MainWindowData writes as
                ' "Usuario " plus the code.
                Assert.Equal($"{data.Login} - Usuario 41", w.blblUsuario.Caption)
                ' The status bar's items are the ribbon's again once the menu is built.
                Assert.Contains(w.blblUsuario, w.RibbonControl.Items)
                ' BitacoraOf counts log rows for gUsuario.ID with that text; exactly 1 means this
                ' open logged the entry once.
                Assert.Equal(1, data.BitacoraOf("ENTRA AL SISTEMA"))
                ' Seen is empty only if no modal window appeared at all while the window opened.
                Assert.Empty(answers.Seen)
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheRibbonShowsThePermittedButtonsAndHidesEmptyGroupsAndPages()
        Using data As New MainWindowData(db, "42"), answers As New ModalAnswerer
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                Dim layout As New List(Of String)
                For Each page As RibbonPage In w.RibbonControl.Pages
                    layout.Add($"{page.Text}{If(page.Visible, "", " (oculta)")}")
                    For Each grp As RibbonPageGroup In page.Groups
                        layout.Add($"  {grp.Text}{If(grp.Visible, "", " (oculto)")}: " & String.Join(", ", grp.ItemLinks.Cast(Of BarItemLink).Select(Function(l) l.Item.Caption)))
                    Next
                Next
                ' Ventas lists only Facturas although Clientes was also configured in it, because
                ' Clientes is denied; a hidden group still gets a line, with nothing after its
                ' colon.
                Assert.Equal({"Inicio", "  Ventas: &A. Facturas", "  Catálogos (oculto): ", "Vacía (oculta)", "  Grupo (oculto): ", "Compras", "  Pedidos: &A. Pedidos"}, layout)
                ' The ribbon shows the menu's own button, with the item's description as its tip.
                Dim facturas As BarItemLink = w.RibbonControl.Pages(0).Groups(0).ItemLinks(0)
                ' Same, not Equal: the ribbon link holds the very BarButtonItem the menu built for
                ' that item ID.
                Assert.Same(Button(w, data.Facturas), facturas.Item)
                Assert.Contains("Descripción de Facturas", facturas.Item.SuperTip.GetText())
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheUserSeesItsOwnShortcutsWithTheOptionsIcon()
        Using data As New MainWindowData(db, "43"), answers As New ModalAnswerer
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                Dim links = w.UserShortcutNavBarGroup.ItemLinks.Cast(Of DevExpress.XtraNavBar.NavBarItemLink).ToList
                ' Only "Mis facturas" is expected, because the other shortcut row belongs to
                ' "OTRO43".
                Assert.Equal({"Mis facturas"}, links.Select(Function(l) l.Item.Caption))
                ' The link's Tag carries the shortcut object; its IDFILE points at Facturas, whose
                ' red icon the shortcut shows.
                Dim shortcut As Classes.CLS_AccesoDirecto = CType(links(0).Item.Tag, Classes.CLS_AccesoDirecto)
                Assert.Equal(data.Facturas, shortcut.IDFILE)
                Assert.Equal(Color.Red.ToArgb, New Bitmap(links(0).Item.SmallImage).GetPixel(8, 8).ToArgb)
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PendingAlertsShowInTheStatusBarAndTheListAttendsThem()
        Using data As New MainWindowData(db, "44"), answers As New ModalAnswerer
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                ' The alert row is dated yesterday (getdate() - 1), so it is pending when the
                ' window opens.
                Assert.Equal(BarItemVisibility.Always, w.AlertBarStaticItem.Visibility)
                Assert.False(w.CtrL_Alertas1.Visible)

                w.AlertBarStaticItem.PerformClick()
                ' Pump lets the messages queued by the click run before the state is checked.
                MainWindowData.Pump()
                Assert.True(w.CtrL_Alertas1.Visible)
                Assert.Equal(BarItemVisibility.Never, w.AlertBarStaticItem.Visibility)
                Assert.Contains("Revisar el cierre 44", w.CtrL_Alertas1.AlertasListBox.Items(0).ToString)

                w.CtrL_Alertas1.AtendidaButton.PerformClick()
                MainWindowData.Pump()
                ' Attending the alert is expected to set ESTATUS to "A" in the row MainWindowData
                ' created.
                Assert.Equal("A", db.Query($"SELECT ESTATUS FROM dbALERTAS_CONF WHERE INICPW = '{data.Iniciales}'", [GLOBAL].CONFIG.SystemConnectionString).Rows(0)(0).ToString)
                Assert.False(w.CtrL_Alertas1.Visible)
                Assert.Equal(BarItemVisibility.Never, w.AlertBarStaticItem.Visibility)
                Assert.Empty(answers.Seen)
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AnExpiredSatelliteHasItsMenusDisabledAndTheLicenceAlertsAreShown()
        ' Declared outside Using so the Finally below can kill any process the click started.
        Dim started As New List(Of Integer)
        Using data As New MainWindowData(db, "45"), answers As New ModalAnswerer
            ' COMPRAS expired, VENTAS about to expire, NOMINA recently expired; the extra minutes
            ' keep each date off an exact whole-day boundary, so the day counts in the expected
            ' texts hold while the test runs.
            Satellite("COMPRAS", "1.0", Now.AddDays(-20))
            Satellite("VENTAS", "1.0", Now.AddDays(4).AddMinutes(5))
            Satellite("NOMINA", "1.0", Now.AddDays(-3).AddMinutes(-5))
            ' A snapshot taken before the click, so only CHK_NET processes started by this test
            ' are counted and killed.
            Dim before As List(Of Integer) = ChkNetRunning("SATELITES 0")
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                ' Seen holds "caption: message" once per window, so this is the only modal window
                ' that appeared.
                Assert.Equal({"Licenciamiento: COMPRAS ha terminado su versión de evaluación. Favor de obtener una licencia válida."}, answers.Seen)
                ' Compras and Pedidos carry the program "COMPRAS" in MainWindowData.Item, so they
                ' are the items switched off; VENTAS is still within its date.
                Assert.Equal({"&A. Ventas", "  &A. Facturas", "&B. Compras (off)", "  &A. Pedidos (off)", "&C. Reportes"}.Concat(FixedEntries), MainWindowData.MenuTree(w))
                Dim alerts As List(Of String) = w.MainAlertControl.AlertFormList.Select(Function(a) a.Info.Text).ToList
                Assert.Contains("A VENTAS le quedan 4 días para que la versión de prueba expire, Para mas información haga click aqui.", alerts)
                Assert.Contains("NOMINA ha terminado su versión de evaluación, en 8 días se desactivará el sistema, favor de obtener una licencia valida.", alerts)

                ' A click on a licence alert opens the satellite management of CHK_NET (0: the user may only look).
                Dim alert As DevExpress.XtraBars.Alerter.AlertForm = w.MainAlertControl.AlertFormList(0)
                ' OnClick is protected, so it is invoked through reflection to raise the alert's
                ' Click as a user's click would.
                GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(alert, {EventArgs.Empty})
                ' Polls up to 50 times, pumping about 20 ms plus the pgrep time each round, until
                ' a new matching process shows up.
                For i As Integer = 1 To 50
                    MainWindowData.Pump(1)
                    started = ChkNetRunning("SATELITES 0").Except(before).ToList
                    If started.Count > 0 Then Exit For
                Next
                Assert.Single(started)
                Assert.True(alert.IsDisposed OrElse Not alert.Visible)
            Finally
                MainWindowData.Close(w)
                For Each id As Integer In started
                    Process.GetProcessById(id).Kill()
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AnOutdatedProductOpensTheProductsDialogAndIsLockedWhenNotUpdated()
        Dim products As Integer = 0
        ' Counts and cancels each products dialog and returns True so the answerer leaves it
        ' alone; it returns False for any other form, which the answerer then closes.
        Dim answer As Func(Of Form, Boolean) = Function(f)
                                                   Dim dialog As XtraFormProducts = TryCast(f, XtraFormProducts)
                                                   If dialog Is Nothing Then Return False
                                                   products += 1
                                                   dialog.CancelSimpleButton.PerformClick()
                                                   Return True
                                               End Function
        Using data As New MainWindowData(db, "46"), answers As New ModalAnswerer(answer)
            ' ALMACEN, installed but not in the catalogue, has nothing to compare with.
            Satellite("ALMACEN", "1.0", Now.AddYears(1))
            ' Valid for a year, so only the version check can affect VENTAS.
            Satellite("VENTAS", "1.0", Now.AddYears(1))
            ' The installed program (its assembly version 1.0.0.0) is older than the catalogue's 9.0.
            db.Query("INSERT INTO dbPRODUCTOS (NAME, EXEFILE, VERSION, ICON, URL, TIPOINSTALACION, PRODUCTOSPORBLOQUEAR, URLBOLETIN) VALUES ('VENTAS', 'LORVAVEX.exe', '9.0', '', '', 1, '', '')",
                     [GLOBAL].CONFIG.SystemConnectionString)
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                ' The products dialog opened exactly once.
                Assert.Equal(1, products)
                Assert.Contains("La versión de VENTAS esta desactualizada, nueva versión 9.0 versión actual 1.0", w.MainAlertControl.AlertFormList.Select(Function(a) a.Info.Text))
                ' Cancelling the update locks the items whose program is VENTAS, leaving Compras
                ' and Reportes enabled.
                Assert.Equal({"&A. Ventas (off)", "  &A. Facturas (off)", "&B. Compras", "  &A. Pedidos", "&C. Reportes"}.Concat(FixedEntries), MainWindowData.MenuTree(w))
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ASecondSessionOfTheSameLoginGetsTheWarning()
        Dim warning As String = Nothing
        Dim answer As Func(Of Form, Boolean) = Function(f)
                                                   ' Only keeps the warning text; returning False makes
                                                   ' the answerer close the message.
                                                   If TypeOf f Is ESTUDER.frmMessage Then warning = CType(f, ESTUDER.frmMessage).lblInfo.Text
                                                   Return False
                                               End Function
        Using data As New MainWindowData(db, "47"), answers As New ModalAnswerer(answer)
            Dim pass As String = [GLOBAL].CONFIG.PassConnectionString
            ' One session already counted for this login makes the next open the second.
            db.Query($"UPDATE dbUSUARIOS SET SESIONESPW = 1 WHERE LOGINPW = '{data.Login}'", pass)
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                Assert.Equal("Ya existe un usuario firmado con esa misma clave. Favor de comunicarse con Soporte Tecnico", warning)
                ' The session count rises to 2 and the window still opens and logs the entry once.
                Assert.Equal(2, CInt(db.Query($"SELECT SESIONESPW FROM dbUSUARIOS WHERE LOGINPW = '{data.Login}'", pass).Rows(0)(0)))
                Assert.Equal(1, data.BitacoraOf("ENTRA AL SISTEMA"))
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AUserWithoutPermissionToTheProjectIsOfferedTheSwitchAndThenLeaves()
        Dim switches As Integer = 0
        Dim answer As Func(Of Form, Boolean) = Function(f)
                                                   ' Each project-switch window is counted and then
                                                   ' closed, because the answer returns False.
                                                   If TypeOf f Is ESTUDER.xESP110011 Then switches += 1
                                                   Return False
                                               End Function
        Using data As New MainWindowData(db, "48"), answers As New ModalAnswerer(answer)
            ' Removes the project permission the data class granted; its Dispose deletes the row
            ' again, which is harmless.
            db.Query($"DELETE FROM dbPERMITPROY WHERE INICPW = '{data.Iniciales}'", [GLOBAL].CONFIG.PassConnectionString)
            ' Built directly rather than through Open, because Show may throw here.
            Dim w As New xESM100010
            Try
                ' Application.Exit in the window's Load closes it at once (under Mono, Show then finds it disposed).
                Record.Exception(Sub() w.Show())
                MainWindowData.TakeQuitMessage()
                Assert.Equal(2, switches)
                ' Messages holds MessageBox texts only, not other dialogs.
                Assert.Contains("Favor de revisar los permisivos de su usuario a los proyectos con su administrador del sistema.", answers.Messages)
                ' The window exits before the sign-in entry is logged.
                Assert.Equal(0, data.BitacoraOf("ENTRA AL SISTEMA"))
                Assert.True(w.IsDisposed OrElse Not w.Visible)
            Finally
                ' Close skips a window that is already disposed but still closes leftover alerts.
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WithNobodySignedInTheLoginDialogAsksForTheUser()
        Using data As New MainWindowData(db, "49")
            ' A wrong password is refused in the dialog; the right one opens the window for that user.
            [GLOBAL].gUsuario = Nothing
            Dim tries As New List(Of String)
            Dim answer As Func(Of Form, Boolean) = Function(f)
                                                       Dim login As xLogin = TryCast(f, xLogin)
                                                       If login Is Nothing Then Return False
                                                       ' Records the label before each attempt: empty on
                                                       ' the first, the refusal text after the wrong
                                                       ' password.
                                                       tries.Add(login.MensajeLabel.Text)
                                                       login.Login = data.Login
                                                       ' The first attempt uses a wrong password, every
                                                       ' later one the right password.
                                                       login.PasswordTextBox.Text = If(tries.Count = 1, "mala", data.Password)
                                                       login.AceptarButton.PerformClick()
                                                       Return True
                                                   End Function
            Using answers As New ModalAnswerer(answer)
                Dim w As xESM100010 = MainWindowData.Open()
                Try
                    ' Exactly two attempts: the right password closes the dialog, so the answer is
                    ' not called again.
                    Assert.Equal({"", "Usuario o contraseña incorrectos. Intento 1 de 3."}, tries)
                    Assert.Equal(data.Login, [GLOBAL].gUsuario.Login)
                    Assert.Equal($"{data.Login} - Usuario 49", w.blblUsuario.Caption)
                    Assert.Equal({"&A. Ventas", "  &A. Facturas", "&B. Compras", "  &A. Pedidos", "&C. Reportes"}.Concat(FixedEntries), MainWindowData.MenuTree(w))
                Finally
                    MainWindowData.Close(w)
                End Try
            End Using

            ' Cancelled, or wrong three times: the window closes and nobody is signed in.
            For Each wrongTimes As Integer In {0, xLogin.MaxAttempts}
                [GLOBAL].gUsuario = Nothing
                ' A fresh variable for each pass gives each lambda its own countdown.
                Dim times As Integer = wrongTimes
                answer = Function(f)
                             Dim login As xLogin = TryCast(f, xLogin)
                             ' Once the countdown reaches 0 the answer returns False and the
                             ' answerer closes the dialog if it is still open.
                             If login Is Nothing OrElse times = 0 Then Return False
                             times -= 1
                             login.Login = data.Login
                             login.PasswordTextBox.Text = "mala"
                             login.AceptarButton.PerformClick()
                             Return True
                         End Function
                Using answers As New ModalAnswerer(answer)
                    Dim w As xESM100010 = MainWindowData.Open()
                    Try
                        ' The login dialog is recorded once however many attempts it took; it is
                        ' not a MessageBox, so its message part is empty.
                        Assert.Equal({"Acceso al sistema: "}, answers.Seen)
                        Assert.Null([GLOBAL].gUsuario)
                        Assert.True(w.IsDisposed OrElse Not w.Visible)
                    Finally
                        MainWindowData.Close(w)
                    End Try
                End Using
            Next
        End Using
    End Sub
End Class
