Namespace MINETRA.WinForms.ABCP.Forms
    ''' <summary>
    ''' The login dialog: login and password are checked against the Pass database
    ''' PassConnectionString (dbUSUARIOS through CLS_USUARIO.ExistUsuario_). OK when they are right;
    ''' Abort after MaxAttempts wrong tries; Cancel when the user gives up.
    ''' </summary>
    Public Class xLogin
        Public Const MaxAttempts As Integer = 3

        Private m_Attempts As Integer

        Public Property PassConnectionString As String = ""

        ''' <summary>The project the user signs into, shown at the top.</summary>
        Public Property ProjectName As String
            Get
                Return ProyectoLabel.Text
            End Get
            Set(ByVal value As String)
                ProyectoLabel.Text = If(String.IsNullOrEmpty(value), "", $"Proyecto: {value}")
            End Set
        End Property

        Public Property Login As String
            Get
                Return LoginTextBox.Text.Trim
            End Get
            Set(ByVal value As String)
                LoginTextBox.Text = If(value, "")
            End Set
        End Property

        Private Sub xLogin_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
            If Login = "" Then LoginTextBox.Select() Else PasswordTextBox.Select()
        End Sub

        Private Sub AceptarButton_Click(sender As Object, e As EventArgs) Handles AceptarButton.Click
            Try
                Cursor = Cursors.WaitCursor
                If Login <> "" AndAlso PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(Login, PasswordTextBox.Text, PassConnectionString) Then
                    DialogResult = DialogResult.OK
                    Return
                End If
                m_Attempts += 1
                If m_Attempts >= MaxAttempts Then
                    DialogResult = DialogResult.Abort
                Else
                    MensajeLabel.Text = $"Usuario o contraseña incorrectos. Intento {m_Attempts} de {MaxAttempts}."
                    PasswordTextBox.Clear()
                    PasswordTextBox.Select()
                End If
            Catch ex As Exception
                MensajeLabel.Text = $"No fue posible validar al usuario: {ex.Message}"
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub
    End Class
End Namespace
