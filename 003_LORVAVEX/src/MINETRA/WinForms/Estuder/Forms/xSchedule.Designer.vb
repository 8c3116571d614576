Namespace MINETRA.WinForms.Estuder.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xSchedule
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
        Me.EntriesDataGridView = New System.Windows.Forms.DataGridView()
        Me.DateLabel = New System.Windows.Forms.Label()
        Me.EntryDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.SubjectLabel = New System.Windows.Forms.Label()
        Me.SubjectTextBox = New System.Windows.Forms.TextBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        CType(Me.EntriesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EntriesDataGridView
        '
        Me.EntriesDataGridView.AllowUserToAddRows = False
        Me.EntriesDataGridView.AllowUserToDeleteRows = False
        Me.EntriesDataGridView.Location = New System.Drawing.Point(12, 12)
        Me.EntriesDataGridView.MultiSelect = False
        Me.EntriesDataGridView.ReadOnly = True
        Me.EntriesDataGridView.RowHeadersVisible = False
        Me.EntriesDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.EntriesDataGridView.Size = New System.Drawing.Size(456, 220)
        Me.EntriesDataGridView.Name = "EntriesDataGridView"
        Me.EntriesDataGridView.TabIndex = 0
        '
        'DateLabel
        '
        Me.DateLabel.AutoSize = True
        Me.DateLabel.Location = New System.Drawing.Point(12, 247)
        Me.DateLabel.Text = "Fecha:"
        Me.DateLabel.Name = "DateLabel"
        '
        'EntryDateTimePicker
        '
        Me.EntryDateTimePicker.CustomFormat = "dd/MM/yyyy HH:mm"
        Me.EntryDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.EntryDateTimePicker.Location = New System.Drawing.Point(70, 244)
        Me.EntryDateTimePicker.Size = New System.Drawing.Size(140, 20)
        Me.EntryDateTimePicker.Name = "EntryDateTimePicker"
        Me.EntryDateTimePicker.TabIndex = 2
        '
        'SubjectLabel
        '
        Me.SubjectLabel.AutoSize = True
        Me.SubjectLabel.Location = New System.Drawing.Point(12, 275)
        Me.SubjectLabel.Text = "Asunto:"
        Me.SubjectLabel.Name = "SubjectLabel"
        '
        'SubjectTextBox
        '
        Me.SubjectTextBox.Location = New System.Drawing.Point(70, 272)
        Me.SubjectTextBox.Size = New System.Drawing.Size(398, 20)
        Me.SubjectTextBox.MaxLength = 250
        Me.SubjectTextBox.Name = "SubjectTextBox"
        Me.SubjectTextBox.TabIndex = 4
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(300, 306)
        Me.AddButton.Size = New System.Drawing.Size(80, 26)
        Me.AddButton.Text = "&Agregar"
        Me.AddButton.Name = "AddButton"
        Me.AddButton.TabIndex = 5
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(388, 306)
        Me.CloseButton.Size = New System.Drawing.Size(80, 26)
        Me.CloseButton.Text = "&Cerrar"
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.TabIndex = 6
        '
        'xSchedule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.AddButton
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(480, 344)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Agenda"
        Me.Controls.Add(Me.EntriesDataGridView)
        Me.Controls.Add(Me.DateLabel)
        Me.Controls.Add(Me.EntryDateTimePicker)
        Me.Controls.Add(Me.SubjectLabel)
        Me.Controls.Add(Me.SubjectTextBox)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Name = "xSchedule"
        CType(Me.EntriesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents EntriesDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents DateLabel As System.Windows.Forms.Label
    Friend WithEvents EntryDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents SubjectLabel As System.Windows.Forms.Label
    Friend WithEvents SubjectTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
End Namespace
