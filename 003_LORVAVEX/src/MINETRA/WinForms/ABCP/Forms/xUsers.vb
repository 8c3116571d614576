Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes

Namespace MINETRA.WinForms.ABCP.Forms
    ''' <summary>
    ''' The users of the Pass database (F8): add, edit and disable a user with its level, initials,
    ''' position and group, as CLS_USUARIO reads them. A login cannot be changed once added.
    ''' </summary>
    Public Class xUsers
        ''' <summary>
        ''' Each handler runs only while this flag is True, clears it for its own work and restores
        ''' it in Finally. Grid changes made by code, such as setting DataSource or clearing the
        ''' selection, then do not start SelectionChanged work of their own.
        ''' </summary>
        Private bEnableEvents As Boolean = True
        ''' <summary>The rows of dbUSUARIOS; the grid shows a part of each.</summary>
        Private Users As DataTable
        ''' <summary>ID of the user shown, 0 for a new one.</summary>
        Private EditingId As Integer

        Private Sub xUsers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            ' With events off, binding the grid in LoadUsers does not show its first row;
            ' LoadUsers chooses the user shown itself.
            bEnableEvents = False
            Try
                ' An empty login matches only a row whose login is blank, so the form usually
                ' opens with empty boxes for a new user.
                LoadUsers("")
            Catch ex As Exception
                MessageBox.Show($"xUsers_Load: {ex.Message}")
            Finally
                bEnableEvents = True
            End Try
        End Sub

        ''' <summary>Lists the users and shows the one of that login (a new one when there is none).</summary>
        Private Sub LoadUsers(ByVal login As String)
            ' The rows are read again on each call, so the grid reflects what the Pass database
            ' holds after a save.
            Users = CLS_USUARIO.GetAllUsuario_()
            ' The grid gets its own table with a few readable columns; the password and mail stay
            ' only in Users.
            Dim view As New DataTable
            view.Columns.Add("ID", GetType(Integer))
            For Each name As String In {"Login", "Nombre", "Iniciales"}
                view.Columns.Add(name, GetType(String))
            Next
            For Each name As String In {"Nivel", "Puesto", "Grupo"}
                view.Columns.Add(name, GetType(Integer))
            Next
            view.Columns.Add("Deshabilitado", GetType(Boolean))
            For Each r As DataRow In Users.Rows
                ' A BAJAPW that is DBNull counts as not disabled.
                view.Rows.Add(r("ID"), r("LOGINPW"), r("NOMBREPW"), r("INICPW"), r("NIVELPW"), r("PUESTOPW"), r("GRUPOPW"), Not IsDBNull(r("BAJAPW")) AndAlso CBool(r("BAJAPW")))
            Next
            UsersDataGridView.DataSource = view
            ' The ID column stays in the view, hidden, so a grid row can be matched to its full
            ' row in Users.
            UsersDataGridView.Columns("ID").Visible = False
            ' The login is compared trimmed and ignoring case, so saving "jperez" finds the row
            ' "JPEREZ ".
            Dim shown As DataGridViewRow = UsersDataGridView.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(row) String.Equals(row.Cells("Login").Value.ToString.Trim, login, StringComparison.OrdinalIgnoreCase))
            If shown Is Nothing Then
                UsersDataGridView.ClearSelection()
                ShowUser(Nothing)
            Else
                UsersDataGridView.CurrentCell = shown.Cells("Login")
                ' The full row is looked up by ID because the grid row lacks the password and mail
                ' that ShowUser fills in.
                ShowUser(Users.Select($"ID = {shown.Cells("ID").Value}")(0))
            End If
        End Sub

        ''' <summary>Shows a row of dbUSUARIOS, or empty boxes for a new user.</summary>
        Private Sub ShowUser(ByVal r As DataRow)
            ' EditingId 0 tells SaveButton_Click to add a user; any other value updates that ID.
            EditingId = If(r Is Nothing, 0, CInt(r("ID")))
            LoginTextBox.Text = If(r Is Nothing, "", r("LOGINPW").ToString.Trim)
            PasswordTextBox.Text = If(r Is Nothing, "", r("PASSPW").ToString)
            NameTextBox.Text = If(r Is Nothing, "", r("NOMBREPW").ToString.Trim)
            InitialsTextBox.Text = If(r Is Nothing, "", r("INICPW").ToString.Trim)
            MailTextBox.Text = If(r Is Nothing, "", r("CORREOPW").ToString.Trim)
            ' A new user or a missing level starts at 2; position and group start at 0. Setting a
            ' Value outside the box's Minimum and Maximum throws, and the caller's Catch reports
            ' it.
            LevelNumericUpDown.Value = If(r Is Nothing OrElse IsDBNull(r("NIVELPW")), 2, CInt(r("NIVELPW")))
            PositionNumericUpDown.Value = If(r Is Nothing OrElse IsDBNull(r("PUESTOPW")), 0, CInt(r("PUESTOPW")))
            GroupNumericUpDown.Value = If(r Is Nothing OrElse IsDBNull(r("GRUPOPW")), 0, CInt(r("GRUPOPW")))
            DisabledCheckBox.Checked = r IsNot Nothing AndAlso Not IsDBNull(r("BAJAPW")) AndAlso CBool(r("BAJAPW"))
            ' An existing user's login is read-only, which keeps logins fixed once added.
            LoginTextBox.ReadOnly = r IsNot Nothing
            ' Disabling is offered only for existing users, because AddUser is not given the flag.
            DisabledCheckBox.Enabled = r IsNot Nothing
        End Sub

        Private Sub UsersDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles UsersDataGridView.SelectionChanged
            ' CurrentRow is Nothing after the selection is cleared, so there is nothing to show.
            If bEnableEvents AndAlso UsersDataGridView.CurrentRow IsNot Nothing Then
                bEnableEvents = False
                Try
                    ShowUser(Users.Select($"ID = {UsersDataGridView.CurrentRow.Cells("ID").Value}")(0))
                Catch ex As Exception
                    MessageBox.Show($"UsersDataGridView_SelectionChanged: {ex.Message}")
                Finally
                    bEnableEvents = True
                End Try
            End If
        End Sub

        Private Sub NewButton_Click(sender As Object, e As EventArgs) Handles NewButton.Click
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    ' Clearing the selection raises SelectionChanged, but with the flag off it
                    ' does not show the previous user again.
                    UsersDataGridView.ClearSelection()
                    ShowUser(Nothing)
                    LoginTextBox.Focus()
                Finally
                    bEnableEvents = True
                End Try
            End If
        End Sub

        Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    ' Login and initials are the only required boxes.
                    If LoginTextBox.Text.Trim = "" OrElse InitialsTextBox.Text.Trim = "" Then
                        MessageBox.Show("Capture el login y las iniciales del usuario.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Returning inside Try still runs Finally, which restores the flag and the
                        ' cursor.
                        Return
                    End If
                    ' The number each box shows, within its range: under Mono the first number typed into a box is not yet in its Value.
                    Dim Shown = Function(box As NumericUpDown) CInt(Math.Max(box.Minimum, Math.Min(box.Maximum, CDec(Val(box.Text)))))
                    ' Shown reads each box's text and clamps it to the box's range. For example,
                    ' "7" in a box with maximum 5 gives 5, and "abc" gives Val 0, raised to the
                    ' box's Minimum.
                    Dim user As New CLS_USUARIO With {
                        .ID = EditingId, .Login = LoginTextBox.Text.Trim, .Password = PasswordTextBox.Text, .Nombre = NameTextBox.Text.Trim,
                        .Iniciales = InitialsTextBox.Text.Trim, .Correo = MailTextBox.Text.Trim, .Nivel = Shown(LevelNumericUpDown),
                        .PositionCode = Shown(PositionNumericUpDown), .GroupCode = Shown(GroupNumericUpDown)}
                    Dim UserBal As New CLS_User
                    If EditingId = 0 Then
                        UserBal.AddUser(user)
                    Else
                        ' Only an update carries the Disabled check box.
                        UserBal.UpdateUser(user, DisabledCheckBox.Checked)
                    End If
                    ' The list is reloaded and the saved login is selected again, which also makes
                    ' a new user's ID the one being edited.
                    LoadUsers(user.Login)
                Catch ex As InvalidOperationException
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show($"SaveButton_Click: {ex.Message}")
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub
    End Class
End Namespace
