Namespace MINETRA.WinForms.ABCP.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xChangePassword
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
        Me.UsuarioLabel = New System.Windows.Forms.Label()
        Me.ActualLabel = New System.Windows.Forms.Label()
        Me.ActualTextBox = New System.Windows.Forms.TextBox()
        Me.NuevaLabel = New System.Windows.Forms.Label()
        Me.NuevaTextBox = New System.Windows.Forms.TextBox()
        Me.ConfirmarLabel = New System.Windows.Forms.Label()
        Me.ConfirmarTextBox = New System.Windows.Forms.TextBox()
        Me.MensajeLabel = New System.Windows.Forms.Label()
        Me.AceptarButton = New System.Windows.Forms.Button()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'UsuarioLabel
        '
        Me.UsuarioLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.UsuarioLabel.Location = New System.Drawing.Point(12, 12)
        Me.UsuarioLabel.Name = "UsuarioLabel"
        Me.UsuarioLabel.Size = New System.Drawing.Size(336, 18)
        Me.UsuarioLabel.TabIndex = 0
        '
        'ActualLabel
        '
        Me.ActualLabel.Location = New System.Drawing.Point(12, 42)
        Me.ActualLabel.Name = "ActualLabel"
        Me.ActualLabel.Size = New System.Drawing.Size(130, 18)
        Me.ActualLabel.TabIndex = 1
        Me.ActualLabel.Text = "Contraseña actual:"
        '
        'ActualTextBox
        '
        Me.ActualTextBox.Location = New System.Drawing.Point(148, 39)
        Me.ActualTextBox.Name = "ActualTextBox"
        Me.ActualTextBox.Size = New System.Drawing.Size(200, 20)
        Me.ActualTextBox.TabIndex = 2
        Me.ActualTextBox.UseSystemPasswordChar = True
        '
        'NuevaLabel
        '
        Me.NuevaLabel.Location = New System.Drawing.Point(12, 70)
        Me.NuevaLabel.Name = "NuevaLabel"
        Me.NuevaLabel.Size = New System.Drawing.Size(130, 18)
        Me.NuevaLabel.TabIndex = 3
        Me.NuevaLabel.Text = "Nueva contraseña:"
        '
        'NuevaTextBox
        '
        Me.NuevaTextBox.Location = New System.Drawing.Point(148, 67)
        Me.NuevaTextBox.MaxLength = 250
        Me.NuevaTextBox.Name = "NuevaTextBox"
        Me.NuevaTextBox.Size = New System.Drawing.Size(200, 20)
        Me.NuevaTextBox.TabIndex = 4
        Me.NuevaTextBox.UseSystemPasswordChar = True
        '
        'ConfirmarLabel
        '
        Me.ConfirmarLabel.Location = New System.Drawing.Point(12, 98)
        Me.ConfirmarLabel.Name = "ConfirmarLabel"
        Me.ConfirmarLabel.Size = New System.Drawing.Size(130, 18)
        Me.ConfirmarLabel.TabIndex = 5
        Me.ConfirmarLabel.Text = "Confirme la contraseña:"
        '
        'ConfirmarTextBox
        '
        Me.ConfirmarTextBox.Location = New System.Drawing.Point(148, 95)
        Me.ConfirmarTextBox.MaxLength = 250
        Me.ConfirmarTextBox.Name = "ConfirmarTextBox"
        Me.ConfirmarTextBox.Size = New System.Drawing.Size(200, 20)
        Me.ConfirmarTextBox.TabIndex = 6
        Me.ConfirmarTextBox.UseSystemPasswordChar = True
        '
        'MensajeLabel
        '
        Me.MensajeLabel.ForeColor = System.Drawing.Color.Firebrick
        Me.MensajeLabel.Location = New System.Drawing.Point(12, 124)
        Me.MensajeLabel.Name = "MensajeLabel"
        Me.MensajeLabel.Size = New System.Drawing.Size(336, 30)
        Me.MensajeLabel.TabIndex = 7
        '
        'AceptarButton
        '
        Me.AceptarButton.Location = New System.Drawing.Point(192, 160)
        Me.AceptarButton.Name = "AceptarButton"
        Me.AceptarButton.Size = New System.Drawing.Size(75, 25)
        Me.AceptarButton.TabIndex = 8
        Me.AceptarButton.Text = "Aceptar"
        '
        'CancelarButton
        '
        Me.CancelarButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelarButton.Location = New System.Drawing.Point(273, 160)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(75, 25)
        Me.CancelarButton.TabIndex = 9
        Me.CancelarButton.Text = "Cancelar"
        '
        'xChangePassword
        '
        Me.AcceptButton = Me.AceptarButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelarButton
        Me.ClientSize = New System.Drawing.Size(360, 197)
        Me.Controls.Add(Me.CancelarButton)
        Me.Controls.Add(Me.AceptarButton)
        Me.Controls.Add(Me.MensajeLabel)
        Me.Controls.Add(Me.ConfirmarTextBox)
        Me.Controls.Add(Me.ConfirmarLabel)
        Me.Controls.Add(Me.NuevaTextBox)
        Me.Controls.Add(Me.NuevaLabel)
        Me.Controls.Add(Me.ActualTextBox)
        Me.Controls.Add(Me.ActualLabel)
        Me.Controls.Add(Me.UsuarioLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xChangePassword"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cambiar contraseña"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents UsuarioLabel As System.Windows.Forms.Label
    Friend WithEvents ActualLabel As System.Windows.Forms.Label
    Friend WithEvents ActualTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NuevaLabel As System.Windows.Forms.Label
    Friend WithEvents NuevaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConfirmarLabel As System.Windows.Forms.Label
    Friend WithEvents ConfirmarTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MensajeLabel As System.Windows.Forms.Label
    Friend WithEvents AceptarButton As System.Windows.Forms.Button
    Friend WithEvents CancelarButton As System.Windows.Forms.Button
End Class
End Namespace
