Namespace ESTUDER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xESC100016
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
        Me.RibbonTreeView = New System.Windows.Forms.TreeView()
        Me.lblDescripcion = New System.Windows.Forms.Label()
        Me.txtDescripcion = New System.Windows.Forms.TextBox()
        Me.lblOrden = New System.Windows.Forms.Label()
        Me.nudOrden = New System.Windows.Forms.NumericUpDown()
        Me.lblOpcion = New System.Windows.Forms.Label()
        Me.cboOpcion = New System.Windows.Forms.ComboBox()
        Me.btnNuevaPagina = New System.Windows.Forms.Button()
        Me.btnNuevoGrupo = New System.Windows.Forms.Button()
        Me.btnNuevoBoton = New System.Windows.Forms.Button()
        Me.btnGuardar = New System.Windows.Forms.Button()
        Me.btnEliminar = New System.Windows.Forms.Button()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.btnCerrar = New System.Windows.Forms.Button()
        CType(Me.nudOrden, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonTreeView
        '
        Me.RibbonTreeView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RibbonTreeView.HideSelection = False
        Me.RibbonTreeView.Location = New System.Drawing.Point(12, 12)
        Me.RibbonTreeView.Name = "RibbonTreeView"
        Me.RibbonTreeView.Size = New System.Drawing.Size(300, 456)
        Me.RibbonTreeView.TabIndex = 0
        '
        'lblDescripcion
        '
        Me.lblDescripcion.AutoSize = True
        Me.lblDescripcion.Location = New System.Drawing.Point(325, 15)
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.Text = "Descripción:"
        '
        'txtDescripcion
        '
        Me.txtDescripcion.Location = New System.Drawing.Point(420, 12)
        Me.txtDescripcion.MaxLength = 100
        Me.txtDescripcion.Name = "txtDescripcion"
        Me.txtDescripcion.Size = New System.Drawing.Size(260, 20)
        Me.txtDescripcion.TabIndex = 1
        '
        'lblOrden
        '
        Me.lblOrden.AutoSize = True
        Me.lblOrden.Location = New System.Drawing.Point(325, 41)
        Me.lblOrden.Name = "lblOrden"
        Me.lblOrden.Text = "Orden:"
        '
        'nudOrden
        '
        Me.nudOrden.Location = New System.Drawing.Point(420, 38)
        Me.nudOrden.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudOrden.Name = "nudOrden"
        Me.nudOrden.Size = New System.Drawing.Size(70, 20)
        Me.nudOrden.TabIndex = 2
        '
        'lblOpcion
        '
        Me.lblOpcion.AutoSize = True
        Me.lblOpcion.Location = New System.Drawing.Point(325, 67)
        Me.lblOpcion.Name = "lblOpcion"
        Me.lblOpcion.Text = "Opción del menú:"
        '
        'cboOpcion
        '
        Me.cboOpcion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOpcion.Location = New System.Drawing.Point(420, 64)
        Me.cboOpcion.Name = "cboOpcion"
        Me.cboOpcion.Size = New System.Drawing.Size(260, 21)
        Me.cboOpcion.TabIndex = 3
        '
        'btnNuevaPagina
        '
        Me.btnNuevaPagina.Location = New System.Drawing.Point(420, 100)
        Me.btnNuevaPagina.Name = "btnNuevaPagina"
        Me.btnNuevaPagina.Size = New System.Drawing.Size(84, 25)
        Me.btnNuevaPagina.TabIndex = 4
        Me.btnNuevaPagina.Text = "Nueva página"
        '
        'btnNuevoGrupo
        '
        Me.btnNuevoGrupo.Location = New System.Drawing.Point(508, 100)
        Me.btnNuevoGrupo.Name = "btnNuevoGrupo"
        Me.btnNuevoGrupo.Size = New System.Drawing.Size(84, 25)
        Me.btnNuevoGrupo.TabIndex = 5
        Me.btnNuevoGrupo.Text = "Nuevo grupo"
        '
        'btnNuevoBoton
        '
        Me.btnNuevoBoton.Location = New System.Drawing.Point(596, 100)
        Me.btnNuevoBoton.Name = "btnNuevoBoton"
        Me.btnNuevoBoton.Size = New System.Drawing.Size(84, 25)
        Me.btnNuevoBoton.TabIndex = 6
        Me.btnNuevoBoton.Text = "Nuevo botón"
        '
        'btnGuardar
        '
        Me.btnGuardar.Location = New System.Drawing.Point(420, 131)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(84, 25)
        Me.btnGuardar.TabIndex = 7
        Me.btnGuardar.Text = "Guardar"
        '
        'btnEliminar
        '
        Me.btnEliminar.Location = New System.Drawing.Point(508, 131)
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(84, 25)
        Me.btnEliminar.TabIndex = 8
        Me.btnEliminar.Text = "Eliminar"
        '
        'lblEstado
        '
        Me.lblEstado.Location = New System.Drawing.Point(325, 170)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(355, 40)
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Location = New System.Drawing.Point(596, 443)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(84, 25)
        Me.btnCerrar.TabIndex = 9
        Me.btnCerrar.Text = "Cerrar"
        '
        'xESC100016
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCerrar
        Me.ClientSize = New System.Drawing.Size(694, 480)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.RibbonTreeView, Me.lblDescripcion, Me.txtDescripcion, Me.lblOrden, Me.nudOrden, Me.lblOpcion, Me.cboOpcion, Me.btnNuevaPagina, Me.btnNuevoGrupo, Me.btnNuevoBoton, Me.btnGuardar, Me.btnEliminar, Me.lblEstado, Me.btnCerrar})
        Me.Name = "xESC100016"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuración del ribbon"
        CType(Me.nudOrden, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RibbonTreeView As System.Windows.Forms.TreeView
    Friend WithEvents lblDescripcion As System.Windows.Forms.Label
    Friend WithEvents txtDescripcion As System.Windows.Forms.TextBox
    Friend WithEvents lblOrden As System.Windows.Forms.Label
    Friend WithEvents nudOrden As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblOpcion As System.Windows.Forms.Label
    Friend WithEvents cboOpcion As System.Windows.Forms.ComboBox
    Friend WithEvents btnNuevaPagina As System.Windows.Forms.Button
    Friend WithEvents btnNuevoGrupo As System.Windows.Forms.Button
    Friend WithEvents btnNuevoBoton As System.Windows.Forms.Button
    Friend WithEvents btnGuardar As System.Windows.Forms.Button
    Friend WithEvents btnEliminar As System.Windows.Forms.Button
    Friend WithEvents lblEstado As System.Windows.Forms.Label
    Friend WithEvents btnCerrar As System.Windows.Forms.Button
End Class
End Namespace
