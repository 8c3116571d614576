Namespace MINETRA.WinForms.eBOOK.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTRL_Alertas
    Inherits System.Windows.Forms.UserControl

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
        Me.TituloLabel = New System.Windows.Forms.Label()
        Me.AlertasListBox = New System.Windows.Forms.ListBox()
        Me.AtendidaButton = New System.Windows.Forms.Button()
        Me.CerrarButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TituloLabel
        '
        Me.TituloLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TituloLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TituloLabel.Location = New System.Drawing.Point(0, 0)
        Me.TituloLabel.Name = "TituloLabel"
        Me.TituloLabel.Size = New System.Drawing.Size(242, 18)
        Me.TituloLabel.TabIndex = 0
        Me.TituloLabel.Text = "Alertas"
        '
        'AlertasListBox
        '
        Me.AlertasListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AlertasListBox.HorizontalScrollbar = True
        Me.AlertasListBox.IntegralHeight = False
        Me.AlertasListBox.Location = New System.Drawing.Point(3, 21)
        Me.AlertasListBox.Name = "AlertasListBox"
        Me.AlertasListBox.Size = New System.Drawing.Size(236, 98)
        Me.AlertasListBox.TabIndex = 1
        '
        'AtendidaButton
        '
        Me.AtendidaButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AtendidaButton.Location = New System.Drawing.Point(83, 125)
        Me.AtendidaButton.Name = "AtendidaButton"
        Me.AtendidaButton.Size = New System.Drawing.Size(75, 25)
        Me.AtendidaButton.TabIndex = 2
        Me.AtendidaButton.Text = "Atendida"
        '
        'CerrarButton
        '
        Me.CerrarButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CerrarButton.Location = New System.Drawing.Point(164, 125)
        Me.CerrarButton.Name = "CerrarButton"
        Me.CerrarButton.Size = New System.Drawing.Size(75, 25)
        Me.CerrarButton.TabIndex = 3
        Me.CerrarButton.Text = "Cerrar"
        '
        'CTRL_Alertas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.CerrarButton)
        Me.Controls.Add(Me.AtendidaButton)
        Me.Controls.Add(Me.AlertasListBox)
        Me.Controls.Add(Me.TituloLabel)
        Me.Name = "CTRL_Alertas"
        Me.Size = New System.Drawing.Size(242, 153)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TituloLabel As System.Windows.Forms.Label
    Friend WithEvents AlertasListBox As System.Windows.Forms.ListBox
    Friend WithEvents AtendidaButton As System.Windows.Forms.Button
    Friend WithEvents CerrarButton As System.Windows.Forms.Button
End Class
End Namespace
