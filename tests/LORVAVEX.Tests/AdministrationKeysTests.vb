Imports System.Reflection
Imports LORVAVEX.ESTUDER
Imports LORVAVEX.PROCNASA

''' <summary>
''' The main window's administration keys: F12 menu configuration, F2 menu permissions, Ctrl+R
''' ribbon configuration and F6 eBOOK administration, each followed by the window's rebuild.
''' </summary>
<Collection("SqlServer")>
Public Class AdministrationKeysTests
    ''' <summary>
    ''' Fixture shared by every class in the "SqlServer" collection. The tests run raw SQL through
    ''' it and read its folders.
    ''' </summary>
    Private ReadOnly db As SqlServerFixture

    Public Sub New(fixture As SqlServerFixture)
        ' xUnit builds a new instance of this class for each test. The global CONFIG is therefore
        ' handed to the fixture again before any test reads PassConnectionString or
        ' SystemConnectionString from it.
        db = fixture
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
    End Sub

    ''' <summary>
    ''' Acts on the dialogs the code under test shows, through a <see cref="ModalAnswerer"/> that also takes
    ''' new forms shown without ShowDialog (a stray window is recorded too): each is recorded in Seen as
    ''' "type: caption" (" - text" added for a message box), the action given for its type runs and it is
    ''' closed. A form with no action (a message box) is only recorded and closed, so no test is left
    ''' waiting on it.
    ''' </summary>
    Private NotInheritable Class DialogDriver
        Implements IDisposable
        ''' <summary>
        ''' Kept in the order the forms appear. The tests compare the whole array, so both an extra
        ''' dialog and a reordering fail them.
        ''' </summary>
        Public ReadOnly Seen As New List(Of String)
        ''' <summary>
        ''' Keyed by the exact runtime type. A second On for the same type replaces the first, which
        ''' lets one test re-register xESC100015 before each of its three openings.
        ''' </summary>
        Private ReadOnly m_Actions As New Dictionary(Of Type, Action(Of Form))
        Private ReadOnly m_Answerer As ModalAnswerer

        Public Sub New()
            ' includeNonModal:=True sends forms opened with Show through Answer as well, so a
            ' window opened that way cannot go unnoticed.
            m_Answerer = New ModalAnswerer(AddressOf Answer, includeNonModal:=True)
        End Sub

        ''' <summary>A form the test opens itself, left alone.</summary>
        Public Sub Known(f As Form)
            ' Non-modal forms are included, so without this the window the test shows itself would
            ' be passed to Answer, recorded in Seen and closed at once.
            m_Answerer.LeaveAlone(f)
        End Sub

        Public Function [On](Of T As Form)(action As Action(Of T)) As DialogDriver
            ' The typed action is wrapped as an Action(Of Form) that casts back to T. Because the
            ' lookup uses f.GetType, a subclass of T does not match. Returning Me lets calls be
            ' chained, as the F12 test does.
            m_Actions(GetType(T)) = Sub(f) action(CType(f, T))
            Return Me
        End Function

        Private Function Answer(f As Form) As Boolean
            ' For example, the F2 dialog is recorded as "xESC100015: Permisos del menú (Usuario)".
            ' A message box also gets " - " and its text.
            Seen.Add(f.GetType.Name & ": " & f.Text & If(ModalAnswerer.IsMessageBox(f), " - " & ModalAnswerer.Message(f), ""))
            Dim act As Action(Of Form) = Nothing
            ' The action runs while the form is still open, so it can fill in fields, click
            ' buttons and open further dialogs that come back through Answer.
            If m_Actions.TryGetValue(f.GetType, act) Then act(f)
            ' False hands the form back to the answerer to be closed once the action has returned,
            ' so each opening is handled and recorded once.
            Return False
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Answerer.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Opens the main window behind the licence for the built-in user LORVAVEX at that level, signed
    ''' in afresh, runs body with it and a driver for the dialogs, and closes it (the user's exit).
    ''' </summary>
    Private Sub WithMainWindow(nivel As Integer, body As Action(Of xESM100010, DialogDriver))
        ' Zeroes SESIONESPW for LORVAVEX in the Pass database before the window opens, so each
        ' test starts with the user signed in afresh whatever earlier tests left.
        db.Query("UPDATE dbUSUARIOS SET SESIONESPW=0 WHERE LOGINPW='LORVAVEX'", PROCNASA.[GLOBAL].CONFIG.PassConnectionString)
        Dim user As Classes.CLS_USUARIO = Classes.CLS_USUARIO.GetUsuarioByLogin_("LORVAVEX")
        ' The level is set only on the loaded object and never written back, so the stored row
        ' keeps its own level. The window sees this one through gUsuario.
        user.Nivel = nivel
        PROCNASA.[GLOBAL].gUsuario = user
        Using driver As New DialogDriver
            ' ForceExitForm is set before the window is shown so that the Close in Finally ends it
            ' through the exit path without further prompts being needed.
            Dim window As New xESM100010 With {.ForceExitForm = True}
            ' Must happen before Show, or the answerer would take the main window itself as a
            ' stray form.
            driver.Known(window)
            Try
                window.Show()
                Application.DoEvents()
                ' DoEvents lets the opening finish first. The empty assertion then proves the
                ' window opened without any dialog, so Seen afterwards holds only what body's keys
                ' open.
                Assert.Empty(driver.Seen.ToArray)
                body(window, driver)
            Finally
                ' Runs even when an assertion in body fails, so the next test never finds this
                ' window still open.
                window.Close()
                window.Dispose()
            End Try
        End Using
    End Sub

    Private Shared Function InMenu(window As xESM100010, itemId As Integer) As Boolean
        ' Only direct links of the application menu are searched. Tag.Equals compares the boxed
        ' Tag with an Integer, so the option matches only when its Tag holds an Integer of that
        ' ID.
        Return window.MainApplicationMenu.ItemLinks.Any(Function(l) l.Item.Tag IsNot Nothing AndAlso l.Item.Tag.Equals(itemId))
    End Function

    ''' <summary>A top-level menu option (dbNIVMEN00), given to every user unless told otherwise.</summary>
    Private Shared Function NewOption(clave As String, Optional grant As Boolean = True) As Integer
        ' With no Parent the item is a top-level option. Insert returns the new ID, which InMenu
        ' later looks for in the Tags.
        Dim id As Integer = (New CLS_ITEMS With {.Clave = clave, .Opcion = "Opción " & clave, .Descripcion = "", .Activo = True, .Acceso = True}).Insert()
        ' grant defaults to True, so the option is visible in the menu for every user, LORVAVEX
        ' included.
        If grant Then MOD_FUNCIONES.AgregaOpcionaTodos(id)
        Return id
    End Function

    <Fact>
    Public Sub F12AddsAMenuOptionWithItsBookThatAppearsInTheMenu()
        ' The book is inserted straight into the System database. The batch ends in SELECT
        ' @@IDENTITY, so Rows(0)(0) is the new book's ID, and DES_BLOQ is the text the help dialog
        ' searches for.
        Dim book As Integer = CInt(db.Query("INSERT INTO dbCONF_BLOQ (DES_BLOQ, ESTATUS, FOL_INIT, INTERNO) VALUES ('Libro de F12', 'A', 1, 0) SELECT @@IDENTITY",
                                            PROCNASA.[GLOBAL].CONFIG.SystemConnectionString).Rows(0)(0))
        WithMainWindow(1,
            Sub(window, driver)
                driver.On(Of xESC100013)(
                    Sub(f)
                        ' Selects the root node before New so that the new option is created under
                        ' it. The steps then follow the order a user takes on the form.
                        f.MenuTreeView.SelectedNode = f.MenuTreeView.Nodes(0)
                        f.btnNuevo.PerformClick()
                        f.txtClave.Text = "AK-F12"
                        f.txtOpcion.Text = "Opción de F12"
                        ' FindStringExact matches the type's display text. If it were missing, the
                        ' index would be -1 and no type would be chosen.
                        f.cboTipo.SelectedIndex = f.cboTipo.FindStringExact(MOD_ACTION_TYPESx.BOOK)
                        ' F4 in the file box opens the book help of the type.
                        MainWindowData.PressKey(f.txtArchivo, Keys.F4)
                        ' The file box receives the book's ID as text, not its description.
                        ' ARCHIVO01 is checked against the same value below.
                        Assert.Equal(book.ToString, f.txtArchivo.Text)
                        f.btnGuardar.PerformClick()
                        ' Granting the option to all after saving is what lets it show in the menu
                        ' rebuilt when the dialog closes.
                        f.btnPermisoTodos.PerformClick()
                    End Sub).On(Of Forms.Generic.FRM_AyudaF4)(
                    Sub(help)
                        help.SearchText = "Libro de F12"
                        help.btnAceptar.PerformClick()
                    End Sub)
                MainWindowData.PressKey(window, Keys.F12)
                ' Exactly two forms, configuration first and then the help it opened. No message
                ' box may appear along the way.
                Assert.Equal({"xESC100013: Configuración del menú", "FRM_AyudaF4: Ayuda de Books"}, driver.Seen.ToArray)

                Dim item As DataRow = CLS_ITEMS.GetItemByClave_("AK-F12")
                Dim options As DataTable = CLS_ITEMS.GetItemOptions_(CInt(item("ID")), False)
                ' TIPO02 keeps the type chosen, and ARCHIVO01 keeps the book ID that F4 placed in
                ' the box.
                Assert.Equal(MOD_ACTION_TYPESx.BOOK, options.Rows(0)("TIPO02").ToString)
                Assert.Equal(book.ToString, options.Rows(0)("ARCHIVO01").ToString)
                ' The option is already in the menu after the dialog closed, with no reopening,
                ' which shows the window rebuilt it.
                Assert.True(InMenu(window, CInt(item("ID"))))
            End Sub)
    End Sub

    <Fact>
    Public Sub F12StoresTheFileOfAFileOptionAndKeepsItWhenTheFileIsGoneLater()
        Dim path As String = IO.Path.Combine(db.DataFolder, "manual.txt")
        IO.File.WriteAllText(path, "manual")
        ' No main window is opened here, so gUsuario is set by hand for the configuration form to
        ' read.
        PROCNASA.[GLOBAL].gUsuario = Classes.CLS_USUARIO.GetUsuarioByLogin_("LORVAVEX")
        Using f As New xESC100013, driver As New DialogDriver
            driver.Known(f)
            f.Show()
            ' Each call creates a new FILE-type option under the root and saves it while
            ' txtArchivo holds the path.
            Dim save As Action(Of String, String) =
                Sub(clave, archivo)
                    f.MenuTreeView.SelectedNode = f.MenuTreeView.Nodes(0)
                    f.btnNuevo.PerformClick()
                    f.txtClave.Text = clave
                    f.txtOpcion.Text = "Manual " & clave
                    f.cboTipo.SelectedIndex = f.cboTipo.FindStringExact(MOD_ACTION_TYPESx.FILE)
                    f.txtArchivo.Text = archivo
                    f.btnGuardar.PerformClick()
                End Sub
            ' The first save happens while the file exists, so its bytes are read then.
            save("AK-AR", path)
            IO.File.Delete(path)
            f.txtDescripcion.Text = "Sin el archivo a la mano"
            ' The file has now been deleted, and the option saved above is still the one shown.
            ' Saving again must keep the stored bytes and take the new description.
            f.btnGuardar.PerformClick()
            ' A new option pointing at the missing file is refused with a message box and is not
            ' stored.
            save("AK-AR2", path)
            Application.DoEvents()
            ' Single proves that the re-save of AK-AR showed nothing and that the only dialog was
            ' the refusal for AK-AR2, with its path in the text.
            Assert.Equal($"MessageBoxForm: Configuración del menú - No encuentro el archivo: {path}. Elíjalo con F4.", driver.Seen.Single)
        End Using
        Dim files As DataTable = CLS_ITEMS_FILE.GetAllFiles_(CInt(CLS_ITEMS.GetItemByClave_("AK-AR")("ID")))
        ' FILE01 holds the file's bytes. Decoded as ASCII they must give back "manual" even though
        ' the file is gone.
        Assert.Equal("manual", Text.Encoding.ASCII.GetString(CType(files.Rows(0)("FILE01"), Byte())))
        Assert.Equal("Sin el archivo a la mano", files.Rows(0)("DESCLG01").ToString)
        ' GetItemByClave_ gives Nothing for a key that was never saved.
        Assert.Null(CLS_ITEMS.GetItemByClave_("AK-AR2"))
    End Sub

    <Fact>
    Public Sub F2RemovingAPermissionHidesTheOptionFromTheMenu()
        Dim id As Integer = NewOption("AK-F2")
        WithMainWindow(1,
            Sub(window, driver)
                ' The option is granted to all, so it is in the menu from the start. The removal
                ' below is therefore what hides it.
                Assert.True(InMenu(window, id))
                driver.On(Of xESC100015)(
                    Sub(f)
                        f.cboSujeto.SelectedValue = "LORVAVEX"
                        ' FindNode searches from the root node for the item ID. The node starts
                        ' checked because of the grant to all.
                        Dim node As TreeNode = xESC100013.FindNode(f.MenuTreeView.Nodes(0), id)
                        Assert.True(node.Checked)
                        node.Checked = False
                        f.btnGuardar.PerformClick()
                    End Sub)
                MainWindowData.PressKey(window, Keys.F2)
                Assert.Equal({"xESC100015: Permisos del menú (Usuario)"}, driver.Seen.ToArray)
                Assert.False(InMenu(window, id))
                ' Select gives the user's row for this item. Indexing (0) requires that a row
                ' exists, and its PERMISO must now be false.
                Assert.False(CBool(CLS_ESTUDER.GetPermisosMenuByUsuario("LORVAVEX").Select("ID_ITEM=" & id)(0)("PERMISO")))
            End Sub)
    End Sub

    <Fact>
    Public Sub CtrlRAddsARibbonButtonThatAppearsInTheRibbon()
        Dim id As Integer = NewOption("AK-CR")
        Try
            WithMainWindow(1,
                Sub(window, driver)
                    driver.On(Of xESC100016)(
                        Sub(f)
                            ' Page, group and button are each created by New and then Save, in
                            ' that order, so each is created under the one saved before.
                            f.btnNuevaPagina.PerformClick()
                            f.txtDescripcion.Text = "Página AK"
                            f.btnGuardar.PerformClick()
                            f.btnNuevoGrupo.PerformClick()
                            f.txtDescripcion.Text = "Grupo AK"
                            f.btnGuardar.PerformClick()
                            f.btnNuevoBoton.PerformClick()
                            f.cboOpcion.SelectedValue = id
                            f.btnGuardar.PerformClick()
                            Assert.Equal("Opción AK-CR", f.RibbonTreeView.SelectedNode.Text)
                            ' TreeNode.Level counts from zero: root 0, page 1, group 2, so a
                            ' button has level 3.
                            Assert.Equal(3, f.RibbonTreeView.SelectedNode.Level)
                        End Sub)
                    MainWindowData.PressKey(window, Keys.Control Or Keys.R)
                    Assert.Equal({"xESC100016: Configuración del ribbon"}, driver.Seen.ToArray)
                    ' Single fails if another page carries the same text, which is why the Finally
                    ' deletes these rows.
                    Dim page As DevExpress.XtraBars.Ribbon.RibbonPage = window.RibbonControl.Pages.Cast(Of DevExpress.XtraBars.Ribbon.RibbonPage).Single(Function(p) p.Text = "Página AK")
                    Assert.Equal("Grupo AK", page.Groups(0).Text)
                    ' The button's Tag holds the option ID chosen in cboOpcion.
                    Assert.Equal(id, CInt(page.Groups(0).ItemLinks.Single.Item.Tag))
                End Sub)
        Finally
            ' The ribbon's other tests see only their own pages.
            db.Query($"DELETE FROM dbRIBBONCONF WHERE DESCRIPTION IN ('Página AK', 'Grupo AK') OR MENUOPTIONID = {id}")
        End Try
    End Sub

    <Fact>
    Public Sub F6OpensTheEBookMenuAndTheMenusAreRebuiltWhenItCloses()
        WithMainWindow(1,
            Sub(window, driver)
                ' Created after the window opened, so it is not yet in the menu. It can only
                ' appear through a rebuild.
                Dim id As Integer = NewOption("AK-F6")
                Assert.False(InMenu(window, id))
                ' The action checks that the eBOOK form really is shown while the driver handles
                ' it.
                driver.On(Of xEBM100012)(Sub(f) Assert.True(f.Visible))
                MainWindowData.PressKey(window, Keys.F6)
                Assert.Equal(1, driver.Seen.Count)
                Assert.StartsWith("xEBM100012", driver.Seen(0))
                ' The option appearing without a reopen shows the menus were rebuilt once the
                ' eBOOK form closed.
                Assert.True(InMenu(window, id))
            End Sub)
    End Sub

    <Fact>
    Public Sub OnlyNivel1UsersReachTheAdministrationKeys()
        ' Level 2. Since forms opened with Show are also recorded, an empty Seen means none of the
        ' four keys opened anything at all.
        WithMainWindow(2,
            Sub(window, driver)
                For Each key As Keys In {Keys.F12, Keys.F2, Keys.Control Or Keys.R, Keys.F6}
                    MainWindowData.PressKey(window, key)
                Next
                Assert.Empty(driver.Seen.ToArray)
            End Sub)
    End Sub

    <Fact>
    Public Sub PositionAndGroupPermissionsAreEditedLikeTheUsersAndSavedOverTheExistingOnes()
        ' A level-2 user with position 61 and group 62 is created in the Pass database, giving the
        ' two subjects edited below.
        db.Query("INSERT INTO dbUSUARIOS (LOGINPW, NOMBREPW, NIVELPW, INICPW, PUESTOPW, GRUPOPW) VALUES ('AKPUESTO', 'Puesto', 2, 'AKP', 61, 62)",
                 PROCNASA.[GLOBAL].CONFIG.PassConnectionString)
        ' An inactive menu holding one active option. The option's Parent makes its node a child
        ' of the menu's node.
        Dim menu As Integer = (New CLS_ITEMS With {.Clave = "AK-PG", .Opcion = "Menú AK", .Descripcion = "", .Activo = False, .Acceso = True}).Insert()
        Dim opt As Integer = (New CLS_ITEMS With {.Parent = menu, .Clave = "AK-PG.01", .Opcion = "Opción AK", .Descripcion = "", .Activo = True, .Acceso = True}).Insert()
        ' Checking an option by hand also checks the menu that holds it.
        Dim check As Action(Of xESC100015, Integer, Boolean) =
            Sub(f, code, value)
                ' The subject list holds the codes, and IndexOf compares with Equals, so the
                ' Integer code must equal the item. With no match the index is -1 and no subject
                ' is chosen.
                f.cboSujeto.SelectedIndex = f.cboSujeto.Items.IndexOf(code)
                Dim node As TreeNode = xESC100013.FindNode(f.MenuTreeView.Nodes(0), opt)
                node.Checked = value
                ' Setting Checked from code raises AfterCheck with TreeViewAction.Unknown. Calling
                ' the protected OnAfterCheck with ByMouse makes the form's handlers see a check
                ' done by hand.
                GetType(TreeView).GetMethod("OnAfterCheck", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.MenuTreeView, {New TreeViewEventArgs(node, TreeViewAction.ByMouse)})
                f.btnGuardar.PerformClick()
            End Sub
        WithMainWindow(1,
            Sub(window, driver)
                ' Position 61 checks the option, which also checks its menu. Unchecking it again
                ' then leaves the menu checked. Group 62 checks both.
                driver.On(Of xESC100015)(Sub(f) check(f, 61, True))
                ' Opens the permissions form in the given mode directly rather than through F2.
                ' The caption shows the mode.
                window.PerformMenuPermitionForm(xESC100015.PermitionMode.Puesto)
                driver.On(Of xESC100015)(Sub(f) check(f, 61, False))
                window.PerformMenuPermitionForm(xESC100015.PermitionMode.Puesto)
                driver.On(Of xESC100015)(Sub(f) check(f, 62, True))
                window.PerformMenuPermitionForm(xESC100015.PermitionMode.Grupo)
                Assert.Equal({"xESC100015: Permisos del menú (Puesto)", "xESC100015: Permisos del menú (Puesto)", "xESC100015: Permisos del menú (Grupo)"}, driver.Seen.ToArray)
            End Sub)

        Dim rows As DataTable = (New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MenuPermitions).GetAllUserPermitionsV2("AKP", 61, 62)
        ' Rows.Find needs the returned table to have a primary key. The menu is not granted to
        ' user AKP, is still granted to position 61 and is granted to group 62.
        Assert.Equal({False, True, True}, {"Permiso", "Permiso2", "Permiso3"}.Select(Function(c) CBool(rows.Rows.Find(menu)(c))).ToArray)
        ' The option ends unchecked for position 61 after the second save and checked only for
        ' group 62.
        Assert.Equal({False, False, True}, {"Permiso", "Permiso2", "Permiso3"}.Select(Function(c) CBool(rows.Rows.Find(opt)(c))).ToArray)
        ' After two saves for position 61 there is still one row for the option, so the second
        ' save replaced the first.
        Assert.Equal(1, db.Query("SELECT * FROM dbPERMITPUESTO WHERE PUESTOPW=61 AND ID_ITEM=" & opt).Rows.Count)
    End Sub

    <Fact>
    Public Sub SubsetAndOlapCubeHelpsTellTheUserTheyHaveNoDataSource()
        ' Text and Tag are set beforehand, so the checks at the end show the helps left the box
        ' untouched.
        Dim box As New TextBox With {.Text = "x", .Tag = "y"}
        Using driver As New DialogDriver
            For Each tipo As String In {MOD_ACTION_TYPESx.SUBSET, "OLAPCUBE"}
                ' The third argument 0 and Nothing are passed as they are. Each type's help only
                ' shows a message box.
                CLS_MENU_CONF_COMMON.getHelp(box, tipo, 0, Nothing)
            Next
            ' The driver has no actions registered, so each message box is only recorded and
            ' closed.
            Assert.Equal(2, driver.Seen.Count)
            Assert.StartsWith("MessageBoxForm: Ayuda de Subconjuntos - La ayuda de subconjuntos no tiene origen de datos", driver.Seen(0))
            Assert.StartsWith("MessageBoxForm: Ayuda de Cubos de Datos - La ayuda de cubos de datos no tiene origen de datos", driver.Seen(1))
        End Using
        Assert.Equal("x", box.Text)
        Assert.Equal("y", box.Tag)
    End Sub
End Class
