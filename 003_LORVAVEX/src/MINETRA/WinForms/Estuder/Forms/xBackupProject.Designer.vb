Namespace MINETRA.WinForms.Estuder.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xBackupProject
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
        Me.DatabasesLabel = New System.Windows.Forms.Label()
        Me.DatabasesValueLabel = New System.Windows.Forms.Label()
        Me.FileLabel = New System.Windows.Forms.Label()
        Me.FileTextBox = New System.Windows.Forms.TextBox()
        Me.BackupButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'DatabasesLabel
        '
        Me.DatabasesLabel.AutoSize = True
        Me.DatabasesLabel.Location = New System.Drawing.Point(12, 15)
        Me.DatabasesLabel.Text = "Bases de datos:"
        Me.DatabasesLabel.Name = "DatabasesLabel"
        '
        'DatabasesValueLabel
        '
        Me.DatabasesValueLabel.AutoSize = True
        Me.DatabasesValueLabel.Location = New System.Drawing.Point(110, 15)
        Me.DatabasesValueLabel.Text = ""
        Me.DatabasesValueLabel.Name = "DatabasesValueLabel"
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.Location = New System.Drawing.Point(12, 44)
        Me.FileLabel.Text = "Archivo:"
        Me.FileLabel.Name = "FileLabel"
        '
        'FileTextBox
        '
        Me.FileTextBox.Location = New System.Drawing.Point(110, 41)
        Me.FileTextBox.Size = New System.Drawing.Size(366, 20)
        Me.FileTextBox.MaxLength = 250
        Me.FileTextBox.Name = "FileTextBox"
        Me.FileTextBox.TabIndex = 3
        '
        'BackupButton
        '
        Me.BackupButton.Location = New System.Drawing.Point(308, 76)
        Me.BackupButton.Size = New System.Drawing.Size(80, 26)
        Me.BackupButton.Text = "&Respaldar"
        Me.BackupButton.Name = "BackupButton"
        Me.BackupButton.TabIndex = 4
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(396, 76)
        Me.CloseButton.Size = New System.Drawing.Size(80, 26)
        Me.CloseButton.Text = "&Cerrar"
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.TabIndex = 5
        '
        'xBackupProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.BackupButton
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(488, 114)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Respaldo del proyecto"
        Me.Controls.Add(Me.DatabasesLabel)
        Me.Controls.Add(Me.DatabasesValueLabel)
        Me.Controls.Add(Me.FileLabel)
        Me.Controls.Add(Me.FileTextBox)
        Me.Controls.Add(Me.BackupButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Name = "xBackupProject"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DatabasesLabel As System.Windows.Forms.Label
    Friend WithEvents DatabasesValueLabel As System.Windows.Forms.Label
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents FileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BackupButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
End Namespace
