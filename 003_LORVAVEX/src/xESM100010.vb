' Acts as the main MDI shell after login. It builds the application menu and the ribbon from
' database tables, filtered by the user's permissions. It fills the user's shortcut panel and
' checks the licenses and installed versions of satellite programs. A full start runs InitData,
' then SetMenuConfiguration (permissions first, then the menu tree through CreateMenuSubItems),
' then LoadRibbonConfiguration, which reuses the menu's buttons, then GetShortcutConfiguration,
' which reuses their icons. Every rebuild creates fresh, enabled bar items, so rebuilds are
' followed by CheckSatelliteMenus and VerifyProductsVersion to disable expired or outdated
' products again through the MenuOptions map.
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Estuder
Imports LORVAVEX.ESTUDER
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Classes
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Alerter
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net
Imports LORVAVEX.MINETRA.WinForms.Estuder.Forms

Public Class xESM100010
    'Permitions
    Dim dtMenu As DataTable
    ''' <summary>
    ''' Option rows for the user; GetOptionImage reads the Icono01 bytes of the first row whose
    ''' IdPadre01 equals a menu row id.
    ''' </summary>
    Dim dtFile As DataTable
    ''' <summary>
    ''' Permission rows per item, filled by SetMenuConfiguration and read by HasPermission.
    ''' </summary>
    Dim dtPermisos As DataTable
    ''' <summary>
    ''' Shortcut link under the mouse at the last right-click; the Open, Delete and Properties
    ''' context menu handlers act on it and clear it afterwards.
    ''' </summary>
    Dim SelectedLink As NavBarItemLink
    'End Permitions
    Dim EstuderOption As CLS_EXEC_MENU_OPTIONS

    Private m_PermitionBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MenuPermitions
    ''' <summary>
    ''' Created in InitData before SetMenuConfiguration, because LoadApplicationMenu and
    ''' CreateMenuSubItems call it to fetch the tree and to build a CLS_MenuInfo for each row.
    ''' </summary>
    Private m_MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU
    Private m_objConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
    Private m_GeneralConfigBAL As CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
    ''' <summary>
    ''' Page that was selected just before the last page change, kept so BeforeUnMerge can select it
    ''' again.
    ''' </summary>
    Private LastPage As RibbonPage
    ''' <summary>
    ''' Maps each menu bar item (BarSubItem or BarButtonItem) to the CLS_MenuInfo of its row;
    ''' rebuilt with the menu and searched by program code in DisableSatellite.
    ''' </summary>
    Private MenuOptions As Dictionary(Of Object, CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)
    ''' <summary>
    ''' Set by VerifyProductsSerialkey when any satellite is more than 10 days past its expiration;
    ''' together with HasUpdates it decides whether LaunchCHK_NET opens anything.
    ''' </summary>
    Dim IsExpired As Boolean = False
    ''' <summary>
    ''' Assigned only True after initialisation, by VerifyProductsVersion, so once an update has
    ''' been found it stays set for the life of the form.
    ''' </summary>
    Dim HasUpdates As Boolean = False
    ''' <summary>
    ''' Reference time for the periodic version check; Load sets it 60 minutes ahead and
    ''' VersionTimer_Tick compares the clock against it.
    ''' </summary>
    Dim HoraProgramada As DateTime

    Private m_ForceExitForm As Boolean

    ''' <summary>
    ''' When True, closing the form really exits; when False, FormClosing offers a new login and may
    ''' cancel the close. Load sets it when a file named ActiveDirectory.login exists in the working
    ''' directory.
    ''' </summary>
    Public Property ForceExitForm() As Boolean
        Get
            Return Me.m_ForceExitForm
        End Get
        Set(ByVal value As Boolean)
            Me.m_ForceExitForm = value
        End Set
    End Property
    ''' <summary>
    ''' Closing first releases the user's session, writes an exit entry to the log and leaves a
    ''' training project if one is active. Unless ForceExitForm is set, a new login is then offered.
    ''' If the login succeeds, the close is cancelled and the shell reinitialises for whoever signed
    ''' in, so closing works as a log-off. If the login does not succeed, the close goes ahead.
    ''' </summary>
    Private Sub xESM100010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The bEnableEvents flag guards every handler in this form: it is cleared while a handler
        ' works and restored in Finally, so events raised during that work, for example by dialogs
        ' or rebuilt menus, are skipped.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                UserExits(gUsuario, CONFIG.CONN_STRING_PASS)
                Dim Bitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                Bitacora.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Salida, "SALIDA DEL SISTEMA")

                ' ExitFromTrainingProject may switch to another project through ChangeToProject,
                ' so it runs before the login prompt reads the configuration.
                ExitFromTrainingProject()

                If Not ForceExitForm Then
                    ' Salir del sistema.
                    Dim UserLoginClass As New WinForms.ABCP.Classes.CLS_User

                    If UserLoginClass.Login(gUsuario, Me, False, Nothing, "") Then
                        ' Cancelling keeps the form open; the calls that follow rebuild menus,
                        ' shortcuts and license and version state for the signed-in user.
                        e.Cancel = True

                        RecognizeUser()

                        InitData()

                        VerifyProductsSerialkey()
                        VerifyProductsVersion()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"xESM100010_FormClosing: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Shortcut keys are honoured only when no MDI child is active, so an active child form keeps
    ''' its own keys. F12, F11, F5, F2, F8, F6 and Ctrl+R also require gUsuario.Nivel = 1, while F1,
    ''' F9, Alt+A, Alt+Z and Space work for any level.
    ''' </summary>
    Private Sub xESM100010_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Key F12
                If MdiChildren.Count <= 0 OrElse MdiChildren.Count > 0 AndAlso ActiveMdiChild Is Nothing Then

                    If (e.KeyCode = Keys.F12) And (gUsuario.Nivel = 1) Then
                        ExecuteMenuConfig()
                    ElseIf e.KeyCode = Keys.F1 Then
                        PerformEstuderDocumentationForm()
                    ElseIf e.KeyCode = Keys.F11 And (gUsuario.Nivel = 1) Then
                        PerformBackupProject()
                    ElseIf (e.KeyCode = Keys.F5) And (gUsuario.Nivel = 1) Then
                        PerformEstuderGeneralConfiguration()
                    ElseIf e.KeyCode = Keys.F9 Then
                        ' Choosing another project or license can change which satellites are
                        ' expired, so the satellite menu rule is applied again on the current
                        ' items.
                        Call PerformProjectOrLicenseSelection()
                        CheckSatelliteMenus()
                    ElseIf (e.KeyCode = Keys.F2) And (gUsuario.Nivel = 1) Then
                        ' After permissions are edited, the whole menu and ribbon are rebuilt so
                        ' the new permissions take effect. Expired and outdated satellites are
                        ' then disabled again on the fresh items, and passing True keeps the
                        ' products window from opening.
                        PerformMenuPermitionForm()
                        SetMenuConfiguration()
                        LoadRibbonConfiguration()
                        CheckSatelliteMenus()
                        VerifyProductsVersion(True)
                    ElseIf e.KeyCode = Keys.F8 And (gUsuario.Nivel = 1) Then
                        PerformABCPForm()
                    ElseIf e.KeyCode = Keys.F6 And (gUsuario.Nivel = 1) Then
                        ' Besides the usual menu rebuild, the alert list and the theme and culture
                        ' customisation are reloaded after this form closes.
                        PerformeBookForm()
                        IniAlertas()
                        SetMenuConfiguration()
                        LoadRibbonConfiguration()
                        CheckSatelliteMenus()
                        ReLoadCustomization()
                        VerifyProductsVersion(True)
                    ElseIf e.Control And e.KeyCode = Keys.U Then
                    ElseIf e.KeyCode = Keys.F1 Then
                    ElseIf e.Alt And e.KeyCode = Keys.A Then
                        PerformScheduleForm()
                    ElseIf (e.Control And e.KeyCode = Keys.R) And (gUsuario.Nivel = 1) Then
                        PerformRibbonConfigurationForm()
                        LoadRibbonConfiguration()
                    ElseIf e.Alt And e.KeyCode = Keys.Z Then
                        ' Close is posted with BeginInvoke so it runs after this handler's Finally
                        ' has restored bEnableEvents. Called directly, FormClosing would find the
                        ' flag cleared and skip its logout and re-login logic.
                        BeginInvoke(New MethodInvoker(AddressOf Close))
                    ElseIf e.KeyCode = Keys.Space Then
                        ' Space forwards a fixed key string through Keysend.Sendkey with an lParam
                        ' of 0.
                        Dim Data As String = "%{I}"
                        Dim lParam As Short = 0
                        Keysend.Sendkey(Data, lParam)
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show($"xESM100010_KeyDown: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads the per-user configuration first and falls back to the general one when there is none
    ''' or it belongs to another login name. Only non-empty CultureFormat and Theme values overwrite
    ''' Customization. Apply runs in every case, so values set earlier are applied again.
    ''' </summary>
    Private Sub ReLoadCustomization()
        Try

            Dim Config As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = (New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99).GetConfig(gUsuario.Login)
            If Config Is Nothing OrElse Config.UserName <> gUsuario.Login Then
                Config = (New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99).GetConfig()
            End If

            If Config IsNot Nothing Then
                If Not String.IsNullOrEmpty(Config.CultureFormat) Then
                    Customization.CultureFormat = Config.CultureFormat
                End If
                If Not String.IsNullOrEmpty(Config.Theme) Then
                    Customization.Theme = Config.Theme
                End If
            End If

            Customization.Apply()

        Catch ex As Exception
            MessageBox.Show($"ReLoadCustomization: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' All initialisation depends on the project permission check. If that check fails, the
    ''' application has already been told to exit and no menus are built. The version timer is
    ''' started either way, with its first target an hour ahead.
    ''' </summary>
    Private Sub xESM100010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bEnableEvents Then
            bEnableEvents = False

            ' AlertControl_FormLoad pins each alert window, so for users other than level 1 alerts
            ' stay on screen until they are closed.
            If gUsuario.Nivel <> 1 Then
                AddHandler MainAlertControl.FormLoad, AddressOf AlertControl_FormLoad
            End If

            Try
                Text = My.Resources.AssemblyName
                blblForma.Caption = Name

                Cursor = Cursors.WaitCursor

                If ValidarPermisosDelProyecto() Then
                    IniAlertas()

                    InitData()
                    VerifyMinetraSerialKey()
                    VerifyProductsSerialkey()
                    VerifyProductsVersion()
                End If

                VersionTimer.Enabled = True
                HoraProgramada = DateTime.Now.AddMinutes(60)

                ' The relative name is resolved against the current working directory, not the
                ' executable's folder.
                If System.IO.File.Exists("ActiveDirectory.login") Then
                    Me.ForceExitForm = True
                End If

            Catch ex As Exception
                MessageBox.Show($"xESM100010: {ex.Message}")
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub CtrL_Alertas1_ActionCompleted(Sender As Object, e As EventArgs) Handles CtrL_Alertas1.ActionCompleted
        ActivateButtons()
    End Sub
    ''' <summary>
    ''' Shows the alert panel and hides the status bar indicator; IniAlertas makes that indicator
    ''' visible whenever new alerts exist.
    ''' </summary>
    Private Sub ActivateAlertControl() Handles Me.ActivateControl
        CtrL_Alertas1.controlIsVisible = True
        CtrL_Alertas1.Visible = True
        AlertBarStaticItem.Visibility = BarItemVisibility.Never
    End Sub
    Private Sub ChangePasswordBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ChangePasswordBarButtonItem.ItemClick
        If bEnableEvents Then
            Try
                bEnableEvents = False
                Cursor = Cursors.WaitCursor

                SetProgramMessage("Ejecutando cambio de contraseña...")
                ' ForceUseOldEncrypt selects the older password-change routine; otherwise the
                ' dialog changes the password of the current login.
                If ForceUseOldEncrypt Then
                    PROCNASA.Funciones.ChPass_(gUsuario)
                Else
                    Using xChangePassword As New MINETRA.WinForms.ABCP.Forms.xChangePassword
                        xChangePassword.UserLogin = gUsuario.Login
                        xChangePassword.ShowDialog()
                    End Using
                End If
                SetProgramMessage("")

            Catch ex As Exception
                MessageBox.Show($"ChangePasswordBarButtonItem_ItemClick: {ex.Message}")
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub ExitBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExitBarButtonItem.ItemClick
        Close()
    End Sub
    ''' <summary>
    ''' Attached to every leaf menu button by CreateMenuSubItems. The pressed item's Tag holds the
    ''' menu option id. A numeric id above zero is looked up, executed through EstuderOption and
    ''' written to the log with the clicked caption. A sender that is not a RibbonBarManager, or a
    ''' missing or non-numeric Tag, does nothing.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As ItemClickEventArgs)
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If sender IsNot Nothing AndAlso GetType(RibbonBarManager).Equals(sender.GetType) Then
                    Dim Value As Object = CType(sender, RibbonBarManager).PressedLink.Item.Tag
                    If Value IsNot Nothing AndAlso IsNumeric(Value) Then
                        Dim OptionId As Integer = CInt(Value)
                        If OptionId > 0 Then
                            Dim MenuOption As CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE).GetMenuOption(OptionId)
                            ' The ?. operator keeps the status message working when the option is
                            ' not found; the message then shows no name.
                            SetProgramMessage($"Ejecutando {MenuOption?.ShortDescription}...")
                            If MenuOption IsNot Nothing AndAlso MenuOption.Id > 0 Then
                                EstuderOption.ExecuteOptionMenu(MenuOption, 1, 0)

                                Dim Bitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                Bitacora.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Opcion, $"Entra a Opcion: {e.Item.Caption}")
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show($"MenuItem_Click: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub ProgramInfoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ProgramInfoBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Abriendo pantalla de acerca de...")

                PerformAboutUs()

            Catch ex As Exception
                MessageBox.Show($"ProgramInfoBarButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Attached to each shortcut item by GetShortcutConfiguration, whose Tag holds the
    ''' CLS_AccesoDirecto. A shortcut with IDFILE &gt; 0 runs that menu option the same way
    ''' MenuItem_Click does. Otherwise ARCHIVO is started as a process, or a message names the file
    ''' that was not found.
    ''' </summary>
    Private Sub ShortcutNavBarItem_LinkClicked(sender As Object, e As NavBarLinkEventArgs)
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' sender is declared As Object, so sender.Tag is resolved late-bound at run time.
                If sender IsNot Nothing AndAlso sender.Tag IsNot Nothing Then
                    Dim goAcceso As CLS_AccesoDirecto = CType(sender.Tag, CLS_AccesoDirecto)
                    SetProgramMessage($"Ejecutando {goAcceso.Name}...")
                    With goAcceso
                        If .IDFILE > 0 Then
                            Dim MenuOption As CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE).GetMenuOption(.IDFILE)
                            If MenuOption IsNot Nothing AndAlso MenuOption.Id > 0 Then
                                EstuderOption.ExecuteOptionMenu(MenuOption, 1, 0)
                                Dim Bitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                Bitacora.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Opcion, $"Entra a Opcion: {e.Link.Caption}")
                            End If
                        Else
                            If System.IO.File.Exists(.ARCHIVO) Then
                                Dim ProcessStartInfo As New ProcessStartInfo(.ARCHIVO)
                                Dim Proceso As New Process
                                Proceso.StartInfo = ProcessStartInfo
                                Proceso.Start()
                            Else
                                MessageBox.Show($"No encuentro el archivo: {Trim(.ARCHIVO)}. Verifique que el archivo exista o que tenga acceso.")
                            End If
                        End If
                    End With
                End If

            Catch ex As Exception
                MessageBox.Show($"ShortcutNavBarItem_LinkClicked: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub AddShortcutNavBarItem_LinkClicked(sender As Object, e As NavBarLinkEventArgs) Handles AddShortcutNavBarItem.LinkClicked
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Abriendo formulario de configuracion de accesos directos...")

                UserShortcutConfiguration(Nothing)

            Catch ex As Exception
                MessageBox.Show($"AddShortcutNavBarItem_LinkClicked: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Right-click hit test on the shortcut panel. Over a shortcut link it remembers the link and
    ''' shows the Open, Delete and Properties menu. Over empty space in the user group it shows the
    ''' new-shortcut menu. Other positions show nothing.
    ''' </summary>
    Private Sub UserShortcutNavBarControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UserShortcutNavBarControl.MouseUp
        Try
            If e.Button = MouseButtons.Right Then
                Dim ClickPoint As Point = New Point(e.X, e.Y)
                Dim Info As NavBarHitInfo = UserShortcutNavBarControl.CalcHitInfo(ClickPoint)
                If Info IsNot Nothing Then
                    If Info.Link IsNot Nothing Then
                        SelectedLink = Info.Link
                        UserShortcutContextMenuStrip.Show(UserShortcutNavBarControl, ClickPoint)
                    ElseIf Info.Group IsNot Nothing AndAlso Info.Group Is UserShortcutNavBarGroup Then
                        NewShortCutContextMenuStrip.Show(UserShortcutNavBarControl, ClickPoint)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"UserShortcutNavBarControl_MouseUp: {ex.Message}")
        End Try
    End Sub
    Private Sub NuevoAccesoDirectoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NuevoAccesoDirectoToolStripMenuItem.Click
        ' Reuses the add handler with a synthetic link event; Links(0) assumes the add item has at
        ' least one link.
        AddShortcutNavBarItem_LinkClicked(AddShortcutNavBarItem, New DevExpress.XtraNavBar.NavBarLinkEventArgs(AddShortcutNavBarItem.Links(0)))
    End Sub
    Private Sub AbrirToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AbrirToolStripMenuItem.Click
        If SelectedLink IsNot Nothing Then
            ' PerformClick raises LinkClicked, which reaches ShortcutNavBarItem_LinkClicked and
            ' its bEnableEvents guard.
            SelectedLink.PerformClick()
        End If
        SelectedLink = Nothing
    End Sub
    Private Sub BorrarToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BorrarToolStripMenuItem.Click
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Eliminando acceso directo...")

                ' The TypeOf test guards the cast. After deletion the panel is reloaded from the
                ' database, so the removed item disappears.
                If SelectedLink IsNot Nothing AndAlso SelectedLink.Item.Tag IsNot Nothing AndAlso TypeOf SelectedLink.Item.Tag Is CLS_AccesoDirecto Then
                    CType(SelectedLink.Item.Tag, CLS_AccesoDirecto).delete_()

                    MessageBox.Show("Acceso directo eliminado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    SelectedLink = Nothing

                    GetShortcutConfiguration()
                End If

            Catch ex As Exception
                MessageBox.Show($"BorrarToolStripMenuItem_Click: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub PropiedadesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PropiedadesToolStripMenuItem.Click
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If SelectedLink IsNot Nothing AndAlso SelectedLink.Item.Tag IsNot Nothing AndAlso TypeOf SelectedLink.Item.Tag Is CLS_AccesoDirecto Then
                    SetProgramMessage("Ejecutando la configuración del acceso...")

                    ' Passing the existing shortcut opens the configuration form for editing;
                    ' AddShortcutNavBarItem_LinkClicked passes Nothing to create a new one.
                    UserShortcutConfiguration(CType(SelectedLink.Item.Tag, CLS_AccesoDirecto))
                End If

            Catch ex As Exception
                MessageBox.Show($"PropiedadesToolStripMenuItem_Click: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Remembers the page before every change so BeforeUnMerge can return to it.
    ''' </summary>
    Private Sub RibbonControl_SelectedPageChanging(sender As Object, e As RibbonPageChangingEventArgs) Handles RibbonControl.SelectedPageChanging
        LastPage = RibbonControl.SelectedPage
    End Sub
    ''' <summary>
    ''' When a merged MDI child ribbon is removed, the page the user had before is selected again,
    ''' but only if it still exists on the ribbon.
    ''' </summary>
    Private Sub RibbonControl_BeforeUnMerge(sender As Object, e As RibbonMergeEventArgs) Handles RibbonControl.BeforeUnMerge
        If LastPage IsNot Nothing AndAlso RibbonControl.Pages.Contains(LastPage) Then
            RibbonControl.SelectedPage = LastPage
        End If
    End Sub
    ''' <summary>
    ''' Runs the startup option configured for the client when its id is positive and the option
    ''' exists; errors are shown but do not stop InitData.
    ''' </summary>
    Private Sub LoadOptionType()
        Try
            Dim OptionID As Integer = (New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration).GetOptionType
            If OptionID > 0 Then
                Dim MenuOption As CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE).GetMenuOption(OptionID)
                SetProgramMessage($"Ejecutando {MenuOption?.ShortDescription}...")
                If MenuOption IsNot Nothing AndAlso MenuOption.Id > 0 Then
                    EstuderOption.ExecuteOptionMenu(MenuOption, 1, 0)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion")
        End Try
    End Sub
    ''' <summary>
    ''' Registers the alert control and asks for new alerts. When at least one exists, the panel
    ''' stays hidden and the status bar indicator appears; ActivateAlertControl later reveals the
    ''' panel. With no new alerts the panel is simply hidden. Exceptions are passed to the caller.
    ''' </summary>
    Private Sub IniAlertas()
        Try
            AlertControl = CtrL_Alertas1
            Dim Alert As New CLS_AlertasConfigBAL
            Dim Alertas As List(Of CLS_AlertasConfigInfo)
            Alertas = Alert.VerifyNewAlerts()
            If Alertas IsNot Nothing AndAlso Alertas.Count >= 1 Then
                With CtrL_Alertas1
                    .Visible = False
                    .controlIsVisible = False
                    .Alertas = Alertas
                    AlertBarStaticItem.Visibility = BarItemVisibility.Always
                End With
            Else
                CtrL_Alertas1.Visible = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Checks the user against CONFIG.ProjectCode at most twice. After each failed check the
    ''' project switch form lets the user pick another project, which replaces CONFIG. Example: the
    ''' first check fails, the user switches to a permitted project, and the second check returns
    ''' True. If the loop ends without success, the user is told to contact the administrator, the
    ''' application is asked to exit, and False makes Load skip initialisation.
    ''' </summary>
    Private Function ValidarPermisosDelProyecto() As Boolean
        ' Iniciales equal to LORVAVEX, ignoring case, skip the project permission check.
        If String.Compare(gUsuario.Iniciales, "LORVAVEX", True) = 0 Then Return True

        Dim ProjectPermit As New CoreFoundation.ABCP.BusinessLayer.CLS_ProjectPermit

        Dim Cycles As Integer = 2
        While Cycles > 0
            If ProjectPermit.UserHasPermitionToProject(gUsuario.Iniciales, CONFIG.ProjectCode) Then
                Return True
            Else
                ExecuteProjectSwitchForm()
            End If
            Cycles -= 1
        End While

        ' The loop can only end with Cycles at 0, so this branch runs whenever no check returned
        ' True.
        If Cycles <= 0 Then
            MessageBox.Show("Favor de revisar los permisivos de su usuario a los proyectos con su administrador del sistema.")
            Application.Exit()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Public access to the bEnableEvents flag that every handler in this form checks.
    ''' </summary>
    Public Sub SetEnableEvents(EnableEvents As Boolean)
        bEnableEvents = EnableEvents
    End Sub
    ''' <summary>
    ''' UserEnters registers the session and returns a code that selects the outcome. -1 means the
    ''' user cannot be validated and the application ends. 0 continues silently. 1 to 21 shows a
    ''' warning dialog and continues. Anything higher ends the application. The End statement stops
    ''' the program at once, so FormClosing's logout and log entry do not run.
    ''' </summary>
    Private Sub VerifyUserDuplicity()
        Try
            ' A missing user, or one whose ID is zero or less, also ends the application.
            If gUsuario IsNot Nothing AndAlso gUsuario.ID > 0 Then
                SetProgramMessage("Verificando usuarios conectados...")
                Dim LastLogin As String = ""
                Dim Duplicidad As Integer = UserEnters(gUsuario, CONFIG.CONN_STRING_PASS, LastLogin, ESTUDER.GLOBAL.gIsLicenseLibrary)

                gUsuario.IniSesion = LastLogin
                Select Case Duplicidad
                    Case -1
                        MessageBox.Show("No es posible validar al usuario", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End
                    Case 0
                    Case 1 To 21
                        Dim msg As New frmMessage
                        msg.lblInfo.Text = "Ya existe un usuario firmado con esa misma clave. Favor de comunicarse con Soporte Tecnico"
                        msg.ShowDialog(Me)
                        msg.Dispose()
                    Case Else
                        MessageBox.Show("Ya hay varios usuarios firmados con esa misma clave. Favor de comunicarse con Soporte Tecnico", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End
                End Select
            Else
                End
            End If
        Catch ex As Exception
            MessageBox.Show($"VerifyUserDuplicity: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the application menu from scratch. RibbonControl.Items.Clear removes every bar
    ''' item, including the status bar items, so each one is linked back to the status bar and
    ''' registered again. The order of these Add calls is the left-to-right order on the status bar.
    ''' The progress item is visible only while this runs, because Finally hides it.
    ''' </summary>
    Public Sub SetMenuConfiguration()
        Try
            ProgressBarEditItem.Visibility = BarItemVisibility.Always
            ' A new executor on every build keeps ParentForm pointing at this form.
            EstuderOption = New CLS_EXEC_MENU_OPTIONS
            EstuderOption.ParentForm = Me
            MainApplicationMenu.ClearLinks()
            RibbonControl.Items.Clear()
            RibbonControl.StatusBar.ItemLinks.Clear()
            RibbonControl.StatusBar.ItemLinks.Add(blblForma)
            If Not RibbonControl.Items.Contains(blblForma) Then
                RibbonControl.Items.Add(blblForma)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(blblVersion)
            If Not RibbonControl.Items.Contains(blblVersion) Then
                RibbonControl.Items.Add(blblVersion)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(blblUsuario)
            If Not RibbonControl.Items.Contains(blblUsuario) Then
                RibbonControl.Items.Add(blblUsuario)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(blblProyecto)
            If Not RibbonControl.Items.Contains(blblProyecto) Then
                RibbonControl.Items.Add(blblProyecto)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(ProgramMessageBarStaticItem)
            If Not RibbonControl.Items.Contains(ProgramMessageBarStaticItem) Then
                RibbonControl.Items.Add(ProgramMessageBarStaticItem)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(MailboxBarStaticItem)
            If Not RibbonControl.Items.Contains(MailboxBarStaticItem) Then
                RibbonControl.Items.Add(MailboxBarStaticItem)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(FlagsBarStaticItem)
            If Not RibbonControl.Items.Contains(FlagsBarStaticItem) Then
                RibbonControl.Items.Add(FlagsBarStaticItem)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(ProgressBarEditItem)
            If Not RibbonControl.Items.Contains(ProgressBarEditItem) Then
                RibbonControl.Items.Add(ProgressBarEditItem)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(AlertBarStaticItem)
            If Not RibbonControl.Items.Contains(AlertBarStaticItem) Then
                RibbonControl.Items.Add(AlertBarStaticItem)
            End If
            RibbonControl.StatusBar.ItemLinks.Add(ActualTimeBarStaticItem)
            If Not RibbonControl.Items.Contains(ActualTimeBarStaticItem) Then
                RibbonControl.Items.Add(ActualTimeBarStaticItem)
            End If

            m_PermitionBAL = New CoreFoundation.Estuder.BusinessLayer.CLS_MenuPermitions
            ' dtPermisos must be loaded before LoadApplicationMenu, because HasPermission reads it
            ' for every row.
            dtPermisos = m_PermitionBAL.GetAllUserPermitionsV2(gUsuario.Iniciales, gUsuario.PositionCode, gUsuario.GroupCode)
            SetProgramMessage($"Cargando configuracion de: {gUsuario.Nombre}")
            LoadApplicationMenu()
        Catch ex As Exception
            MessageBox.Show($"SetMenuConfiguration: {ex.Message}")
            ' Besides the message, push_error_ records the exception against gUsuario.
            PROCNASA.Funciones.push_error_(gUsuario, ex)
        Finally
            ProgressBarEditItem.Visibility = BarItemVisibility.Never
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the menu tree and option table, resets MenuOptions, and builds the tree from root
    ''' parent id 0 directly into MainApplicationMenu. The fixed miscellaneous submenu (password,
    ''' about, log) and Exit are appended after the tree, so they come last. They are added to Items
    ''' again because SetMenuConfiguration cleared them.
    ''' </summary>
    Private Sub LoadApplicationMenu()
        Try
            SetProgramMessage("Cargando los datos del menu...")
            dtMenu = m_MenuBAL.GetMenuForUserMenu(gUsuario)

            Dim FileBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE
            dtFile = FileBAL.GetOptionTableForUser(gUsuario)
            ' A fresh dictionary drops the entries of bar items that were discarded by the clear.
            MenuOptions = New Dictionary(Of Object, CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)
            If dtMenu IsNot Nothing AndAlso dtMenu.Rows.Count > 0 Then
                SetProgramMessage("Configurando el menu...")

                CreateMenuSubItems(Nothing, Nothing, 0, MainApplicationMenu)
            End If

            CtrL_Alertas1.GetActiveAlerts()

            ' Clearing first keeps the three fixed items from being linked twice on repeated
            ' builds.
            MiscelaneosBarSubItem.ItemLinks.Clear()
            MiscelaneosBarSubItem.AddItems({ChangePasswordBarButtonItem, ProgramInfoBarButtonItem, BitacoraBarButtonItem})
            MainApplicationMenu.AddItems({MiscelaneosBarSubItem, ExitBarButtonItem})

            If Not RibbonControl.Items.Contains(ChangePasswordBarButtonItem) Then RibbonControl.Items.Add(ChangePasswordBarButtonItem)
            If Not RibbonControl.Items.Contains(ProgramInfoBarButtonItem) Then RibbonControl.Items.Add(ProgramInfoBarButtonItem)
            If Not RibbonControl.Items.Contains(BitacoraBarButtonItem) Then RibbonControl.Items.Add(BitacoraBarButtonItem)
            If Not RibbonControl.Items.Contains(ExitBarButtonItem) Then RibbonControl.Items.Add(ExitBarButtonItem)
            If Not RibbonControl.Items.Contains(MiscelaneosBarSubItem) Then RibbonControl.Items.Add(MiscelaneosBarSubItem)

        Catch ex As Exception
            MessageBox.Show($"LoadApplicationMenu: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Recursively builds the menu below ParentId into ParentMenu, which must be the
    ''' ApplicationMenu or a BarSubItem. It reads the dtMenu field, not its dtMenus or dtFiles
    ''' parameters. Children are the rows with IdPadre00 = ParentId, sorted by Claves00, and only
    ''' rows that pass HasPermission are shown. A row whose Activa00 is 0 becomes a submenu and is
    ''' recursed into. Any other row, including one with a null Activa00, becomes a clickable
    ''' button.
    ''' </summary>
    Private Sub CreateMenuSubItems(dtMenus As DataTable, dtFiles As DataTable, ParentId As Integer, ByVal ParentMenu As Object)
        Try
            If ParentMenu IsNot Nothing AndAlso GetType(ApplicationMenu).Equals(ParentMenu.GetType) OrElse GetType(BarSubItem).Equals(ParentMenu.GetType) Then
                ' Mnemonic letter, advanced only for rows that are shown. Example: siblings X, Y
                ' (no permission) and Z become "&A. X" and "&B. Z". After Z the next Chr is "[",
                ' because the letter simply follows character codes.
                Dim Caracter As String = "A"
                Dim FoundRows() As DataRow = dtMenu.Select($"IdPadre00 = {ParentId}", "Claves00", DataViewRowState.CurrentRows)
                If FoundRows IsNot Nothing AndAlso FoundRows.Length > 0 Then
                    For Each row As DataRow In FoundRows
                        Dim rowId As Integer = CInt(row("Id"))
                        If HasPermission(rowId) Then
                            If Not IsDBNull(row("Activa00")) AndAlso row("Activa00") = 0 Then
                                Dim ParentButtonItem As New BarSubItem
                                ' The Tag, not the Id, holds the raw row id; GetMenuButton,
                                ' MenuItem_Click and the ribbon rely on Tag.
                                ParentButtonItem.Id = rowId + 1000
                                ParentButtonItem.Name = $"Button{row("Id").ToString.Trim}"
                                ParentButtonItem.Caption = $"&{Caracter}. {row("Opcion00").ToString.Trim}"
                                ParentButtonItem.Description = row("Descri00").ToString.Trim
                                ParentButtonItem.Tag = rowId 'Id de la opcion
                                ParentButtonItem.LargeImageIndex = 30
                                ParentButtonItem.ImageIndex = 11
                                ParentButtonItem.MenuDrawMode = MenuDrawMode.LargeImagesTextDescription
                                ParentButtonItem.AllowRightClickInMenu = False

                                ' Each item is registered so DisableSatellite can find it by its
                                ' row's program code; every row creates a new object, so keys
                                ' never collide.
                                MenuOptions.Add(ParentButtonItem, m_MenuBAL.GetMenuInfo(row))

                                RibbonControl.Items.Add(ParentButtonItem)
                                If GetType(ApplicationMenu).Equals(ParentMenu.GetType) Then
                                    CType(ParentMenu, ApplicationMenu).ItemLinks.Add(ParentButtonItem)
                                ElseIf GetType(BarSubItem).Equals(ParentMenu.GetType) Then
                                    CType(ParentMenu, BarSubItem).ItemLinks.Add(ParentButtonItem)
                                    CType(ParentMenu, BarSubItem).LinksPersistInfo.Add(New LinkPersistInfo(ParentButtonItem))
                                End If
                                CreateMenuSubItems(dtMenu, Nothing, CInt(row("Id")), ParentButtonItem)
                            Else
                                Dim MenuButton As New BarButtonItem
                                With MenuButton
                                    .Id = rowId + 1000
                                    .Name = $"Button{row("Id").ToString.Trim}"
                                    .Caption = $"&{Caracter}. {row("Opcion00").ToString.Trim}"
                                    .Description = row("Descri00").ToString.Trim
                                    .Tag = rowId 'Id de la opcion
                                    .ButtonStyle = BarButtonStyle.Default
                                    .AllowRightClickInMenu = False
                                    ' An icon is appended to both image collections, and its index
                                    ' is the collection count before adding. Example: with 31
                                    ' large images, the button gets LargeImageIndex 31. Buttons
                                    ' without an icon use fixed default indices, like submenus do.
                                    Dim img As Image = GetOptionImage(rowId)
                                    If img IsNot Nothing Then
                                        Dim LrgImgIndex As Integer = LargeImage.Images.Count
                                        LargeImage.AddImage(img)
                                        .LargeImageIndex = LrgImgIndex
                                        Dim SmlImgIndex As Integer = SmallImageStatus.Images.Count
                                        SmallImageStatus.AddImage(img)
                                        .ImageIndex = SmlImgIndex
                                    Else
                                        .LargeImageIndex = 29
                                        .ImageIndex = 10
                                    End If
                                    ' Only leaf buttons get a click handler; submenus just open
                                    ' their children.
                                    AddHandler MenuButton.ItemClick, AddressOf MenuItem_Click
                                End With

                                MenuOptions.Add(MenuButton, m_MenuBAL.GetMenuInfo(row))

                                RibbonControl.Items.Add(MenuButton)
                                If GetType(ApplicationMenu).Equals(ParentMenu.GetType) Then
                                    CType(ParentMenu, ApplicationMenu).ItemLinks.Add(MenuButton)
                                ElseIf GetType(BarSubItem).Equals(ParentMenu.GetType) Then
                                    CType(ParentMenu, BarSubItem).ItemLinks.Add(MenuButton)
                                    CType(ParentMenu, BarSubItem).LinksPersistInfo.Add(New LinkPersistInfo(MenuButton))
                                End If

                            End If

                            Caracter = Chr(Asc(Caracter) + 1)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"CreateMenuSubItems: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when dtPermisos holds a row for ItemId in which any of Permiso, Permiso2 or
    ''' Permiso3 is true; the filter treats the three columns as booleans. With no matching row the
    ''' function falls off its end and returns False. After an exception, such as dtPermisos still
    ''' being Nothing, it shows a message and also returns False.
    ''' </summary>
    Private Function HasPermission(ItemId As Integer) As Boolean
        Try
            Dim PermissionFilter As String = $"ID_ITEM = {ItemId} and (Permiso or Permiso2 or Permiso3)"
            Dim rowsFound() As DataRow = dtPermisos.Select(PermissionFilter, "", DataViewRowState.CurrentRows)
            If rowsFound IsNot Nothing AndAlso rowsFound.Length > 0 Then
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show($"HasPermission: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Decodes the Icono01 bytes of the first matching option row into an Image. It returns Nothing
    ''' when no row matches, when the column is null, or when decoding fails, the last case after
    ''' showing a message.
    ''' </summary>
    Private Function GetOptionImage(MenuId As Integer) As Image
        Dim Img As Image = Nothing
        Try
            Dim FoundRows() As DataRow = dtFile.Select($"IdPadre01 = {MenuId}", "", DataViewRowState.CurrentRows)
            If FoundRows IsNot Nothing AndAlso FoundRows.Length > 0 AndAlso Not IsDBNull(FoundRows(0)("Icono01")) Then
                Dim arr As Byte() = CType(FoundRows(0)("Icono01"), Byte())
                Dim memStr As New IO.MemoryStream(arr, 0, arr.Length)
                memStr.Write(arr, 0, arr.Length)
                Img = Image.FromStream(memStr)
            End If
        Catch ex As Exception
            MessageBox.Show($"GetOptionImage: {ex.Message}")
        End Try
        Return Img
    End Function
    ''' <summary>
    ''' Rebuilds the ribbon from one self-referencing table: rows with ParentId 0 are pages, their
    ''' children are groups, and the groups' children are buttons naming a MenuOptionId. Buttons are
    ''' not created here but looked up with GetMenuButton among the items SetMenuConfiguration
    ''' built, so that method must run first. An option absent from the user's menu never reaches
    ''' the ribbon. Example: page 1, group 5, rows with MenuOptionId 12 and 40; only permitted
    ''' options with an existing button are linked.
    ''' </summary>
    Private Sub LoadRibbonConfiguration()
        Try
            SetProgramMessage($"Obteniendo datos para el ribbon control...")
            Dim dtRibbonConfig As DataTable = New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration().GetSimpleTable
            Dim TablaMenu As DataTable = New CoreFoundation.Estuder.BusinessLayer.CLS_MENU().GetMenu

            ' Group links are cleared before the pages are dropped, so the shared menu buttons are
            ' unlinked from the ribbon but stay in RibbonControl.Items for the application menu.
            For Each page As RibbonPage In RibbonControl.Pages
                For Each grp As RibbonPageGroup In page.Groups
                    grp.ItemLinks.Clear()
                Next
                page.Groups.Clear()
            Next
            RibbonControl.Pages.Clear()
            If dtRibbonConfig IsNot Nothing AndAlso dtRibbonConfig.Rows.Count > 0 Then
                Dim FoundRow() As DataRow = dtRibbonConfig.Select("ParentId = 0", "ParentId, Order",
                                                                  DataViewRowState.CurrentRows)
                If FoundRow IsNot Nothing AndAlso FoundRow.Length > 0 Then
                    For Each rowPage As DataRow In FoundRow
                        Dim rPage As New RibbonPage(rowPage("Description").ToString.Trim)

                        RibbonControl.Pages.Add(rPage)

                        Dim FoundGroups() As DataRow = dtRibbonConfig.Select($"ParentId = {rowPage("Id")}", "Order",
                                                                             DataViewRowState.CurrentRows)
                        If FoundGroups IsNot Nothing AndAlso FoundGroups.Length > 0 Then
                            For Each RowGroup As DataRow In FoundGroups
                                Dim RGroup As New RibbonPageGroup(RowGroup("Description").ToString.Trim)
                                rPage.Groups.Add(RGroup)

                                Dim FoundButtons() As DataRow = dtRibbonConfig.Select($"ParentId = {RowGroup("Id")}", "Order",
                                                                                     DataViewRowState.CurrentRows)
                                If FoundButtons IsNot Nothing AndAlso FoundButtons.Length > 0 Then
                                    For Each FBtn As DataRow In FoundButtons
                                        ' Applies the same permission rule as the menu, so the
                                        ' ribbon never shows an option the menu would hide.
                                        If HasPermission(CInt(FBtn("MenuOptionId"))) Then
                                            Dim MenuButton As BarButtonItem = GetMenuButton(CInt(FBtn("MenuOptionId")))
                                            ' The tooltip block has its own empty Catch. A missing
                                            ' button (Nothing) or a missing menu row only skips
                                            ' the tooltip, and the Nothing check below then skips
                                            ' the link.
                                            Try
                                                ' TablaMenu is the full menu table from
                                                ' CLS_MENU.GetMenu, not the user-filtered one; its
                                                ' Descri00 becomes the tooltip text under the button
                                                ' caption.
                                                Dim FoundRows() As DataRow = TablaMenu.Select($"Id={FBtn("MenuOptionId")}")
                                                If FoundRows IsNot Nothing AndAlso FoundRows.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(FoundRows(0)("Descri00").ToString) Then
                                                    Dim info As New DevExpress.Utils.SuperToolTipSetupArgs
                                                    With info
                                                        .Title.Text = MenuButton.Caption
                                                        .Contents.Text = FoundRows(0)("Descri00").ToString.Trim
                                                        .Footer.Text = "RalleNia"
                                                        .ShowFooterSeparator = True
                                                    End With
                                                    MenuButton.SuperTip = New DevExpress.Utils.SuperToolTip
                                                    MenuButton.SuperTip.Setup(info)
                                                End If
                                            Catch
                                            End Try
                                            If MenuButton IsNot Nothing Then
                                                RGroup.ItemLinks.Add(MenuButton)
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next

                End If
            End If

            ' Permissions can leave groups or whole pages without links; those are hidden.
            OcultarPaginasGruposVacios()

        Catch ex As Exception
            MessageBox.Show($"LoadRibbonConfiguration: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Scans RibbonControl.Items in order for the first item whose exact type is BarButtonItem and
    ''' whose numeric Tag equals MenuId. The exact type test excludes BarSubItems. Returns Nothing
    ''' when no item matches.
    ''' </summary>
    Private Function GetMenuButton(MenuId As Integer) As BarButtonItem
        Dim MenuButton As BarButtonItem = Nothing
        Try
            For Each ctrl As Object In RibbonControl.Items
                If GetType(BarButtonItem).Equals(ctrl.GetType) Then
                    Dim btn As BarButtonItem = CType(ctrl, BarButtonItem)
                    If btn.Tag IsNot Nothing AndAlso IsNumeric(btn.Tag) AndAlso CInt(btn.Tag) = MenuId Then
                        MenuButton = btn
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show($"GetMenuButton: {ex.Message}")
        End Try
        Return MenuButton
    End Function
    ''' <summary>
    ''' Finds the first BarSubItem whose upper-cased caption contains ". " followed by the
    ''' upper-cased Caption, relying on the "&amp;A. " prefix from CreateMenuSubItems. Example:
    ''' "abc" matches "&amp;C. Abc", but would also match "&amp;D. Abcd", so the earlier item in
    ''' Items wins. Used by the fallback in DisableSatellite.
    ''' </summary>
    Private Function GetMenuSubItem(Caption As String) As BarSubItem
        Dim MenuSubItem As BarSubItem = Nothing
        For Each ctrl As Object In RibbonControl.Items
            If GetType(BarSubItem).Equals(ctrl.GetType) Then
                If InStr(CType(ctrl, BarSubItem).Caption.Trim.ToUpper, $". {Caption.Trim.ToUpper}") > 0 Then
                    MenuSubItem = CType(ctrl, BarSubItem)
                    Exit For
                End If
            End If
        Next
        Return MenuSubItem
    End Function
    ''' <summary>
    ''' Recursively disables every button below the submenu, descending into nested submenus. The
    ''' submenus themselves stay enabled, so callers disable the top one. Always returns True.
    ''' </summary>
    Public Function DeshabilitaSubOpciones(OpcionDeMenu As BarSubItem) As Boolean
        If OpcionDeMenu IsNot Nothing Then
            If OpcionDeMenu.ItemLinks IsNot Nothing AndAlso OpcionDeMenu.ItemLinks.Count > 0 Then
                For Each barItem As Object In OpcionDeMenu.ItemLinks
                    If GetType(BarSubItemLink).Equals(barItem.GetType) Then
                        DeshabilitaSubOpciones(CType(barItem.Item, BarSubItem))
                    ElseIf GetType(BarButtonItemLink).Equals(barItem.GetType) Then
                        barItem.Item.Enabled = False
                    End If
                Next
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Logs the action, shows the menu configuration form modally, and then rebuilds in the usual
    ''' order. That order is the menu, then the ribbon, which needs the menu buttons, then the
    ''' satellite rule, then the version check without the products window.
    ''' </summary>
    Public Sub ExecuteMenuConfig()
        Try
            Dim BitacoraBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
            BitacoraBAL.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Operacion, "<F12> CONFIGURACIÓN MENU")
            Using MenuConfigForm As New xESC100013
                MenuConfigForm.ShowDialog()
            End Using

            SetMenuConfiguration()
            LoadRibbonConfiguration()
            CheckSatelliteMenus()

            VerifyProductsVersion(True)
        Catch ex As Exception
            MessageBox.Show($"ExecuteMenuConfig: {ex.Message}")
        End Try
    End Sub
    Public Sub LoadImageFromConfig()
        Try
            GetCenterPanelImage()
        Catch ex As Exception
            MessageBox.Show($"LoadImageFromConfig: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Fills the project picker with the deserialized project list. A read failure is reported, but
    ''' the picker still opens, possibly empty. Only OK with a selected project triggers a switch.
    ''' </summary>
    Public Sub ExecuteProjectSwitchForm()
        Try
            Using ProjectSwitchForm As New xESP110011
                With ProjectSwitchForm
                    Dim ProjectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                    Try
                        .Projects = ProjectBAL.DeserializeProjects()
                    Catch ex As Exception
                        MessageBox.Show($"No fue posible leer la lista de proyectos: {ex.Message}")
                    End Try
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        If .SelectedProject IsNot Nothing Then
                            ChangeToProject(.SelectedProject)
                        End If
                    End If
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show($"ExecuteProjectSwitchForm: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Switching requires, in order: a released session lock, a new configuration, the user's
    ''' permission to the target, reachable target databases, and the same login existing there. If
    ''' the target database version is older than DatabaseVersion, the user may upgrade it first.
    ''' The session is then closed, CONFIG replaced and the shell reinitialised. A user missing from
    ''' the target gets a login prompt against the new configuration, and unreachable databases end
    ''' the switch with no message from this method.
    ''' </summary>
    Public Sub ChangeToProject(SelectedProject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
        Try
            'Modificado para que marque el bloqueo del proyecto
            UserExits(gUsuario, CONFIG.CONN_STRING_PASS)

            Dim ProjectBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim NewConfiguration As PROCNASA.BusinessLayer.CLS_Config99 = ProjectBAL.GetConnectionStringsObject(SelectedProject)
            If Not (New CoreFoundation.ABCP.BusinessLayer.CLS_ProjectPermit).UserHasPermitionToProject(gUsuario.Iniciales, SelectedProject.Id) Then
                MessageBox.Show($"No tiene permiso para entrar a este proyecto, por favor contacte a su administrador del sistema.")
                Exit Sub
            End If
            If ProjectBAL.VerifyConnectionToProjectDatabases(SelectedProject) Then
                If CLS_USUARIO.ExistUsuario_(gUsuario.Login, gUsuario.Password, NewConfiguration.PassConnectionString) Then
                    Dim Product As CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo With {.ConnectionString = NewConfiguration.EstuderConnectionString}).GetEntityObject
                    ' VB treats Nothing as equal to "", so a missing or empty EstuderVersion
                    ' compares as "0.0". Example: an unversioned database is 0.0, which is below
                    ' any higher DatabaseVersion, so the upgrade prompt appears.
                    If New Version(If(Product.EstuderVersion = "", "0.0", Product.EstuderVersion)) < New Version(MINETRA.Chk_Net.BusinessLayer.CLS_Project.DatabaseVersion) Then
                        If MessageBox.Show($"Su versión [5.2.7.5] difiere de la versión de la base de datos [{Product.EstuderVersion}]. Es importante que se actualice su base de datos para poder garantizar el correcto funcionamiento del sistema. {vbCrLf & vbCrLf} ¿Confirma que desea actualizar la base de datos del proyecto?.", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Dim ProjectUpgradeBAL As New MINETRA.Chk_Net.BusinessLayer.CLS_Project
                            Using ProgressForm As New MINETRA.WinForms.xFrmProgress(ProjectUpgradeBAL.ProgressTable)
                                ProgressForm.ProgressBarControl1.Properties.Maximum = 11
                                ProgressForm.Show()
                                ' DoEvents lets the modeless progress form paint before the
                                ' blocking upgrade call starts.
                                Application.DoEvents()
                                ProjectUpgradeBAL.VerifyProjectDatabases(SelectedProject)
                                ProgressForm.Close()
                            End Using
                        End If
                    End If

                    ' Validacion del Bloqueo.
                    UserExits(gUsuario, CONFIG.CONN_STRING_PASS)

                    Dim Bitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                    Bitacora.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Salida, "SALIDA DEL SISTEMA")

                    ' CONFIG is replaced before ReloadConfiguration and InitData so both work
                    ' against the chosen project. Save followed by Read persists it, and the
                    ' CONN_STRING_* fields are refreshed from the reread values, as
                    ' LoadLorvavexSysConfiguration does.
                    CONFIG = NewConfiguration
                    ReloadConfiguration()
                    InitData()
                    NewConfiguration.LoadXMLSchema()
                    CONFIG.Save()
                    CONFIG.Read()
                    CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
                    CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                    CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString

                    MessageBox.Show("Proyecto seleccionado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show($"No puede cambiarse a ese proyecto debido a que su usuario [{gUsuario.Login}] no ha sido dado de alta en ese proyecto.")
                    Dim UserLogin As New WinForms.ABCP.Classes.CLS_User

                    If UserLogin.Login(gUsuario, Me, True, NewConfiguration, NewConfiguration.ProjectName) Then
                        RecognizeUser()

                        InitData()

                        VerifyProductsSerialkey()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"ChangeToProject: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Full reinitialisation for the current user and CONFIG; Alt and F10 stop opening the ribbon
    ''' menu. The order matters: m_MenuBAL must exist before the menu build. Menus must come before
    ''' the ribbon, which reuses menu buttons, and before shortcuts, which take icons from them. The
    ''' startup option runs last, once everything is in place. VerifyUserDuplicity may end the
    ''' application midway.
    ''' </summary>
    Public Function InitData() As Boolean
        Try
            RibbonControl.Manager.UseAltKeyForMenu = False
            RibbonControl.Manager.UseF10KeyForMenu = False

            m_MenuBAL = New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
            GetCenterPanelImage()
            VerifyUserDuplicity()
            Dim Bitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
            Bitacora.PushBitacora(gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Entrada, "ENTRA AL SISTEMA")
            SetMenuConfiguration()
            LoadRibbonConfiguration()
            GetShortcutConfiguration()
            CheckWizardConfigurationInfo()
            LoadOptionType()
        Catch ex As Exception
            MessageBox.Show($"InitData: {ex.Message}")
        Finally
            SetProgramMessage("")
        End Try
    End Function
    ''' <summary>
    ''' Loads the client configuration into m_GeneralConfigBAL and m_objConfig and passes errors on
    ''' to InitData's handler.
    ''' </summary>
    Private Function CheckWizardConfigurationInfo() As Boolean
        Try
            Cursor = Cursors.WaitCursor
            m_GeneralConfigBAL = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            m_objConfig = m_GeneralConfigBAL.GetConfig

            If String.IsNullOrEmpty(m_objConfig.ClientName) Then
                Dim xForm As New xESC320010
            End If
        Catch ex As Exception
            Throw ex
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Rereads the configuration, recognises the user again and fully reinitialises; returns True
    ''' unless one of these throws past its own handler.
    ''' </summary>
    Public Function ReloadAllconfiguration() As Boolean
        Try
            LoadLorvavexSysConfiguration()
            RecognizeUser()
            InitData()
            Return True
        Catch ex As Exception
            MessageBox.Show($"ReloadAllconfiguration: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Rereads CONFIG and copies its three connection strings into the CONN_STRING_* fields that
    ''' other code reads.
    ''' </summary>
    Private Function LoadLorvavexSysConfiguration() As Boolean
        Try
            SetProgramMessage("Cargando la configuración del Lorvavex.Sys...")

            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
        Catch ex As Exception
            MessageBox.Show($"FormIsValid: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Public rebuild used after products change: menus, then the ribbon, then the satellite expiry
    ''' rule applied to the new items.
    ''' </summary>
    Public Sub SetConfiguracionMenu()
        SetMenuConfiguration()
        LoadRibbonConfiguration()
        CheckSatelliteMenus()
    End Sub
    ''' <summary>
    ''' Rebuilds the user's shortcut group from the database. The null check on the first row's ID
    ''' skips result sets that contain a single empty row. Each row with a positive ID becomes a
    ''' CLS_AccesoDirecto stored in its item's Tag. Shortcuts bound to a menu option borrow that
    ''' button's large icon, so this must run after the menu build. Others use their own image, and
    ''' an option with no button leaves the shortcut without an icon.
    ''' </summary>
    Private Function GetShortcutConfiguration() As Boolean
        Try
            SetProgramMessage("Cargando la configuración de accesos directos...")
            UserShortcutNavBarGroup.ItemLinks.Clear()
            Dim dtAccesoDirecto As DataTable = CLS_AccesoDirecto.GetAllAccesosDirectosbyUser(gUsuario.Login)
            If dtAccesoDirecto IsNot Nothing AndAlso dtAccesoDirecto.Rows.Count > 0 AndAlso Not IsDBNull(dtAccesoDirecto.Rows(0)("ID")) Then
                For Each row As DataRow In dtAccesoDirecto.Rows
                    ' The late-bound comparison skips rows whose ID is null, zero or negative.
                    If Not IsDBNull(row("ID")) AndAlso row("ID") > 0 Then
                        Dim Acceso As New CLS_AccesoDirecto
                        With Acceso
                            .ID = CInt(row("ID"))
                            .NOMBRE = row("NOMBRE").ToString.Trim
                            .DESCRIPCION = row("DESCRIPCION").ToString.Trim
                            .ARCHIVO = row("ARCHIVO").ToString.Trim
                            .FILENAME = row("FILENAME").ToString.Trim
                            .PARAMETROS = row("PARAMETROS").ToString.Trim
                            If Not IsDBNull(row("IDFILE")) Then .IDFILE = CInt(row("IDFILE"))
                            If Not IsDBNull(row("COORDX")) Then .COORDX = CInt(row("COORDX"))
                            If Not IsDBNull(row("COORDY")) Then .COORDY = CInt(row("COORDY"))
                            .USUARIO = row("USUARIO").ToString.Trim
                        End With
                        Dim UBAcceso As NavBarItem = UserShortcutNavBarGroup.AddItem.Item
                        UBAcceso.Caption = row("NOMBRE").ToString.Trim
                        UBAcceso.Hint = Acceso.DESCRIPCION
                        'Find if the shortcut has an icon
                        Dim ShortcutImage As Image = Nothing
                        If Acceso.IDFILE > 0 Then
                            Dim MnuBtn As BarButtonItem = GetMenuButton(Acceso.IDFILE)
                            If MnuBtn IsNot Nothing Then
                                ShortcutImage = LargeImage.Images(MnuBtn.LargeImageIndex)
                            End If
                        Else
                            ShortcutImage = Acceso.obten_Imagen
                        End If
                        UBAcceso.LargeImage = ShortcutImage
                        UBAcceso.SmallImage = ShortcutImage
                        'End Find
                        UBAcceso.Tag = Acceso
                        AddHandler UBAcceso.LinkClicked, AddressOf ShortcutNavBarItem_LinkClicked
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show($"FormIsValid: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Opens the shortcut form at the mouse position relative to this form; Nothing creates a new
    ''' shortcut, and an existing one is edited. The panel is reloaded only when the form still
    ''' holds an Acceso after it closes.
    ''' </summary>
    Private Function UserShortcutConfiguration(Shortcut As CLS_AccesoDirecto) As Boolean
        Try
            Dim XForm As New ESTUDER.frmConfigAccesoDirecto
            With XForm
                .Coord = PointToClient(MousePosition)
                .Acceso = Shortcut
                .ShowDialog()

                If .Acceso IsNot Nothing Then
                    GetShortcutConfiguration()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show($"UserShortcutConfiguration: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' A disabled local license disables the whole ribbon, blocking all menu use; a missing license
    ''' record changes nothing.
    ''' </summary>
    Private Sub VerifyMinetraSerialKey()
        Try
            Dim LocalLicense As CoreFoundation.CHK_NET.EntityObjects.CLS_LocalLicenseInfo = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_LocalLicense).GetEntityObject
            If LocalLicense IsNot Nothing AndAlso (Not LocalLicense.Enabled) Then
                MessageBox.Show($"La licencia de MINETRA se encuentra desactivada. Favor de contactar a soporte técnico.", "Licenciamiento", MessageBoxButtons.OK, MessageBoxIcon.Information)
                RibbonControl.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show($"{ex.Message}{vbNewLine}{ex.StackTrace}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' DaysDiff counts days from the expiration date to today and is negative before expiry. A
    ''' satellite with a serial key but a disabled license is disabled immediately. Otherwise: from
    ''' 10 days before expiry up to the day before, a countdown alert appears. From the expiry day
    ''' to 10 days after, a grace alert appears. Beyond that, the satellite is disabled and
    ''' IsExpired is set. Example: expiring in 3 days gives DaysDiff -3, so "3 days". Expired 4 days
    ''' ago gives 4, so 11 - 4 = 7 days left.
    ''' </summary>
    Private Sub VerifyProductsSerialkey()
        Try
            Dim SatellitesList As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo) = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}).GetSatellites
            Dim Expired As Boolean = False

            For Each Satellite As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo In SatellitesList
                MainAlertControl.Buttons.Clear()

                Dim DaysDiff As Integer = DateDiff(DateInterval.Day, Satellite.ExpirationDate, Now)

                AddHandler MainAlertControl.AlertClick, AddressOf AlertButton_Click

                If Not String.IsNullOrWhiteSpace(Satellite.SerialKey) AndAlso Not Satellite.LicenseEnabled Then
                    MessageBox.Show($"La licencia de {Satellite.ProgramCode.ToUpper} se encuentra desactivada. favor de contactar a soporte técnico.", "Licenciamiento", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    'Deshabilitar las opciones del sistema
                    DisableSatellite(Satellite.ProgramCode)
                Else
                    If DaysDiff >= -10 AndAlso DaysDiff < 0 Then
                        Dim alert As New DevExpress.XtraBars.Alerter.AlertInfo("Información de Licenciamiento!!", $"A {Satellite.ProgramCode.ToUpper} le quedan {-DaysDiff} {IIf(DaysDiff = -1, "día", "días")} para que la versión de prueba expire, Para mas información haga click aqui.")
                        alert.Tag = CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Licencia
                        MainAlertControl.Show(Me, alert)
                    End If
                    If DaysDiff >= 0 AndAlso DaysDiff <= 10 Then
                        Dim alert As New DevExpress.XtraBars.Alerter.AlertInfo("Información de Licenciamiento!!", $"{Satellite.ProgramCode.ToUpper} ha terminado su versión de evaluación, en {11 - DaysDiff} {IIf(DaysDiff = 10, "día", "días")} se desactivará el sistema, favor de obtener una licencia valida.")
                        alert.Tag = CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Licencia
                        MainAlertControl.Show(Me, alert)
                    End If
                    If DaysDiff > 10 Then
                        MessageBox.Show($"{Satellite.ProgramCode.ToUpper} ha terminado su versión de evaluación. Favor de obtener una licencia válida.", "Licenciamiento", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        DisableSatellite(Satellite.ProgramCode)
                        Expired = True
                    End If
                End If
            Next
            IsExpired = Expired
        Catch ex As Exception
            MessageBox.Show($"{ex.Message}{vbNewLine}{ex.StackTrace}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Alerts tagged Licencia (license countdowns and product-update notices both use this tag)
    ''' open the license manager when clicked; the tag is then cleared and the alert closed. Alerts
    ''' with any other tag are ignored.
    ''' </summary>
    Private Sub AlertButton_Click(sender As Object, e As AlertClickEventArgs)
        If e.Info.Tag = CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Licencia Then
            Dim chkNet As New CLS_ChkNet
            LaunchCHK_NET()
            e.Info.Tag = Nothing
            e.AlertForm.Close()
        End If
    End Sub
    ''' <summary>
    ''' Disables every registered menu item whose program code matches ProgramCode, comparing
    ''' case-insensitively after trimming and RemoveSpecialCharacters. Example: "abc" matches a row
    ''' code "ABC". If the loop throws, for instance because MenuOptions has not been built yet, the
    ''' fallback disables the submenu whose caption contains the code, together with every button
    ''' below it. Returns True either way.
    ''' </summary>
    Private Function DisableSatellite(ProgramCode As String) As Boolean
        Try
            If Not String.IsNullOrWhiteSpace(ProgramCode) Then
                Dim cleanCode As String = PROCNASA.Funciones.RemoveSpecialCharacters(ProgramCode.Trim)
                For Each MOptionItemInfo As KeyValuePair(Of Object, CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) In MenuOptions
                    If MOptionItemInfo.Value IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(MOptionItemInfo.Value.ProgramCode) AndAlso PROCNASA.Funciones.RemoveSpecialCharacters(MOptionItemInfo.Value.ProgramCode.Trim).Equals(cleanCode, StringComparison.OrdinalIgnoreCase) Then
                        Dim BarSubMenu As BarSubItem = TryCast(MOptionItemInfo.Key, BarSubItem)
                        If BarSubMenu IsNot Nothing Then
                            BarSubMenu.Enabled = False
                        Else
                            Dim BarBtnMenu As BarButtonItem = TryCast(MOptionItemInfo.Key, BarButtonItem)
                            If BarBtnMenu IsNot Nothing Then
                                BarBtnMenu.Enabled = False
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As System.Exception
            Dim ParentMenu As BarSubItem = GetMenuSubItem(ProgramCode)
            If ParentMenu IsNot Nothing Then
                DeshabilitaSubOpciones(ParentMenu)
                ParentMenu.Enabled = False
            End If
        End Try
        Return True
    End Function
    Private Function DisableSatelliteMenu(ParentMenuControl As Object) As Boolean

    End Function
    ''' <summary>
    ''' Shows the training form with an activated license proxy, then reloads the configuration and
    ''' reinitialises the shell after the form closes.
    ''' </summary>
    Public Sub ExecuteTrainingForm()
        Using TrainingForm As New ESTUDER.xESC240010
            With TrainingForm
                Dim LicenseServiceProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                LicenseServiceProxy.LicenseServiceActive()
                .LicenseServiceProxy = LicenseServiceProxy
            End With
            TrainingForm.ShowDialog()
            ReloadConfiguration()
            InitData()
        End Using
    End Sub
    ''' <summary>
    ''' Acts only when the password database is reachable and the client configuration marks a
    ''' training project. After the training databases are optionally deleted, it returns to
    ''' LastProductionProjectId through ChangeToProject. An id of zero or less, or a project the
    ''' license service cannot find, falls back to the project picker.
    ''' </summary>
    Public Sub ExitFromTrainingProject()
        If PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(CONFIG.PassConnectionString) Then
            Dim ClientConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration).GetConfig
            If ClientConfig IsNot Nothing AndAlso ClientConfig.IsTraining Then
                Dim LicenseProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                LicenseProxy.LicenseServiceActive()
                If MessageBox.Show("Desea eliminar las bases de deatos del area de entrenamiento.", "Importante", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    LicenseProxy.DeleteProject(CONFIG.ProjectCode)
                End If
                Dim ProductionProjectId As Integer = 0
                If ClientConfig IsNot Nothing Then ProductionProjectId = ClientConfig.LastProductionProjectId
                If ProductionProjectId <= 0 Then
                    ExecuteProjectSwitchForm()
                Else
                    Dim SelectedProject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = LicenseProxy.GetProject(ProductionProjectId)
                    If SelectedProject IsNot Nothing Then
                        ChangeToProject(SelectedProject)
                    Else
                        ExecuteProjectSwitchForm()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' After the toolbar's products form closes, menus, the center image and the version state are
    ''' refreshed; True keeps the products window from opening again.
    ''' </summary>
    Private Sub XtraMinetraToolBar1_ProductsFormClosed() Handles XtraMinetraToolBar1.ProductsFormClosed
        SetConfiguracionMenu()
        LoadImageFromConfig()
        VerifyProductsVersion(True)
    End Sub
    ''' <summary>
    ''' Rebuilt menu items start enabled, so after each rebuild this applies again the rule from
    ''' VerifyProductsSerialkey: a satellite more than 10 days past expiry is disabled. No messages
    ''' or alerts are shown here.
    ''' </summary>
    Private Sub CheckSatelliteMenus()
        Try
            Dim SatellitesList As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo) = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}).GetSatellites
            For Each Satellite As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo In SatellitesList
                Dim DaysDiff As Integer = DateDiff(DateInterval.Day, Satellite.ExpirationDate, Now)
                If DaysDiff > 10 Then
                    DisableSatellite(Satellite.ProgramCode)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show($"CheckSatelliteMenus: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Hides every group without links and makes a page visible only if at least one of its groups
    ''' has links. Example: a page whose groups hold 0 and 2 links stays visible with one hidden
    ''' group, while a page whose groups are all empty is hidden.
    ''' </summary>
    Private Sub OcultarPaginasGruposVacios()
        For Each PG As RibbonPage In RibbonControl.Pages
            Dim HasLinks As Boolean = False
            For Each PGG As RibbonPageGroup In PG.Groups
                If PGG.ItemLinks.Count > 0 Then
                    HasLinks = True
                Else
                    PGG.Visible = False
                End If
            Next
            PG.Visible = HasLinks
        Next
    End Sub
    ''' <summary>
    ''' Opens the satellite management form only when a license has expired or an update was found;
    ''' level-1 users pass permission argument 1, others 0. Errors are ignored.
    ''' </summary>
    Private Sub LaunchCHK_NET()
        Try
            If (IsExpired Or HasUpdates) Then
                Dim chkNet As New CLS_ChkNet
                If gUsuario.Nivel = 1 Then
                    chkNet.ExecuteSatelliteManagmentFormWithPermissions(1)
                Else
                    chkNet.ExecuteSatelliteManagmentFormWithPermissions(0)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the products that have newer versions, and only level-1 users may update them. After
    ''' an update, the license manager opens and the shell is rebuilt. Without an update, each
    ''' listed product with TipoInstalacion 1 is disabled along with the codes in
    ''' ProductosPorBloquear. A code that cleans to the literal tested below also disables the two
    ''' fixed codes in the inner array.
    ''' </summary>
    Private Sub LaunchWindowsProducts(ProductListNewVersion As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo))
        Try
            Dim xProducts As New XtraFormProducts
            xProducts.ProductList = ProductListNewVersion
            xProducts.activeUpdate = If(gUsuario.Nivel = 1, True, False)
            xProducts.ShowDialog()
            xProducts.Dispose()

            If xProducts.UpdateProducts Then
                LaunchCHK_NET()

                SetConfiguracionMenu()
                LoadImageFromConfig()
                VerifyProductsVersion(True)
            Else
                For Each prodInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo In ProductListNewVersion
                    If prodInfo.TipoInstalacion = 1 Then
                        DisableSatellite(prodInfo.Name)

                        If prodInfo.ProductosPorBloquear <> "" Then
                            ' Example: "A|B|" splits into A, B and an empty entry, and the empty
                            ' entry is skipped.
                            Dim VarProducts() As String = prodInfo.ProductosPorBloquear.Split("|"c)
                            For Each SecondProduct As String In VarProducts
                                If SecondProduct <> "" Then
                                    DisableSatellite(SecondProduct)

                                    If PROCNASA.Funciones.RemoveSpecialCharacters(SecondProduct.Trim) = "SINF" Then
                                        For Each Satellite As String In {"CxC", "CxP"}
                                            DisableSatellite(Satellite)
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Asks the remote products service for the latest catalog, passing the license serial, the
    ''' project code and an authentication header whose values pass through CLS_Encryption. The XML
    ''' reply is read into a DataSet, and each row of table CLS_ProductoInfo becomes a product
    ''' object. Returns Nothing on a service error, a missing or empty table, or any exception, so
    ''' the caller falls back to the local list.
    ''' </summary>
    Private Function GetNewProductsVersions() As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo)
        Try
            Dim SOAPHandler As New CLS_WebService.SOAP("https://www.minetra.example/WS/minetra/ProductsService/Service.asmx")
            Dim wsrequest As New CLS_WebService.SOAP.WsRequestInfo
            With wsrequest
                .SoapAction = "http://tempuri.org/GetLastProducts"
                .MethodName = "GetLastProducts"
                .Params = New Dictionary(Of String, String)
                .Params.Add("licencia", CONFIG.LicenseSerial)
                .Params.Add("proyecto", CONFIG.ProjectCode)
                .HeaderName = "AuthSoapHd"
                .HeaderParams = New Dictionary(Of String, String)
                .HeaderParams.Add("UserName", CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_USER_NAME>")))
                .HeaderParams.Add("Password", CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("<ENCRYPTED_SERVICE_PASSWORD>")))
            End With
            Dim response As CLS_WebService.SOAP.WsResponseInfo = SOAPHandler.Invoke(wsrequest)
            Dim ResultString As String = response.ResponseString
            Dim status = response.StatusCode
            If response.ResponseExceptionInfo IsNot Nothing Then
                ' An error reported by the service becomes an exception, which the outer Catch
                ' turns into Nothing.
                Throw New Exception($"{response.ResponseExceptionInfo.Status}. {response.ResponseExceptionInfo.Message}")
            End If

            Dim DataSetResult As New DataSet
            DataSetResult.ReadXml(New IO.StringReader(ResultString))

            If DataSetResult IsNot Nothing AndAlso DataSetResult.Tables.Contains("CLS_ProductoInfo") AndAlso DataSetResult.Tables("CLS_ProductoInfo").Rows.Count > 0 Then
                Dim ListaProductos As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo)
                For Each result As DataRow In DataSetResult.Tables("CLS_ProductoInfo").Rows
                    Dim newParam As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo
                    newParam.Name = CStr(result("Nombre"))
                    newParam.ExeFile = CStr(result("EXE"))
                    newParam.Version = CStr(result("Version"))
                    newParam.Icon = CStr(result("ImageBase64"))
                    newParam.URL = CStr(result("URL"))
                    ' Columns absent from the reply get defaults: TipoInstalacion 1, and empty
                    ' strings for ProductosPorBloquear and URLBoletin.
                    newParam.TipoInstalacion = CInt(If(DataSetResult.Tables("CLS_ProductoInfo").Columns.Item("TipoInstalacion") IsNot Nothing, result("TipoInstalacion"), 1))
                    newParam.ProductosPorBloquear = CStr(If(DataSetResult.Tables("CLS_ProductoInfo").Columns.Item("ProductosPorBloquear") IsNot Nothing, result("ProductosPorBloquear"), ""))
                    newParam.URLBoletin = CStr(If(DataSetResult.Tables("CLS_ProductoInfo").Columns.Item("URLBoletin") IsNot Nothing, result("URLBoletin"), ""))
                    ListaProductos.Add(newParam)
                Next
                Return ListaProductos
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Compares installed program versions with the product catalog and raises an update alert for
    ''' each outdated program. The catalog comes from the remote service when a DNS lookup succeeds
    ''' and the service answers, and otherwise from the local product table. With notLogin True,
    ''' used after rebuilds, the products window never opens, and outdated products with
    ''' TipoInstalacion 1 are disabled directly. All errors are swallowed, so a failed check never
    ''' blocks the shell.
    ''' </summary>
    Private Sub VerifyProductsVersion(Optional notLogin As Boolean = False)
        Try
            ' Elimina las alertas despliegas para actualización.
            MainAlertControl.Buttons.Clear()

            ' Proceso para guardar los satelites activos.
            Dim SatellitesList As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo) = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL()).GetSatellites
            Dim ProductSatelliteBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProductoSatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}

            Dim ProductsList As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo) = If(IsConectedToInternet(), GetNewProductsVersions(), Nothing)
            If ProductsList Is Nothing Then
                ProductsList = ProductSatelliteBAL.GetProductos()
            End If

            Dim ProductsListNewVersion As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo)

            If SatellitesList IsNot Nothing AndAlso SatellitesList.Count > 0 AndAlso ProductsList IsNot Nothing AndAlso ProductsList.Count > 0 Then
                Dim ExeFile As String = String.Empty
                For Each Satellite As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo In SatellitesList
                    ' Catalog entries are matched to satellites by Name equal to ProgramCode,
                    ' case-sensitively.
                    Dim ProductInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo = ProductsList.Find(Function(x) x.Name = Satellite.ProgramCode)
                    ' A satellite missing from the product list has nothing to compare with.
                    If ProductInfo Is Nothing Then Continue For
                    Dim exePath As String = ""
                    If ProductInfo.ExeFile IsNot Nothing AndAlso ProductInfo.ExeFile <> "" Then
                        ' Keeps the path up to and including ".exe", matched case-insensitively,
                        ' which drops any trailing text. Example: "App.exe /x" becomes "App.exe".
                        exePath = ProductInfo.ExeFile.Substring(0, ProductInfo.ExeFile.IndexOf(".exe", StringComparison.OrdinalIgnoreCase) + 4)
                    End If
                    Dim versionName As String = ProductInfo.Version
                    Dim versionApplication As String = GetAssemblyVersion(exePath)
                    ' Non-short-circuit And evaluates all three tests; versions are compared only
                    ' when the installed, registered and catalog versions are all present.
                    If Not String.IsNullOrWhiteSpace(versionApplication) And Not String.IsNullOrWhiteSpace(Satellite.Version) And Not String.IsNullOrWhiteSpace(versionName) Then
                        Dim version1 As New Version(versionApplication)
                        Dim version2 As New Version(Satellite.Version)
                        Dim versionN As New Version(versionName)
                        ' A program counts as outdated when its installed assembly is older than
                        ' either the registered satellite version or the catalog version. Example:
                        ' installed 2.1, registered 2.1 and catalog 2.3 give 2.1 < 2.3, so it is
                        ' outdated.
                        If version1 < version2 Or version1 < versionN Then
                            Dim ProductAlertMessage As String = String.Empty
                            HasUpdates = True
                            ProductsListNewVersion.Add(ProductsList.Find(Function(x) x.Name = Satellite.ProgramCode))
                            ProductAlertMessage = $"La versión de {Satellite.ProgramCode} esta desactualizada, nueva versión {versionN} versión actual {version2}"
                            If Not String.IsNullOrWhiteSpace(ProductAlertMessage) Then
                                Dim alert As New DevExpress.XtraBars.Alerter.AlertInfo("Actualización de producto", $"{ProductAlertMessage}")
                                alert.Tag = CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Licencia
                                MainAlertControl.AutoHeight = True
                                MainAlertControl.Show(Me, alert)
                            End If
                        End If
                    End If
                Next

                ' The product named Minetra is checked against the CHK_NET.exe assembly rather
                ' than against a satellite.
                For Each ProductInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo In ProductsList
                    If ProductInfo.Name = "Minetra" Then
                        Dim versionChkNetApplication As String = GetAssemblyVersion("CHK_NET.exe")
                        Dim versionChkNetName As String = ProductInfo.Version
                        If Not String.IsNullOrWhiteSpace(versionChkNetApplication) And Not String.IsNullOrWhiteSpace(ProductInfo.Version) And Not String.IsNullOrWhiteSpace(versionChkNetName) Then
                            Dim version1 As New Version(versionChkNetApplication)
                            Dim version2 As New Version(ProductInfo.Version)
                            If version1 < version2 Then
                                Dim ProductAlertMessage As String = String.Empty
                                HasUpdates = True
                                ProductsListNewVersion.Add(ProductInfo)
                                ProductAlertMessage = $"La versión de {ProductInfo.Name} esta desactualizada, nueva versión {version2} versión actual {version1}"
                                If Not String.IsNullOrWhiteSpace(ProductAlertMessage) Then
                                    Dim alert As New DevExpress.XtraBars.Alerter.AlertInfo("Actualización de producto", $"{ProductAlertMessage}")
                                    alert.Tag = CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Licencia
                                    MainAlertControl.AutoHeight = True
                                    MainAlertControl.Show(Me, alert)
                                End If
                            End If
                        End If
                    End If
                Next

                ' On a check that is not a rebuild, the products window lets the user update, and
                ' declining there disables the same products. After rebuilds the disabling below
                ' runs without asking.
                If ProductsListNewVersion.Count > 0 AndAlso Not notLogin Then
                    LaunchWindowsProducts(ProductsListNewVersion)
                Else
                    For Each prodInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo In ProductsListNewVersion
                        If prodInfo.TipoInstalacion = 1 Then
                            DisableSatellite(prodInfo.Name)

                            If prodInfo.ProductosPorBloquear <> "" Then
                                Dim VarProducts() As String = prodInfo.ProductosPorBloquear.Split("|"c)
                                For Each SecondProduct As String In VarProducts
                                    If SecondProduct <> "" Then
                                        DisableSatellite(SecondProduct)

                                        If PROCNASA.Funciones.RemoveSpecialCharacters(SecondProduct.Trim) = "SINF" Then
                                            For Each Satellite As String In {"CxC", "CxP"}
                                                DisableSatellite(Satellite)
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If

        Catch
        End Try
    End Sub
    Private Sub VersionTimer_Tick(sender As Object, e As EventArgs) Handles VersionTimer.Tick
        Try
            ' Example: loading at 09:00 sets the target to 10:00. The difference first reaches 60
            ' minutes at 11:00, so the first check runs on the first tick after 11:00 and sets the
            ' target to 12:00, so checks repeat about every two hours.
            If ((Date.Now - HoraProgramada).TotalMinutes >= 60) Then
                HoraProgramada = DateTime.Now.AddMinutes(60)
                VerifyProductsVersion()
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Counts a successful DNS resolution of a public host name as internet access; any failure
    ''' returns False.
    ''' </summary>
    Public Shared Function IsConectedToInternet() As Boolean
        Try
            Dim Host As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry("www.google.com.mx")
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Holds each alert window's pin button down as the window loads, so the alert stays until the
    ''' user closes it.
    ''' </summary>
    Private Sub AlertControl_FormLoad(sender As Object, e As AlertFormLoadEventArgs)
        e.Buttons.PinButton.SetDown(True)
    End Sub
    ''' <summary>
    ''' Follows the same bEnableEvents guard as the other handlers and opens the log viewer modally.
    ''' </summary>
    Private Sub BitacoraBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BitacoraBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Abriendo pantalla de bitácora...")

                OpenBitacoraForm()

            Catch ex As Exception
                MessageBox.Show($"Error al abrir la pantalla de bitácora: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub OpenBitacoraForm()
        Dim BitacoraForm As New xESC100014
        BitacoraForm.ShowDialog()
    End Sub
End Class
