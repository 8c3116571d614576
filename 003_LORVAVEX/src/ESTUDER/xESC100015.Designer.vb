Namespace ESTUDER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xESC100015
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
        Me.lblSujeto = New System.Windows.Forms.Label()
        Me.cboSujeto = New System.Windows.Forms.ComboBox()
        Me.MenuTreeView = New System.Windows.Forms.TreeView()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.btnGuardar = New System.Windows.Forms.Button()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSujeto
        '
        Me.lblSujeto.AutoSize = True
        Me.lblSujeto.Location = New System.Drawing.Point(12, 15)
        Me.lblSujeto.Name = "lblSujeto"
        Me.lblSujeto.Text = "Usuario:"
        '
        'cboSujeto
        '
        Me.cboSujeto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSujeto.Location = New System.Drawing.Point(90, 12)
        Me.cboSujeto.Name = "cboSujeto"
        Me.cboSujeto.Size = New System.Drawing.Size(260, 21)
        Me.cboSujeto.TabIndex = 0
        '
        'MenuTreeView
        '
        Me.MenuTreeView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MenuTreeView.CheckBoxes = True
        Me.MenuTreeView.Location = New System.Drawing.Point(12, 42)
        Me.MenuTreeView.Name = "MenuTreeView"
        Me.MenuTreeView.Size = New System.Drawing.Size(460, 378)
        Me.MenuTreeView.TabIndex = 1
        '
        'lblEstado
        '
        Me.lblEstado.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEstado.Location = New System.Drawing.Point(12, 432)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(270, 20)
        '
        'btnGuardar
        '
        Me.btnGuardar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGuardar.Location = New System.Drawing.Point(296, 428)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(85, 25)
        Me.btnGuardar.TabIndex = 2
        Me.btnGuardar.Text = "Guardar"
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Location = New System.Drawing.Point(387, 428)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(85, 25)
        Me.btnCerrar.TabIndex = 3
        Me.btnCerrar.Text = "Cerrar"
        '
        'xESC100015
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCerrar
        Me.ClientSize = New System.Drawing.Size(484, 464)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSujeto, Me.cboSujeto, Me.MenuTreeView, Me.lblEstado, Me.btnGuardar, Me.btnCerrar})
        Me.Name = "xESC100015"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Permisos del menú"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblSujeto As System.Windows.Forms.Label
    Friend WithEvents cboSujeto As System.Windows.Forms.ComboBox
    Friend WithEvents MenuTreeView As System.Windows.Forms.TreeView
    Friend WithEvents lblEstado As System.Windows.Forms.Label
    Friend WithEvents btnGuardar As System.Windows.Forms.Button
    Friend WithEvents btnCerrar As System.Windows.Forms.Button
End Class
End Namespace
