Namespace MINETRA.WinForms.ABCP.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xUsers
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
        Me.UsersDataGridView = New System.Windows.Forms.DataGridView()
        Me.LoginLabel = New System.Windows.Forms.Label()
        Me.LoginTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.InitialsLabel = New System.Windows.Forms.Label()
        Me.InitialsTextBox = New System.Windows.Forms.TextBox()
        Me.MailLabel = New System.Windows.Forms.Label()
        Me.MailTextBox = New System.Windows.Forms.TextBox()
        Me.LevelLabel = New System.Windows.Forms.Label()
        Me.LevelNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.PositionLabel = New System.Windows.Forms.Label()
        Me.PositionNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.GroupLabel = New System.Windows.Forms.Label()
        Me.GroupNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.DisabledCheckBox = New System.Windows.Forms.CheckBox()
        Me.NewButton = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        CType(Me.UsersDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LevelNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PositionNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UsersDataGridView
        '
        Me.UsersDataGridView.AllowUserToAddRows = False
        Me.UsersDataGridView.AllowUserToDeleteRows = False
        Me.UsersDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.UsersDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UsersDataGridView.Location = New System.Drawing.Point(12, 12)
        Me.UsersDataGridView.MultiSelect = False
        Me.UsersDataGridView.ReadOnly = True
        Me.UsersDataGridView.RowHeadersVisible = False
        Me.UsersDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.UsersDataGridView.Size = New System.Drawing.Size(536, 180)
        Me.UsersDataGridView.Name = "UsersDataGridView"
        Me.UsersDataGridView.TabIndex = 0
        '
        'LoginLabel
        '
        Me.LoginLabel.AutoSize = True
        Me.LoginLabel.Location = New System.Drawing.Point(12, 207)
        Me.LoginLabel.Text = "Login:"
        Me.LoginLabel.Name = "LoginLabel"
        '
        'LoginTextBox
        '
        Me.LoginTextBox.Location = New System.Drawing.Point(90, 204)
        Me.LoginTextBox.Size = New System.Drawing.Size(160, 20)
        Me.LoginTextBox.MaxLength = 50
        Me.LoginTextBox.Name = "LoginTextBox"
        Me.LoginTextBox.TabIndex = 2
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(270, 207)
        Me.PasswordLabel.Text = "Contraseña:"
        Me.PasswordLabel.Name = "PasswordLabel"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(350, 204)
        Me.PasswordTextBox.Size = New System.Drawing.Size(160, 20)
        Me.PasswordTextBox.MaxLength = 250
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.TabIndex = 4
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(12, 235)
        Me.NameLabel.Text = "Nombre:"
        Me.NameLabel.Name = "NameLabel"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(90, 232)
        Me.NameTextBox.Size = New System.Drawing.Size(420, 20)
        Me.NameTextBox.MaxLength = 100
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.TabIndex = 6
        '
        'InitialsLabel
        '
        Me.InitialsLabel.AutoSize = True
        Me.InitialsLabel.Location = New System.Drawing.Point(12, 263)
        Me.InitialsLabel.Text = "Iniciales:"
        Me.InitialsLabel.Name = "InitialsLabel"
        '
        'InitialsTextBox
        '
        Me.InitialsTextBox.Location = New System.Drawing.Point(90, 260)
        Me.InitialsTextBox.Size = New System.Drawing.Size(80, 20)
        Me.InitialsTextBox.MaxLength = 20
        Me.InitialsTextBox.Name = "InitialsTextBox"
        Me.InitialsTextBox.TabIndex = 8
        '
        'MailLabel
        '
        Me.MailLabel.AutoSize = True
        Me.MailLabel.Location = New System.Drawing.Point(270, 263)
        Me.MailLabel.Text = "Correo:"
        Me.MailLabel.Name = "MailLabel"
        '
        'MailTextBox
        '
        Me.MailTextBox.Location = New System.Drawing.Point(350, 260)
        Me.MailTextBox.Size = New System.Drawing.Size(160, 20)
        Me.MailTextBox.MaxLength = 100
        Me.MailTextBox.Name = "MailTextBox"
        Me.MailTextBox.TabIndex = 10
        '
        'LevelLabel
        '
        Me.LevelLabel.AutoSize = True
        Me.LevelLabel.Location = New System.Drawing.Point(12, 291)
        Me.LevelLabel.Text = "Nivel:"
        Me.LevelLabel.Name = "LevelLabel"
        '
        'LevelNumericUpDown
        '
        Me.LevelNumericUpDown.Location = New System.Drawing.Point(90, 288)
        Me.LevelNumericUpDown.Size = New System.Drawing.Size(60, 20)
        Me.LevelNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.LevelNumericUpDown.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.LevelNumericUpDown.Value = New Decimal(New Integer() {2, 0, 0, 0})
        Me.LevelNumericUpDown.Name = "LevelNumericUpDown"
        Me.LevelNumericUpDown.TabIndex = 12
        '
        'PositionLabel
        '
        Me.PositionLabel.AutoSize = True
        Me.PositionLabel.Location = New System.Drawing.Point(180, 291)
        Me.PositionLabel.Text = "Puesto:"
        Me.PositionLabel.Name = "PositionLabel"
        '
        'PositionNumericUpDown
        '
        Me.PositionNumericUpDown.Location = New System.Drawing.Point(230, 288)
        Me.PositionNumericUpDown.Size = New System.Drawing.Size(80, 20)
        Me.PositionNumericUpDown.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.PositionNumericUpDown.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.PositionNumericUpDown.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.PositionNumericUpDown.Name = "PositionNumericUpDown"
        Me.PositionNumericUpDown.TabIndex = 14
        '
        'GroupLabel
        '
        Me.GroupLabel.AutoSize = True
        Me.GroupLabel.Location = New System.Drawing.Point(330, 291)
        Me.GroupLabel.Text = "Grupo:"
        Me.GroupLabel.Name = "GroupLabel"
        '
        'GroupNumericUpDown
        '
        Me.GroupNumericUpDown.Location = New System.Drawing.Point(380, 288)
        Me.GroupNumericUpDown.Size = New System.Drawing.Size(80, 20)
        Me.GroupNumericUpDown.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.GroupNumericUpDown.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.GroupNumericUpDown.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.GroupNumericUpDown.Name = "GroupNumericUpDown"
        Me.GroupNumericUpDown.TabIndex = 16
        '
        'DisabledCheckBox
        '
        Me.DisabledCheckBox.AutoSize = True
        Me.DisabledCheckBox.Location = New System.Drawing.Point(90, 318)
        Me.DisabledCheckBox.Text = "Deshabilitado"
        Me.DisabledCheckBox.Name = "DisabledCheckBox"
        Me.DisabledCheckBox.TabIndex = 17
        '
        'NewButton
        '
        Me.NewButton.Location = New System.Drawing.Point(292, 350)
        Me.NewButton.Size = New System.Drawing.Size(80, 26)
        Me.NewButton.Text = "&Nuevo"
        Me.NewButton.Name = "NewButton"
        Me.NewButton.TabIndex = 18
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(380, 350)
        Me.SaveButton.Size = New System.Drawing.Size(80, 26)
        Me.SaveButton.Text = "&Guardar"
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.TabIndex = 19
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(468, 350)
        Me.CloseButton.Size = New System.Drawing.Size(80, 26)
        Me.CloseButton.Text = "&Cerrar"
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.TabIndex = 20
        '
        'xUsers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(560, 388)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Usuarios"
        Me.Controls.Add(Me.UsersDataGridView)
        Me.Controls.Add(Me.LoginLabel)
        Me.Controls.Add(Me.LoginTextBox)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.InitialsLabel)
        Me.Controls.Add(Me.InitialsTextBox)
        Me.Controls.Add(Me.MailLabel)
        Me.Controls.Add(Me.MailTextBox)
        Me.Controls.Add(Me.LevelLabel)
        Me.Controls.Add(Me.LevelNumericUpDown)
        Me.Controls.Add(Me.PositionLabel)
        Me.Controls.Add(Me.PositionNumericUpDown)
        Me.Controls.Add(Me.GroupLabel)
        Me.Controls.Add(Me.GroupNumericUpDown)
        Me.Controls.Add(Me.DisabledCheckBox)
        Me.Controls.Add(Me.NewButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Name = "xUsers"
        CType(Me.UsersDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LevelNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PositionNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents UsersDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents LoginLabel As System.Windows.Forms.Label
    Friend WithEvents LoginTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InitialsLabel As System.Windows.Forms.Label
    Friend WithEvents InitialsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MailLabel As System.Windows.Forms.Label
    Friend WithEvents MailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LevelLabel As System.Windows.Forms.Label
    Friend WithEvents LevelNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents PositionLabel As System.Windows.Forms.Label
    Friend WithEvents PositionNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupLabel As System.Windows.Forms.Label
    Friend WithEvents GroupNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents DisabledCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NewButton As System.Windows.Forms.Button
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
End Namespace
