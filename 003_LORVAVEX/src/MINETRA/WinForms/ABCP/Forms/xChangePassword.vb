Imports LORVAVEX.PROCNASA.Classes

Namespace MINETRA.WinForms.ABCP.Forms
    ''' <summary>
    ''' Changes the password of the login UserLogin: the current password must be right and the new
    ''' one typed twice. The new password is stored in the Pass database as CLS_USUARIO.ExistUsuario_
    ''' checks it (and in gUsuario when that is the user).
    ''' </summary>
    Public Class xChangePassword
        Public Property UserLogin As String = ""

        Private Sub xChangePassword_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            UsuarioLabel.Text = $"Usuario: {UserLogin}"
        End Sub

        Private Sub AceptarButton_Click(sender As Object, e As EventArgs) Handles AceptarButton.Click
            Try
                Cursor = Cursors.WaitCursor
                If Not CLS_USUARIO.ExistUsuario_(UserLogin, ActualTextBox.Text) Then
                    MensajeLabel.Text = "La contraseña actual no es correcta."
                    ActualTextBox.Select()
                ElseIf NuevaTextBox.Text = "" Then
                    MensajeLabel.Text = "Escriba la nueva contraseña."
                    NuevaTextBox.Select()
                ElseIf NuevaTextBox.Text <> ConfirmarTextBox.Text Then
                    MensajeLabel.Text = "La confirmación no coincide con la nueva contraseña."
                    ConfirmarTextBox.Select()
                Else
                    CLS_USUARIO.ChangePassword_(UserLogin, NuevaTextBox.Text)
                    If PROCNASA.GLOBAL.gUsuario IsNot Nothing AndAlso PROCNASA.GLOBAL.gUsuario.Login = UserLogin Then PROCNASA.GLOBAL.gUsuario.Password = NuevaTextBox.Text
                    MessageBox.Show("La contraseña se cambió correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DialogResult = DialogResult.OK
                End If
            Catch ex As Exception
                MessageBox.Show($"xChangePassword: {ex.Message}")
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub
    End Class
End Namespace
