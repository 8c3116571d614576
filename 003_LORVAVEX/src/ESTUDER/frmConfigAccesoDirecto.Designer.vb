Namespace ESTUDER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigAccesoDirecto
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
        Me.NombreLabel = New System.Windows.Forms.Label()
        Me.NombreTextBox = New System.Windows.Forms.TextBox()
        Me.DescripcionLabel = New System.Windows.Forms.Label()
        Me.DescripcionTextBox = New System.Windows.Forms.TextBox()
        Me.OpcionRadioButton = New System.Windows.Forms.RadioButton()
        Me.OpcionComboBox = New System.Windows.Forms.ComboBox()
        Me.ArchivoRadioButton = New System.Windows.Forms.RadioButton()
        Me.ArchivoTextBox = New System.Windows.Forms.TextBox()
        Me.ExaminarButton = New System.Windows.Forms.Button()
        Me.ParametrosLabel = New System.Windows.Forms.Label()
        Me.ParametrosTextBox = New System.Windows.Forms.TextBox()
        Me.MensajeLabel = New System.Windows.Forms.Label()
        Me.GuardarButton = New System.Windows.Forms.Button()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'NombreLabel
        '
        Me.NombreLabel.Location = New System.Drawing.Point(12, 15)
        Me.NombreLabel.Name = "NombreLabel"
        Me.NombreLabel.Size = New System.Drawing.Size(90, 18)
        Me.NombreLabel.TabIndex = 0
        Me.NombreLabel.Text = "Nombre:"
        '
        'NombreTextBox
        '
        Me.NombreTextBox.Location = New System.Drawing.Point(108, 12)
        Me.NombreTextBox.MaxLength = 100
        Me.NombreTextBox.Name = "NombreTextBox"
        Me.NombreTextBox.Size = New System.Drawing.Size(300, 20)
        Me.NombreTextBox.TabIndex = 1
        '
        'DescripcionLabel
        '
        Me.DescripcionLabel.Location = New System.Drawing.Point(12, 43)
        Me.DescripcionLabel.Name = "DescripcionLabel"
        Me.DescripcionLabel.Size = New System.Drawing.Size(90, 18)
        Me.DescripcionLabel.TabIndex = 2
        Me.DescripcionLabel.Text = "Descripción:"
        '
        'DescripcionTextBox
        '
        Me.DescripcionTextBox.Location = New System.Drawing.Point(108, 40)
        Me.DescripcionTextBox.MaxLength = 250
        Me.DescripcionTextBox.Name = "DescripcionTextBox"
        Me.DescripcionTextBox.Size = New System.Drawing.Size(300, 20)
        Me.DescripcionTextBox.TabIndex = 3
        '
        'OpcionRadioButton
        '
        Me.OpcionRadioButton.Location = New System.Drawing.Point(12, 72)
        Me.OpcionRadioButton.Name = "OpcionRadioButton"
        Me.OpcionRadioButton.Size = New System.Drawing.Size(92, 20)
        Me.OpcionRadioButton.TabIndex = 4
        Me.OpcionRadioButton.Text = "Opción:"
        '
        'OpcionComboBox
        '
        Me.OpcionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OpcionComboBox.Location = New System.Drawing.Point(108, 71)
        Me.OpcionComboBox.Name = "OpcionComboBox"
        Me.OpcionComboBox.Size = New System.Drawing.Size(300, 21)
        Me.OpcionComboBox.TabIndex = 5
        '
        'ArchivoRadioButton
        '
        Me.ArchivoRadioButton.Location = New System.Drawing.Point(12, 101)
        Me.ArchivoRadioButton.Name = "ArchivoRadioButton"
        Me.ArchivoRadioButton.Size = New System.Drawing.Size(92, 20)
        Me.ArchivoRadioButton.TabIndex = 6
        Me.ArchivoRadioButton.Text = "Archivo:"
        '
        'ArchivoTextBox
        '
        Me.ArchivoTextBox.Location = New System.Drawing.Point(108, 100)
        Me.ArchivoTextBox.MaxLength = 250
        Me.ArchivoTextBox.Name = "ArchivoTextBox"
        Me.ArchivoTextBox.Size = New System.Drawing.Size(268, 20)
        Me.ArchivoTextBox.TabIndex = 7
        '
        'ExaminarButton
        '
        Me.ExaminarButton.Location = New System.Drawing.Point(382, 98)
        Me.ExaminarButton.Name = "ExaminarButton"
        Me.ExaminarButton.Size = New System.Drawing.Size(26, 23)
        Me.ExaminarButton.TabIndex = 8
        Me.ExaminarButton.Text = "..."
        '
        'ParametrosLabel
        '
        Me.ParametrosLabel.Location = New System.Drawing.Point(12, 131)
        Me.ParametrosLabel.Name = "ParametrosLabel"
        Me.ParametrosLabel.Size = New System.Drawing.Size(90, 18)
        Me.ParametrosLabel.TabIndex = 9
        Me.ParametrosLabel.Text = "Parámetros:"
        '
        'ParametrosTextBox
        '
        Me.ParametrosTextBox.Location = New System.Drawing.Point(108, 128)
        Me.ParametrosTextBox.MaxLength = 250
        Me.ParametrosTextBox.Name = "ParametrosTextBox"
        Me.ParametrosTextBox.Size = New System.Drawing.Size(300, 20)
        Me.ParametrosTextBox.TabIndex = 10
        '
        'MensajeLabel
        '
        Me.MensajeLabel.ForeColor = System.Drawing.Color.Firebrick
        Me.MensajeLabel.Location = New System.Drawing.Point(12, 158)
        Me.MensajeLabel.Name = "MensajeLabel"
        Me.MensajeLabel.Size = New System.Drawing.Size(396, 30)
        Me.MensajeLabel.TabIndex = 11
        '
        'GuardarButton
        '
        Me.GuardarButton.Location = New System.Drawing.Point(252, 194)
        Me.GuardarButton.Name = "GuardarButton"
        Me.GuardarButton.Size = New System.Drawing.Size(75, 25)
        Me.GuardarButton.TabIndex = 12
        Me.GuardarButton.Text = "Guardar"
        '
        'CancelarButton
        '
        Me.CancelarButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelarButton.Location = New System.Drawing.Point(333, 194)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(75, 25)
        Me.CancelarButton.TabIndex = 13
        Me.CancelarButton.Text = "Cancelar"
        '
        'frmConfigAccesoDirecto
        '
        Me.AcceptButton = Me.GuardarButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelarButton
        Me.ClientSize = New System.Drawing.Size(420, 231)
        Me.Controls.Add(Me.CancelarButton)
        Me.Controls.Add(Me.GuardarButton)
        Me.Controls.Add(Me.MensajeLabel)
        Me.Controls.Add(Me.ParametrosTextBox)
        Me.Controls.Add(Me.ParametrosLabel)
        Me.Controls.Add(Me.ExaminarButton)
        Me.Controls.Add(Me.ArchivoTextBox)
        Me.Controls.Add(Me.ArchivoRadioButton)
        Me.Controls.Add(Me.OpcionComboBox)
        Me.Controls.Add(Me.OpcionRadioButton)
        Me.Controls.Add(Me.DescripcionTextBox)
        Me.Controls.Add(Me.DescripcionLabel)
        Me.Controls.Add(Me.NombreTextBox)
        Me.Controls.Add(Me.NombreLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigAccesoDirecto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Acceso directo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NombreLabel As System.Windows.Forms.Label
    Friend WithEvents NombreTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescripcionLabel As System.Windows.Forms.Label
    Friend WithEvents DescripcionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OpcionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OpcionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ArchivoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ArchivoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExaminarButton As System.Windows.Forms.Button
    Friend WithEvents ParametrosLabel As System.Windows.Forms.Label
    Friend WithEvents ParametrosTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MensajeLabel As System.Windows.Forms.Label
    Friend WithEvents GuardarButton As System.Windows.Forms.Button
    Friend WithEvents CancelarButton As System.Windows.Forms.Button
End Class
End Namespace
