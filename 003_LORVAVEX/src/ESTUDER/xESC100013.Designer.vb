Namespace ESTUDER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xESC100013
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
        Me.MenuTreeView = New System.Windows.Forms.TreeView()
        Me.lblClave = New System.Windows.Forms.Label()
        Me.txtClave = New System.Windows.Forms.TextBox()
        Me.lblOpcion = New System.Windows.Forms.Label()
        Me.txtOpcion = New System.Windows.Forms.TextBox()
        Me.lblDescripcion = New System.Windows.Forms.Label()
        Me.txtDescripcion = New System.Windows.Forms.TextBox()
        Me.chkSubmenu = New System.Windows.Forms.CheckBox()
        Me.lblTipo = New System.Windows.Forms.Label()
        Me.cboTipo = New System.Windows.Forms.ComboBox()
        Me.lblArchivo = New System.Windows.Forms.Label()
        Me.txtArchivo = New System.Windows.Forms.TextBox()
        Me.btnAyuda = New System.Windows.Forms.Button()
        Me.lblParametros = New System.Windows.Forms.Label()
        Me.txtParametros = New System.Windows.Forms.TextBox()
        Me.lblUrl = New System.Windows.Forms.Label()
        Me.txtUrl = New System.Windows.Forms.TextBox()
        Me.btnNuevo = New System.Windows.Forms.Button()
        Me.btnGuardar = New System.Windows.Forms.Button()
        Me.btnEliminar = New System.Windows.Forms.Button()
        Me.btnPermisoTodos = New System.Windows.Forms.Button()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.ofdArchivo = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'MenuTreeView
        '
        Me.MenuTreeView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MenuTreeView.HideSelection = False
        Me.MenuTreeView.Location = New System.Drawing.Point(12, 12)
        Me.MenuTreeView.Name = "MenuTreeView"
        Me.MenuTreeView.Size = New System.Drawing.Size(300, 456)
        Me.MenuTreeView.TabIndex = 0
        '
        'lblClave
        '
        Me.lblClave.AutoSize = True
        Me.lblClave.Location = New System.Drawing.Point(325, 15)
        Me.lblClave.Name = "lblClave"
        Me.lblClave.Text = "Clave:"
        '
        'txtClave
        '
        Me.txtClave.Location = New System.Drawing.Point(450, 12)
        Me.txtClave.MaxLength = 50
        Me.txtClave.Name = "txtClave"
        Me.txtClave.Size = New System.Drawing.Size(120, 20)
        Me.txtClave.TabIndex = 1
        '
        'lblOpcion
        '
        Me.lblOpcion.AutoSize = True
        Me.lblOpcion.Location = New System.Drawing.Point(325, 41)
        Me.lblOpcion.Name = "lblOpcion"
        Me.lblOpcion.Text = "Opción:"
        '
        'txtOpcion
        '
        Me.txtOpcion.Location = New System.Drawing.Point(450, 38)
        Me.txtOpcion.MaxLength = 100
        Me.txtOpcion.Name = "txtOpcion"
        Me.txtOpcion.Size = New System.Drawing.Size(300, 20)
        Me.txtOpcion.TabIndex = 2
        '
        'lblDescripcion
        '
        Me.lblDescripcion.AutoSize = True
        Me.lblDescripcion.Location = New System.Drawing.Point(325, 67)
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.Text = "Descripción:"
        '
        'txtDescripcion
        '
        Me.txtDescripcion.Location = New System.Drawing.Point(450, 64)
        Me.txtDescripcion.MaxLength = 250
        Me.txtDescripcion.Name = "txtDescripcion"
        Me.txtDescripcion.Size = New System.Drawing.Size(300, 20)
        Me.txtDescripcion.TabIndex = 3
        '
        'chkSubmenu
        '
        Me.chkSubmenu.AutoSize = True
        Me.chkSubmenu.Location = New System.Drawing.Point(450, 90)
        Me.chkSubmenu.Name = "chkSubmenu"
        Me.chkSubmenu.TabIndex = 4
        Me.chkSubmenu.Text = "Submenú (agrupa otras opciones)"
        '
        'lblTipo
        '
        Me.lblTipo.AutoSize = True
        Me.lblTipo.Location = New System.Drawing.Point(325, 122)
        Me.lblTipo.Name = "lblTipo"
        Me.lblTipo.Text = "Tipo de acción:"
        '
        'cboTipo
        '
        Me.cboTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipo.Location = New System.Drawing.Point(450, 119)
        Me.cboTipo.Name = "cboTipo"
        Me.cboTipo.Size = New System.Drawing.Size(160, 21)
        Me.cboTipo.TabIndex = 5
        '
        'lblArchivo
        '
        Me.lblArchivo.AutoSize = True
        Me.lblArchivo.Location = New System.Drawing.Point(325, 148)
        Me.lblArchivo.Name = "lblArchivo"
        Me.lblArchivo.Text = "Archivo u objeto (F4):"
        '
        'txtArchivo
        '
        Me.txtArchivo.Location = New System.Drawing.Point(450, 145)
        Me.txtArchivo.MaxLength = 250
        Me.txtArchivo.Name = "txtArchivo"
        Me.txtArchivo.Size = New System.Drawing.Size(260, 20)
        Me.txtArchivo.TabIndex = 6
        '
        'btnAyuda
        '
        Me.btnAyuda.Location = New System.Drawing.Point(715, 144)
        Me.btnAyuda.Name = "btnAyuda"
        Me.btnAyuda.Size = New System.Drawing.Size(35, 22)
        Me.btnAyuda.TabIndex = 7
        Me.btnAyuda.Text = "..."
        '
        'lblParametros
        '
        Me.lblParametros.AutoSize = True
        Me.lblParametros.Location = New System.Drawing.Point(325, 174)
        Me.lblParametros.Name = "lblParametros"
        Me.lblParametros.Text = "Parámetros:"
        '
        'txtParametros
        '
        Me.txtParametros.Location = New System.Drawing.Point(450, 171)
        Me.txtParametros.MaxLength = 250
        Me.txtParametros.Name = "txtParametros"
        Me.txtParametros.Size = New System.Drawing.Size(300, 20)
        Me.txtParametros.TabIndex = 8
        '
        'lblUrl
        '
        Me.lblUrl.AutoSize = True
        Me.lblUrl.Location = New System.Drawing.Point(325, 200)
        Me.lblUrl.Name = "lblUrl"
        Me.lblUrl.Text = "Documentación (URL):"
        '
        'txtUrl
        '
        Me.txtUrl.Location = New System.Drawing.Point(450, 197)
        Me.txtUrl.MaxLength = 250
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.Size = New System.Drawing.Size(300, 20)
        Me.txtUrl.TabIndex = 9
        '
        'btnNuevo
        '
        Me.btnNuevo.Location = New System.Drawing.Point(450, 235)
        Me.btnNuevo.Name = "btnNuevo"
        Me.btnNuevo.Size = New System.Drawing.Size(95, 25)
        Me.btnNuevo.TabIndex = 10
        Me.btnNuevo.Text = "Nueva opción"
        '
        'btnGuardar
        '
        Me.btnGuardar.Location = New System.Drawing.Point(552, 235)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(95, 25)
        Me.btnGuardar.TabIndex = 11
        Me.btnGuardar.Text = "Guardar"
        '
        'btnEliminar
        '
        Me.btnEliminar.Location = New System.Drawing.Point(655, 235)
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(95, 25)
        Me.btnEliminar.TabIndex = 12
        Me.btnEliminar.Text = "Eliminar"
        '
        'btnPermisoTodos
        '
        Me.btnPermisoTodos.Location = New System.Drawing.Point(450, 266)
        Me.btnPermisoTodos.Name = "btnPermisoTodos"
        Me.btnPermisoTodos.Size = New System.Drawing.Size(197, 25)
        Me.btnPermisoTodos.TabIndex = 13
        Me.btnPermisoTodos.Text = "Dar permiso a todos los usuarios"
        '
        'lblEstado
        '
        Me.lblEstado.Location = New System.Drawing.Point(325, 305)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(425, 40)
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCerrar.Location = New System.Drawing.Point(655, 443)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(95, 25)
        Me.btnCerrar.TabIndex = 14
        Me.btnCerrar.Text = "Cerrar"
        '
        'xESC100013
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCerrar
        Me.ClientSize = New System.Drawing.Size(764, 480)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.MenuTreeView, Me.lblClave, Me.txtClave, Me.lblOpcion, Me.txtOpcion, Me.lblDescripcion, Me.txtDescripcion, Me.chkSubmenu, Me.lblTipo, Me.cboTipo, Me.lblArchivo, Me.txtArchivo, Me.btnAyuda, Me.lblParametros, Me.txtParametros, Me.lblUrl, Me.txtUrl, Me.btnNuevo, Me.btnGuardar, Me.btnEliminar, Me.btnPermisoTodos, Me.lblEstado, Me.btnCerrar})
        Me.Name = "xESC100013"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuración del menú"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuTreeView As System.Windows.Forms.TreeView
    Friend WithEvents lblClave As System.Windows.Forms.Label
    Friend WithEvents txtClave As System.Windows.Forms.TextBox
    Friend WithEvents lblOpcion As System.Windows.Forms.Label
    Friend WithEvents txtOpcion As System.Windows.Forms.TextBox
    Friend WithEvents lblDescripcion As System.Windows.Forms.Label
    Friend WithEvents txtDescripcion As System.Windows.Forms.TextBox
    Friend WithEvents chkSubmenu As System.Windows.Forms.CheckBox
    Friend WithEvents lblTipo As System.Windows.Forms.Label
    Friend WithEvents cboTipo As System.Windows.Forms.ComboBox
    Friend WithEvents lblArchivo As System.Windows.Forms.Label
    Friend WithEvents txtArchivo As System.Windows.Forms.TextBox
    Friend WithEvents btnAyuda As System.Windows.Forms.Button
    Friend WithEvents lblParametros As System.Windows.Forms.Label
    Friend WithEvents txtParametros As System.Windows.Forms.TextBox
    Friend WithEvents lblUrl As System.Windows.Forms.Label
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents btnNuevo As System.Windows.Forms.Button
    Friend WithEvents btnGuardar As System.Windows.Forms.Button
    Friend WithEvents btnEliminar As System.Windows.Forms.Button
    Friend WithEvents btnPermisoTodos As System.Windows.Forms.Button
    Friend WithEvents lblEstado As System.Windows.Forms.Label
    Friend WithEvents btnCerrar As System.Windows.Forms.Button
    Friend WithEvents ofdArchivo As System.Windows.Forms.OpenFileDialog
End Class
End Namespace
