Namespace MINETRA.WinForms.Estuder.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xGeneralConfiguration
    Inherits DevExpress.XtraEditors.XtraForm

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
        Me.UserCheckBox = New System.Windows.Forms.CheckBox()
        Me.ClientNameLabel = New System.Windows.Forms.Label()
        Me.ClientNameTextBox = New System.Windows.Forms.TextBox()
        Me.CultureLabel = New System.Windows.Forms.Label()
        Me.CultureComboBox = New System.Windows.Forms.ComboBox()
        Me.ThemeLabel = New System.Windows.Forms.Label()
        Me.ThemeTextBox = New System.Windows.Forms.TextBox()
        Me.StartupLabel = New System.Windows.Forms.Label()
        Me.StartupComboBox = New System.Windows.Forms.ComboBox()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'UserCheckBox
        '
        Me.UserCheckBox.AutoSize = True
        Me.UserCheckBox.Location = New System.Drawing.Point(12, 12)
        Me.UserCheckBox.Text = "Sólo para mi usuario"
        Me.UserCheckBox.Name = "UserCheckBox"
        Me.UserCheckBox.TabIndex = 0
        '
        'ClientNameLabel
        '
        Me.ClientNameLabel.AutoSize = True
        Me.ClientNameLabel.Location = New System.Drawing.Point(12, 43)
        Me.ClientNameLabel.Text = "Cliente:"
        Me.ClientNameLabel.Name = "ClientNameLabel"
        '
        'ClientNameTextBox
        '
        Me.ClientNameTextBox.Location = New System.Drawing.Point(130, 40)
        Me.ClientNameTextBox.Size = New System.Drawing.Size(270, 20)
        Me.ClientNameTextBox.MaxLength = 100
        Me.ClientNameTextBox.Name = "ClientNameTextBox"
        Me.ClientNameTextBox.TabIndex = 2
        '
        'CultureLabel
        '
        Me.CultureLabel.AutoSize = True
        Me.CultureLabel.Location = New System.Drawing.Point(12, 72)
        Me.CultureLabel.Text = "Formato de cultura:"
        Me.CultureLabel.Name = "CultureLabel"
        '
        'CultureComboBox
        '
        Me.CultureComboBox.Location = New System.Drawing.Point(130, 69)
        Me.CultureComboBox.Size = New System.Drawing.Size(150, 21)
        Me.CultureComboBox.MaxLength = 20
        Me.CultureComboBox.Name = "CultureComboBox"
        Me.CultureComboBox.TabIndex = 4
        '
        'ThemeLabel
        '
        Me.ThemeLabel.AutoSize = True
        Me.ThemeLabel.Location = New System.Drawing.Point(12, 101)
        Me.ThemeLabel.Text = "Tema:"
        Me.ThemeLabel.Name = "ThemeLabel"
        '
        'ThemeTextBox
        '
        Me.ThemeTextBox.Location = New System.Drawing.Point(130, 98)
        Me.ThemeTextBox.Size = New System.Drawing.Size(270, 20)
        Me.ThemeTextBox.MaxLength = 50
        Me.ThemeTextBox.Name = "ThemeTextBox"
        Me.ThemeTextBox.TabIndex = 6
        '
        'StartupLabel
        '
        Me.StartupLabel.AutoSize = True
        Me.StartupLabel.Location = New System.Drawing.Point(12, 130)
        Me.StartupLabel.Text = "Opción de inicio:"
        Me.StartupLabel.Name = "StartupLabel"
        '
        'StartupComboBox
        '
        Me.StartupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StartupComboBox.Location = New System.Drawing.Point(130, 127)
        Me.StartupComboBox.Size = New System.Drawing.Size(270, 21)
        Me.StartupComboBox.Name = "StartupComboBox"
        Me.StartupComboBox.TabIndex = 8
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(232, 166)
        Me.SaveButton.Size = New System.Drawing.Size(80, 26)
        Me.SaveButton.Text = "&Guardar"
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.TabIndex = 9
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(320, 166)
        Me.CloseButton.Size = New System.Drawing.Size(80, 26)
        Me.CloseButton.Text = "&Cerrar"
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.TabIndex = 10
        '
        'xGeneralConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.SaveButton
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(412, 204)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuración general"
        Me.Controls.Add(Me.UserCheckBox)
        Me.Controls.Add(Me.ClientNameLabel)
        Me.Controls.Add(Me.ClientNameTextBox)
        Me.Controls.Add(Me.CultureLabel)
        Me.Controls.Add(Me.CultureComboBox)
        Me.Controls.Add(Me.ThemeLabel)
        Me.Controls.Add(Me.ThemeTextBox)
        Me.Controls.Add(Me.StartupLabel)
        Me.Controls.Add(Me.StartupComboBox)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Name = "xGeneralConfiguration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents UserCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ClientNameLabel As System.Windows.Forms.Label
    Friend WithEvents ClientNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CultureLabel As System.Windows.Forms.Label
    Friend WithEvents CultureComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ThemeLabel As System.Windows.Forms.Label
    Friend WithEvents ThemeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StartupLabel As System.Windows.Forms.Label
    Friend WithEvents StartupComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
End Namespace
