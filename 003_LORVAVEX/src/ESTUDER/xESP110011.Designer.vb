Namespace ESTUDER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xESP110011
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
        Me.InstruccionLabel = New System.Windows.Forms.Label()
        Me.ProyectosListBox = New System.Windows.Forms.ListBox()
        Me.AceptarButton = New System.Windows.Forms.Button()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'InstruccionLabel
        '
        Me.InstruccionLabel.Location = New System.Drawing.Point(12, 12)
        Me.InstruccionLabel.Name = "InstruccionLabel"
        Me.InstruccionLabel.Size = New System.Drawing.Size(396, 18)
        Me.InstruccionLabel.TabIndex = 0
        Me.InstruccionLabel.Text = "Seleccione el proyecto al que desea cambiarse:"
        '
        'ProyectosListBox
        '
        Me.ProyectosListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProyectosListBox.IntegralHeight = False
        Me.ProyectosListBox.Location = New System.Drawing.Point(12, 34)
        Me.ProyectosListBox.Name = "ProyectosListBox"
        Me.ProyectosListBox.Size = New System.Drawing.Size(396, 236)
        Me.ProyectosListBox.TabIndex = 1
        '
        'AceptarButton
        '
        Me.AceptarButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AceptarButton.Location = New System.Drawing.Point(252, 283)
        Me.AceptarButton.Name = "AceptarButton"
        Me.AceptarButton.Size = New System.Drawing.Size(75, 25)
        Me.AceptarButton.TabIndex = 2
        Me.AceptarButton.Text = "Aceptar"
        '
        'CancelarButton
        '
        Me.CancelarButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelarButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelarButton.Location = New System.Drawing.Point(333, 283)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(75, 25)
        Me.CancelarButton.TabIndex = 3
        Me.CancelarButton.Text = "Cancelar"
        '
        'xESP110011
        '
        Me.AcceptButton = Me.AceptarButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelarButton
        Me.ClientSize = New System.Drawing.Size(420, 320)
        Me.Controls.Add(Me.CancelarButton)
        Me.Controls.Add(Me.AceptarButton)
        Me.Controls.Add(Me.ProyectosListBox)
        Me.Controls.Add(Me.InstruccionLabel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xESP110011"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Selección de proyecto"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents InstruccionLabel As System.Windows.Forms.Label
    Friend WithEvents ProyectosListBox As System.Windows.Forms.ListBox
    Friend WithEvents AceptarButton As System.Windows.Forms.Button
    Friend WithEvents CancelarButton As System.Windows.Forms.Button
End Class
End Namespace
