Namespace MINETRA.WinForms.ABCP.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xLogin
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ProyectoLabel = New System.Windows.Forms.Label()
        Me.UsuarioLabel = New System.Windows.Forms.Label()
        Me.LoginTextBox = New System.Windows.Forms.TextBox()
        Me.ContrasenaLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.MensajeLabel = New System.Windows.Forms.Label()
        Me.AceptarButton = New System.Windows.Forms.Button()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ProyectoLabel
        '
        Me.ProyectoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ProyectoLabel.Location = New System.Drawing.Point(12, 12)
        Me.ProyectoLabel.Name = "ProyectoLabel"
        Me.ProyectoLabel.Size = New System.Drawing.Size(316, 18)
        Me.ProyectoLabel.TabIndex = 0
        '
        'UsuarioLabel
        '
        Me.UsuarioLabel.Location = New System.Drawing.Point(12, 42)
        Me.UsuarioLabel.Name = "UsuarioLabel"
        Me.UsuarioLabel.Size = New System.Drawing.Size(90, 18)
        Me.UsuarioLabel.TabIndex = 1
        Me.UsuarioLabel.Text = "Usuario:"
        '
        'LoginTextBox
        '
        Me.LoginTextBox.Location = New System.Drawing.Point(108, 39)
        Me.LoginTextBox.MaxLength = 50
        Me.LoginTextBox.Name = "LoginTextBox"
        Me.LoginTextBox.Size = New System.Drawing.Size(220, 20)
        Me.LoginTextBox.TabIndex = 2
        '
        'ContrasenaLabel
        '
        Me.ContrasenaLabel.Location = New System.Drawing.Point(12, 70)
        Me.ContrasenaLabel.Name = "ContrasenaLabel"
        Me.ContrasenaLabel.Size = New System.Drawing.Size(90, 18)
        Me.ContrasenaLabel.TabIndex = 3
        Me.ContrasenaLabel.Text = "Contraseña:"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(108, 67)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(220, 20)
        Me.PasswordTextBox.TabIndex = 4
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'MensajeLabel
        '
        Me.MensajeLabel.ForeColor = System.Drawing.Color.Firebrick
        Me.MensajeLabel.Location = New System.Drawing.Point(12, 96)
        Me.MensajeLabel.Name = "MensajeLabel"
        Me.MensajeLabel.Size = New System.Drawing.Size(316, 30)
        Me.MensajeLabel.TabIndex = 5
        '
        'AceptarButton
        '
        Me.AceptarButton.Location = New System.Drawing.Point(172, 132)
        Me.AceptarButton.Name = "AceptarButton"
        Me.AceptarButton.Size = New System.Drawing.Size(75, 25)
        Me.AceptarButton.TabIndex = 6
        Me.AceptarButton.Text = "Aceptar"
        '
        'CancelarButton
        '
        Me.CancelarButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelarButton.Location = New System.Drawing.Point(253, 132)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(75, 25)
        Me.CancelarButton.TabIndex = 7
        Me.CancelarButton.Text = "Cancelar"
        '
        'xLogin
        '
        Me.AcceptButton = Me.AceptarButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelarButton
        Me.ClientSize = New System.Drawing.Size(340, 169)
        Me.Controls.Add(Me.CancelarButton)
        Me.Controls.Add(Me.AceptarButton)
        Me.Controls.Add(Me.MensajeLabel)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.ContrasenaLabel)
        Me.Controls.Add(Me.LoginTextBox)
        Me.Controls.Add(Me.UsuarioLabel)
        Me.Controls.Add(Me.ProyectoLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xLogin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Acceso al sistema"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ProyectoLabel As System.Windows.Forms.Label
    Friend WithEvents UsuarioLabel As System.Windows.Forms.Label
    Friend WithEvents LoginTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContrasenaLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MensajeLabel As System.Windows.Forms.Label
    Friend WithEvents AceptarButton As System.Windows.Forms.Button
    Friend WithEvents CancelarButton As System.Windows.Forms.Button
End Class
End Namespace
