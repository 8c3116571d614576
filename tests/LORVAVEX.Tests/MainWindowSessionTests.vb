Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Reflection
Imports DevExpress.XtraNavBar
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.WinForms.ABCP.Forms

''' <summary>
''' The main window's own jobs, each from its entry in the open window: shortcuts, password
''' change, bitácora, about, close = log out and login, project switch with F9.
''' </summary>
<Collection("SqlServer")>
Public Class MainWindowSessionTests
    Private ReadOnly db As SqlServerFixture

    Public Sub New(fixture As SqlServerFixture)
        db = fixture
        SqlServerFixture.UseConfig([GLOBAL].CONFIG)
    End Sub

    ''' <summary>
    ''' Calls the protected OnKeyDown through reflection, so the window's key handling runs as if
    ''' the key had been pressed. Pump then lets the work it starts, such as dialogs, run before the
    ''' test looks.
    ''' </summary>
    Private Shared Sub Key(w As xESM100010, keys As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w, {New KeyEventArgs(keys)})
        MainWindowData.Pump()
    End Sub

    ''' <summary>"caption: message" of the MessageBoxes seen, without the caption.</summary>
    Private Shared Function Messages(answers As ModalAnswerer) As List(Of String)
        ' For example, "Información: Proyecto seleccionado correctamente." becomes "Proyecto
        ' seleccionado correctamente.", and the login's "Acceso al sistema: " becomes "". Only the
        ' first ": " splits the entry, so a colon inside the message is kept.
        Return answers.Seen.Select(Function(s) s.Substring(s.IndexOf(": ") + 2)).ToList
    End Function

    Private Shared Function Shortcuts(w As xESM100010) As List(Of String)
        ' Returns the captions in the order the group holds its links. The tests compare them with
        ' lists in name order.
        Return w.UserShortcutNavBarGroup.ItemLinks.Cast(Of NavBarItemLink).Select(Function(l) l.Item.Caption).ToList
    End Function

    ''' <summary>Right-clicks the shortcut in the (expanded) nav bar, as the user does before the context menu.</summary>
    Private Shared Sub RightClickShortcut(w As xESM100010, caption As String)
        Dim bar As NavBarControl = w.UserShortcutNavBarControl
        ' Expanding the pane makes the per-link child controls exist, which the search below
        ' needs.
        bar.OptionsNavPane.NavPaneState = NavPaneState.Expanded
        MainWindowData.Pump()
        ' Finds the control whose Tag is the link with that caption. Descendants searches the
        ' whole control tree because these controls can be nested.
        Dim target As Control = Descendants(bar).First(Function(c) TypeOf c.Tag Is NavBarItemLink AndAlso CType(c.Tag, NavBarItemLink).Caption = caption)
        ' A point 3 pixels inside the target is mapped from screen to bar coordinates, because
        ' OnMouseUp expects a point relative to the bar.
        Dim pt As Point = bar.PointToClient(target.PointToScreen(New Point(3, 3)))
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, {New MouseEventArgs(MouseButtons.Right, 1, pt.X, pt.Y, 0)})
        ' Once the right-click has run, the context menu is closed so the test can click its items
        ' directly with PerformClick.
        w.UserShortcutContextMenuStrip.Close()
    End Sub

    Private Shared Function Descendants(c As Control) As IEnumerable(Of Control)
        ' Recursive and depth-first: each child comes before its own children.
        Return c.Controls.Cast(Of Control).SelectMany(Function(child) {child}.Concat(Descendants(child)))
    End Function

    ''' <summary>Answers the shortcut dialog: name and either the menu option or the file.</summary>
    Private Shared Function ShortcutAnswer(name As String, menuOption As String, file As String) As Func(Of Form, Boolean)
        ' Returns False for any other form so that ModalAnswerer handles it its usual way. With
        ' menuOption Nothing, the answer fills in the file instead of a menu option.
        Return Function(f)
                   Dim dialog As ESTUDER.frmConfigAccesoDirecto = TryCast(f, ESTUDER.frmConfigAccesoDirecto)
                   If dialog Is Nothing Then Return False
                   dialog.NombreTextBox.Text = name
                   If menuOption IsNot Nothing Then
                       dialog.OpcionRadioButton.Checked = True
                       dialog.OpcionComboBox.SelectedItem = menuOption
                   Else
                       dialog.ArchivoRadioButton.Checked = True
                       dialog.ArchivoTextBox.Text = file
                   End If
                   dialog.GuardarButton.PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub NewShortcutsFromTheNavBarLinkAndTheContextMenu()
        ' A real file is created so that the file shortcut has something to build its icon from;
        ' ICONO is checked below.
        Dim file As String = Path.Combine(db.DataFolder, "informe.txt")
        IO.File.WriteAllText(file, "informe")
        ' The second argument keeps each test's data apart. In the About test it appears in the
        ' user name, as "Usuario 55".
        Using data As New MainWindowData(db, "51")
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                ' To a menu option the user may run, from the "Agregar Acceso Directo" link.
                Using answers As New ModalAnswerer(ShortcutAnswer("Reporte mensual", "Reportes", Nothing))
                    w.AddShortcutNavBarItem.Links(0).PerformClick()
                    MainWindowData.Pump()
                End Using
                ' To a file, from the nav bar's context menu.
                Using answers As New ModalAnswerer(ShortcutAnswer("Informe", Nothing, file))
                    w.NuevoAccesoDirectoToolStripMenuItem.PerformClick()
                    MainWindowData.Pump()
                End Using
                ' "Mis facturas" is a shortcut that already existed for this user; the two new
                ' ones are listed around it in name order.
                Assert.Equal({"Informe", "Mis facturas", "Reporte mensual"}, Shortcuts(w))
                ' ORDER BY NOMBRE fixes the row order: row 0 is "Informe", row 1 is "Mis facturas"
                ' and row 2 is "Reporte mensual".
                Dim rows As DataTable = db.Query($"SELECT NOMBRE, IDFILE, ARCHIVO, FILENAME, ICONO FROM dbACCESODIRECTO WHERE USUARIO = '{data.Login}' ORDER BY NOMBRE")
                Assert.Equal(file, rows.Rows(0)("ARCHIVO").ToString)
                Assert.Equal("informe.txt", rows.Rows(0)("FILENAME").ToString)
                Assert.False(IsDBNull(rows.Rows(0)("ICONO")))
                ' A menu-option shortcut keeps the item id in IDFILE and has no icon, while a file
                ' shortcut keeps its path, its file name and an icon.
                Assert.Equal(data.Reportes, CInt(rows.Rows(2)("IDFILE")))
                Assert.True(IsDBNull(rows.Rows(2)("ICONO")))
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OpenPropertiesAndDeleteFromTheShortcutsContextMenu()
        Dim script As String = Path.Combine(db.DataFolder, "abre.sh")
        Dim output As String = script & ".out"
        ' A shell script that writes a marker file when it runs, made executable with chmod.
        ' Opening the shortcut is then seen as the marker appearing, which needs sh and chmod on
        ' the host.
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo abierto > """ & output & """" & vbLf)
        Process.Start("chmod", "+x """ & script & """").WaitForExit()
        Using data As New MainWindowData(db, "52")
            ' Both shortcuts are inserted straight into the table with IDFILE 0, as file
            ' shortcuts. The second one points to a path that does not exist.
            db.Query($"INSERT INTO dbACCESODIRECTO (NOMBRE, DESCRIPCION, ARCHIVO, FILENAME, IDFILE, USUARIO) VALUES ('Programa', '', '{script}', 'abre.sh', 0, '{data.Login}')")
            db.Query($"INSERT INTO dbACCESODIRECTO (NOMBRE, DESCRIPCION, ARCHIVO, FILENAME, IDFILE, USUARIO) VALUES ('Perdido', '', '/no/existe/plano.pdf', 'plano.pdf', 0, '{data.Login}')")
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                ' Abrir starts the file; a file that is not there gives the message.
                Using answers As New ModalAnswerer
                    RightClickShortcut(w, "Programa")
                    w.AbrirToolStripMenuItem.PerformClick()
                    ' The script runs in a separate process, so the test waits up to 100 short
                    ' pumps for the marker instead of checking once.
                    For i As Integer = 1 To 100
                        If IO.File.Exists(output) Then Exit For
                        MainWindowData.Pump(1)
                    Next
                    Assert.True(IO.File.Exists(output))
                    RightClickShortcut(w, "Perdido")
                    w.AbrirToolStripMenuItem.PerformClick()
                    MainWindowData.Pump()
                    Assert.Equal({"No encuentro el archivo: /no/existe/plano.pdf. Verifique que el archivo exista o que tenga acceso."}, Messages(answers))
                End Using

                ' Propiedades: the dialog shows the shortcut and saves the change.
                Dim shown As String = Nothing
                Dim rename As Func(Of Form, Boolean) = ShortcutAnswer("Plano perdido", Nothing, "/no/existe/plano2.pdf")
                ' Wraps the rename answer to record the path the dialog showed before it is
                ' changed.
                Using answers As New ModalAnswerer(Function(f)
                                                       If TypeOf f Is ESTUDER.frmConfigAccesoDirecto Then shown = CType(f, ESTUDER.frmConfigAccesoDirecto).ArchivoTextBox.Text
                                                       Return rename(f)
                                                   End Function)
                    RightClickShortcut(w, "Perdido")
                    w.PropiedadesToolStripMenuItem.PerformClick()
                    MainWindowData.Pump()
                End Using
                ' The dialog opened with the stored path of the shortcut that was right-clicked.
                Assert.Equal("/no/existe/plano.pdf", shown)
                Assert.Equal({"Mis facturas", "Plano perdido", "Programa"}, Shortcuts(w))
                ' FILENAME is taken again from the new path, so it changes along with ARCHIVO.
                Assert.Equal("plano2.pdf", db.Query($"SELECT FILENAME FROM dbACCESODIRECTO WHERE NOMBRE = 'Plano perdido' AND USUARIO = '{data.Login}'").Rows(0)(0).ToString)

                ' Borrar.
                Using answers As New ModalAnswerer
                    RightClickShortcut(w, "Programa")
                    w.BorrarToolStripMenuItem.PerformClick()
                    MainWindowData.Pump()
                    Assert.Equal({"Acceso directo eliminado correctamente"}, Messages(answers))
                End Using
                Assert.Equal({"Mis facturas", "Plano perdido"}, Shortcuts(w))
                Assert.Equal(0, db.Query($"SELECT * FROM dbACCESODIRECTO WHERE NOMBRE = 'Programa' AND USUARIO = '{data.Login}'").Rows.Count)
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ChangePasswordFromTheApplicationMenu()
        Using data As New MainWindowData(db, "53")
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                ' A wrong current password and a confirmation that differs are refused in the dialog.
                Dim refusals As New List(Of String)
                Dim steps As Integer = 0
                ' This is called each time the dialog appears. Step 1 gives a wrong current
                ' password and step 2 a confirmation that differs; step 3 is valid. From step 2
                ' on, the label holds the refusal from the attempt before, so refusals collects
                ' the messages for attempts 1 and 2.
                Dim answer As Func(Of Form, Boolean) =
                    Function(f)
                        Dim dialog As xChangePassword = TryCast(f, xChangePassword)
                        If dialog Is Nothing Then Return False
                        steps += 1
                        If steps > 1 Then refusals.Add(dialog.MensajeLabel.Text)
                        dialog.ActualTextBox.Text = If(steps = 1, "mala", data.Password)
                        dialog.NuevaTextBox.Text = "nueva"
                        dialog.ConfirmarTextBox.Text = If(steps = 2, "otra", "nueva")
                        dialog.AceptarButton.PerformClick()
                        Return True
                    End Function
                Using answers As New ModalAnswerer(answer)
                    w.ChangePasswordBarButtonItem.PerformClick()
                    MainWindowData.Pump()
                    Assert.Equal({"La contraseña actual no es correcta.", "La confirmación no coincide con la nueva contraseña."}, refusals)
                    ' Empty messages are dropped; the success message must be the only one with
                    ' text.
                    Assert.Equal({"La contraseña se cambió correctamente."}, Messages(answers).Where(Function(m) m <> ""))
                End Using
                ' The change must reach both the database (the new password logs in and the old
                ' one does not) and the user held in memory.
                Assert.True(Classes.CLS_USUARIO.ExistUsuario_(data.Login, "nueva"))
                Assert.False(Classes.CLS_USUARIO.ExistUsuario_(data.Login, data.Password))
                Assert.Equal("nueva", [GLOBAL].gUsuario.Password)

                ' The legacy path (ForceUseOldEncrypt) stores it the same way.
                [GLOBAL].ForceUseOldEncrypt = True
                steps = 2
                answer = Function(f)
                             Dim dialog As xChangePassword = TryCast(f, xChangePassword)
                             If dialog Is Nothing Then Return False
                             dialog.ActualTextBox.Text = "nueva"
                             dialog.NuevaTextBox.Text = "antigua"
                             dialog.ConfirmarTextBox.Text = "antigua"
                             dialog.AceptarButton.PerformClick()
                             Return True
                         End Function
                Using answers As New ModalAnswerer(answer)
                    w.ChangePasswordBarButtonItem.PerformClick()
                    MainWindowData.Pump()
                End Using
                ' A password stored through the old path is checked the same way ExistUsuario_
                ' checks the new one.
                Assert.True(Classes.CLS_USUARIO.ExistUsuario_(data.Login, "antigua"))
                Assert.Equal("antigua", [GLOBAL].gUsuario.Password)
            Finally
                [GLOBAL].ForceUseOldEncrypt = False
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheBitacoraListsTheAuditLog()
        Using data As New MainWindowData(db, "54")
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                Dim rows As New List(Of String)
                ' Reads each grid row as "user type description" while the viewer is open, then
                ' returns False, as for forms it does not handle.
                Using answers As New ModalAnswerer(Function(f)
                                                       Dim viewer As ESTUDER.xESC100014 = TryCast(f, ESTUDER.xESC100014)
                                                       If viewer Is Nothing Then Return False
                                                       For Each r As DataGridViewRow In viewer.BitacoraDataGridView.Rows
                                                           rows.Add($"{r.Cells("Usuario").Value} {r.Cells("Tipo").Value} {r.Cells("Descripción").Value}")
                                                       Next
                                                       Return False
                                                   End Function)
                    w.BitacoraBarButtonItem.PerformClick()
                    MainWindowData.Pump()
                End Using
                ' Opening the window logs the user in, which writes an "Entrada" entry with "ENTRA
                ' AL SISTEMA" under the current user's id.
                Assert.Contains($"{[GLOBAL].gUsuario.ID} Entrada ENTRA AL SISTEMA", rows)
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramVersionUserAndProject()
        Using data As New MainWindowData(db, "55")
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                Using answers As New ModalAnswerer
                    w.ProgramInfoBarButtonItem.PerformClick()
                    MainWindowData.Pump()
                    ' A single message: the program name, the version from the window's assembly,
                    ' a blank line, then the user as login and name and the project as code and
                    ' name.
                    Assert.Equal({$"Acerca de este programa: LORVAVEX{vbCrLf}Versión {GetType(xESM100010).Assembly.GetName.Version}{vbCrLf}{vbCrLf}" &
                                  $"Usuario: {data.Login} - Usuario 55{vbCrLf}Proyecto: {data.Project} - PRUEBAS"}, answers.Seen)
                End Using
            Finally
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ClosingLogsOutAndALoginReloadsTheWindowForThatUser()
        Using data As New MainWindowData(db, "56")
            ' dbUSUARIOS is reached through the users connection (PassConnectionString), not the
            ' Estuder one.
            Dim pass As String = [GLOBAL].CONFIG.PassConnectionString
            ' Another user, who by its position may run only Compras > Pedidos.
            db.Query($"INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW, PUESTOPW, GRUPOPW, SESIONESPW) VALUES ('{data.Login}B', 'otra', 'Otro usuario', 2, '{data.Iniciales}B', {data.Puesto}, 0, 0)", pass)
            ' The first user is kept so that its exit record and its session count can be checked
            ' after the switch.
            Dim first As Classes.CLS_USUARIO = [GLOBAL].gUsuario
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                Dim offered As String = Nothing
                ' The login dialog comes prefilled with the current login, which is saved in
                ' offered. The answer then logs in as the second user.
                Using answers As New ModalAnswerer(Function(f)
                                                       Dim login As xLogin = TryCast(f, xLogin)
                                                       If login Is Nothing Then Return False
                                                       offered = login.Login
                                                       login.Login = data.Login & "B"
                                                       login.PasswordTextBox.Text = "otra"
                                                       login.AceptarButton.PerformClick()
                                                       Return True
                                                   End Function)
                    w.ExitBarButtonItem.PerformClick()
                    MainWindowData.Pump()
                End Using
                Assert.Equal(data.Login, offered)
                ' After the exit, the window stays open and reloads for the new user.
                Assert.True(w.Visible)
                Assert.Equal(data.Login & "B", [GLOBAL].gUsuario.Login)
                Assert.Equal($"{data.Login}B - Otro usuario", w.blblUsuario.Caption)
                ' MenuTree shows child entries with two leading spaces. Only the Compras > Pedidos
                ' branch appears next to the fixed Miscelaneos and Salir entries.
                Assert.Equal({"&A. Compras", "  &A. Pedidos", "&W. Miscelaneos", "  &A. Cambiar Contraseña", "  &B. Acerca de este programa", "  C. Bitácora", "&Z. Salir"}, MainWindowData.MenuTree(w))
                ' One exit is recorded for the first user and one entry in total. The session
                ' counter goes back to 0 for the first user and is 1 for the second.
                Assert.Equal(1, db.Query($"SELECT * FROM dbBITACORA WHERE IDUSUARIO = {first.ID} AND DESCRIPCION = 'SALIDA DEL SISTEMA'").Rows.Count)
                Assert.Equal(1, data.BitacoraOf("ENTRA AL SISTEMA"))
                Assert.Equal(0, CInt(db.Query($"SELECT SESIONESPW FROM dbUSUARIOS WHERE ID = {first.ID}", pass).Rows(0)(0)))
                Assert.Equal(1, CInt(db.Query($"SELECT SESIONESPW FROM dbUSUARIOS WHERE ID = {[GLOBAL].gUsuario.ID}", pass).Rows(0)(0)))
            Finally
                MainWindowData.Close(w)
                ' The second user is deleted in the Finally so that a new run does not meet a
                ' duplicate login.
                db.Query($"DELETE FROM dbUSUARIOS WHERE LOGINPW = '{data.Login}B'", pass)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AltZWithACancelledLoginOrTheDirectoryLoginLetsTheWindowClose()
        Dim folder As String = Environment.CurrentDirectory
        Using data As New MainWindowData(db, "57")
            ' Alt+Z: the exit is recorded and the login offered; cancelled, the window closes.
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                Using answers As New ModalAnswerer
                    Key(w, Keys.Alt Or Keys.Z)
                    ' With no answer function, the login dialog ("Acceso al sistema" with an empty
                    ' message) is seen and not accepted, which cancels it.
                    Assert.Equal({"Acceso al sistema: "}, answers.Seen)
                End Using
                ' The test accepts either end state after the cancelled login: disposed or only
                ' hidden.
                Assert.True(w.IsDisposed OrElse Not w.Visible)
                Assert.Equal(1, data.BitacoraOf("SALIDA DEL SISTEMA"))
            Finally
                MainWindowData.Close(w)
            End Try

            ' Started with the directory login (the ActiveDirectory.login file): closing ends without a login.
            Dim work As String = Path.Combine(db.DataFolder, "ad57")
            Directory.CreateDirectory(work)
            ' An ActiveDirectory.login file in the working directory puts the window in the mode
            ' where ForceExitForm is set.
            IO.File.WriteAllText(Path.Combine(work, "ActiveDirectory.login"), "")
            Environment.CurrentDirectory = work
            w = MainWindowData.Open()
            Try
                Assert.True(w.ForceExitForm)
                Using answers As New ModalAnswerer
                    w.ExitBarButtonItem.PerformClick()
                    MainWindowData.Pump()
                    ' In that mode no dialog appears at all when the window closes.
                    Assert.Empty(answers.Seen)
                End Using
                Assert.True(w.IsDisposed OrElse Not w.Visible)
                ' The count is 2 because both opens in this test belong to the same user.
                Assert.Equal(2, data.BitacoraOf("SALIDA DEL SISTEMA"))
            Finally
                Environment.CurrentDirectory = folder
                MainWindowData.Close(w)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A second project for the switch: its databases on the same server (created from the program's
    ''' schema scripts), the user with the same login, one menu item granted to it, listed with the current
    ''' project in Proyectos.xml beside the configuration.
    ''' </summary>
    Private Function SecondProject(data As MainWindowData, code As Integer) As MINETRA.CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo
        Dim config As BusinessLayer.CLS_Config99 = [GLOBAL].CONFIG
        ' With code 958 the databases are Estuder958, Pass958 and System958, all on the current
        ' server with the current credentials.
        Dim names As String() = {$"Estuder{code}", $"Pass{code}", $"System{code}"}
        For i As Integer = 0 To 2
            ' The stand-in keeps each database as <name>.db in its data folder; an empty file is an empty database.
            IO.File.WriteAllBytes(Path.Combine(db.DataFolder, names(i) & ".db"), {})
            Dim conn As String = $"Data Source={config.Server};Initial Catalog={names(i)};User ID={config.UserId};Password={config.Password}"
            ' Each database is built from the matching schema script under the repository root:
            ' Estuder.sql, Pass.sql and System.sql, in that order.
            Dim script As String = IO.File.ReadAllText(Path.Combine(db.Root, "003_LORVAVEX", "src", "Database", {"Estuder", "Pass", "System"}(i) & ".sql"))
            ' GO separates batches for client tools and is not a T-SQL statement, so the script is
            ' split on lines holding only GO. Multiline makes ^ and $ match at each line. Empty
            ' pieces are skipped.
            For Each batch As String In System.Text.RegularExpressions.Regex.Split(script, "^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline)
                If batch.Trim <> "" Then db.Query(batch, conn)
            Next
        Next
        ' Proyectos.xml is a DataSet named Proyectos with a PROYECTO table. It lists the current
        ' project and the new one, each with its server, database names and credentials.
        Dim projects As New DataSet("Proyectos")
        Dim table As DataTable = projects.Tables.Add("PROYECTO")
        For Each column As String In {"Id", "Name", "Server", "DbEstuder", "DbPass", "DbSystem", "UserId", "Password"}
            table.Columns.Add(column)
        Next
        table.Rows.Add(data.Project, "PRUEBAS", config.Server, config.DbEstuder, config.DbPass, config.DbSystem, config.UserId, config.Password)
        table.Rows.Add(code, "SEGUNDO", config.Server, names(0), names(1), names(2), config.UserId, config.Password)
        projects.WriteXml(Path.Combine(db.DataFolder, "Proyectos.xml"))

        ' This configuration exists only in memory and is never saved. It supplies the connection
        ' strings for the second project's databases.
        Dim second As New BusinessLayer.CLS_Config99("x", db.DataFolder) With {.Server = config.Server, .DbEstuder = names(0), .DbPass = names(1), .DbSystem = names(2), .UserId = config.UserId, .Password = config.Password}
        ' The user gets the same login, password and initials in the second Pass database, so the
        ' switch can find the user there.
        db.Query($"INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW, SESIONESPW) VALUES ('{data.Login}', '{data.Password}', 'Usuario en el segundo', 2, '{data.Iniciales}', 0)", second.PassConnectionString)
        ' The insert and SELECT @@IDENTITY run in one batch, so the new item's id comes back as
        ' the first cell.
        Dim item As Integer = CInt(db.Query("INSERT INTO dbNIVMEN00 (IDPADRE00, CLAVES00, OPCION00, DESCRI00, ACTIVA00, ACCESO00, PERMIT00, SISTEM00) VALUES (0, '01', 'Proyecto dos', 'x', 1, 1, 0, 0); SELECT @@IDENTITY",
                                            second.EstuderConnectionString).Rows(0)(0))
        db.Query($"INSERT INTO dbPERMITMENU (INICPW, ID_ITEM, PERMISO) VALUES ('{data.Iniciales}', {item}, 1)", second.EstuderConnectionString)
        ' Id and Name match the second row written to Proyectos.xml.
        Return New MINETRA.CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo With {.Id = code, .Name = "SEGUNDO"}
    End Function

    ''' <summary>Answers F9: Sí (project) or No (licence), then picks the project in xESP110011 and says Yes to an upgrade.</summary>
    Private Shared Function SwitchAnswer(project As Boolean, projectName As String, serial As String) As Func(Of Form, Boolean)
        Return Function(f)
                   ' Each dialog is recognised by its caption or its type. "Proyecto o licencia"
                   ' is answered Yes for a project and No for a licence, "Pregunta" (the upgrade
                   ' question) gets Yes, and any other form returns False.
                   If f.Text = "Proyecto o licencia" Then
                       f.DialogResult = If(project, DialogResult.Yes, DialogResult.No)
                   ElseIf f.Text = "Pregunta" Then
                       f.DialogResult = DialogResult.Yes
                   ElseIf TypeOf f Is ESTUDER.xESP110011 Then
                       Dim dialog As ESTUDER.xESP110011 = CType(f, ESTUDER.xESP110011)
                       ' FindIndex gives -1 if no project has that name, which leaves nothing
                       ' selected.
                       dialog.ProyectosListBox.SelectedIndex = dialog.Projects.FindIndex(Function(p) p.Name = projectName)
                       dialog.AceptarButton.PerformClick()
                   ElseIf f.Text = "Selección de licencia" Then
                       ' In the licence dialog the serial goes into its first TextBox, and its
                       ' accept button is clicked.
                       f.Controls.OfType(Of TextBox).First.Text = serial
                       f.AcceptButton.PerformClick()
                   Else
                       Return False
                   End If
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub F9SwitchesToAnotherProjectUpgradingItsDatabases()
        Dim original As BusinessLayer.CLS_Config99 = [GLOBAL].CONFIG
        Using data As New MainWindowData(db, "58")
            Dim second = SecondProject(data, 958)
            ' The permission to enter project 958 is kept in the original users database, for
            ' these initials.
            db.Query($"INSERT INTO dbPERMITPROY (INICPW, ID_PROYECTO) VALUES ('{data.Iniciales}', 958)", original.PassConnectionString)
            ' The second project's databases are of an older version, without the shortcuts table.
            Dim estuder2 As String = $"Data Source={original.Server};Initial Catalog=Estuder958;User ID={original.UserId};Password={original.Password}"
            ' Setting an older version and dropping the shortcuts table makes the second project
            ' look out of date, so the switch has to ask about the upgrade and then run it.
            db.Query("UPDATE dbPRODUCTINFO SET ESTUDERVERSION = '5.2.7.0'; DROP TABLE dbACCESODIRECTO", estuder2)
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                Using answers As New ModalAnswerer(SwitchAnswer(True, "SEGUNDO", Nothing))
                    Key(w, Keys.F9)
                    ' The captions must come in this order: the choice, the project picker, the
                    ' upgrade question and the final information.
                    Assert.Equal({"Proyecto o licencia", "Selección de proyecto", "Pregunta", "Información"}, answers.Seen.Select(Function(s) s.Substring(0, s.IndexOf(": "))))
                    Assert.Equal("Proyecto seleccionado correctamente.", Messages(answers).Last)
                End Using
                Dim config As BusinessLayer.CLS_Config99 = [GLOBAL].CONFIG
                Assert.Equal(958, config.ProjectCode)
                Assert.Equal("SEGUNDO", config.ProjectName)
                ' CONN_STRING_SIST now equals the Estuder958 connection string built above.
                Assert.Equal(estuder2, config.CONN_STRING_SIST)
                ' Reading the configuration back from disk shows that the switch was saved, not
                ' only held in memory.
                Dim saved As New BusinessLayer.CLS_Config99("Lorvavex", db.DataFolder)
                saved.Read()
                Assert.Equal(958, saved.ProjectCode)
                Assert.Equal("Pass958", saved.DbPass)
                Assert.Equal("Proyecto: SEGUNDO", w.blblProyecto.Caption)
                ' The menu now comes from the second project: only the one item granted in
                ' SecondProject, next to the fixed entries.
                Assert.Equal({"&A. Proyecto dos", "&W. Miscelaneos", "  &A. Cambiar Contraseña", "  &B. Acerca de este programa", "  C. Bitácora", "&Z. Salir"}, MainWindowData.MenuTree(w))
                ' Upgraded: the table is back and the version recorded.
                Assert.Equal("5.2.7.5", db.Query("SELECT ESTUDERVERSION FROM dbPRODUCTINFO", estuder2).Rows(0)(0).ToString)
                Assert.Equal(0, db.Query("SELECT * FROM dbACCESODIRECTO", estuder2).Rows.Count)
                ' The entry is logged in the new project's Estuder database and the exit in the
                ' original one.
                Assert.Equal(1, db.Query($"SELECT * FROM dbBITACORA WHERE IDUSUARIO = {[GLOBAL].gUsuario.ID} AND DESCRIPCION = 'ENTRA AL SISTEMA'", estuder2).Rows.Count)
                Assert.Equal(1, db.Query($"SELECT * FROM dbBITACORA WHERE IDUSUARIO = {[GLOBAL].gUsuario.ID} AND DESCRIPCION = 'SALIDA DEL SISTEMA'", original.EstuderConnectionString).Rows.Count)

                ' The licence choice goes to the licence service, which is not there for this program: refused.
                Using answers As New ModalAnswerer(SwitchAnswer(False, Nothing, "SERIE-1"))
                    Key(w, Keys.F9)
                    Assert.StartsWith("No fue posible seleccionar la licencia:", Messages(answers).Last)
                End Using
                ' After the refused licence, the serial stays empty.
                Assert.Equal("", [GLOBAL].CONFIG.LicenseSerial)
            Finally
                ' The original configuration is restored both in memory and on disk, and
                ' Proyectos.xml is deleted, so the next tests start from the single project.
                MainWindowData.Close(w)
                SqlServerFixture.UseConfig(original)
                original.Save()
                IO.File.Delete(Path.Combine(db.DataFolder, "Proyectos.xml"))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SwitchingWithoutPermissionOrWithoutALoginThereIsRefused()
        Dim original As BusinessLayer.CLS_Config99 = [GLOBAL].CONFIG
        Using data As New MainWindowData(db, "59")
            Dim second = SecondProject(data, 959)
            Dim w As xESM100010 = MainWindowData.Open()
            Try
                ' No permission to the project.
                Using answers As New ModalAnswerer(SwitchAnswer(True, "SEGUNDO", Nothing))
                    Key(w, Keys.F9)
                    Assert.Equal("No tiene permiso para entrar a este proyecto, por favor contacte a su administrador del sistema.", Messages(answers).Last)
                End Using
                ' Assert.Same checks that the global configuration is still the very same object,
                ' not just an equal copy.
                Assert.Same(original, [GLOBAL].CONFIG)

                ' Permission, but the login is not in the project: the login for that project is offered; cancelled.
                db.Query($"INSERT INTO dbPERMITPROY (INICPW, ID_PROYECTO) VALUES ('{data.Iniciales}', 959)", original.PassConnectionString)
                db.Query($"DELETE FROM dbUSUARIOS WHERE LOGINPW = '{data.Login}'", $"Data Source={original.Server};Initial Catalog=Pass959;User ID={original.UserId};Password={original.Password}")
                Using answers As New ModalAnswerer(SwitchAnswer(True, "SEGUNDO", Nothing))
                    ' ChangeToProject is called directly, without the F9 dialogs before it.
                    w.ChangeToProject(second)
                    ' The refusal comes first. The empty message belongs to the login dialog for
                    ' that project, left unanswered, so it is cancelled.
                    Assert.Equal({$"No puede cambiarse a ese proyecto debido a que su usuario [{data.Login}] no ha sido dado de alta en ese proyecto.", ""}, Messages(answers))
                    Assert.Equal("Acceso al sistema: ", answers.Seen.Last)
                End Using
                ' After the cancelled login the configuration object, the logged-in user and the
                ' project code are all unchanged.
                Assert.Same(original, [GLOBAL].CONFIG)
                Assert.Equal(data.Login, [GLOBAL].gUsuario.Login)
                Assert.Equal(data.Project, [GLOBAL].CONFIG.ProjectCode)
            Finally
                MainWindowData.Close(w)
                SqlServerFixture.UseConfig(original)
                original.Save()
                IO.File.Delete(Path.Combine(db.DataFolder, "Proyectos.xml"))
            End Try
        End Using
    End Sub
End Class
