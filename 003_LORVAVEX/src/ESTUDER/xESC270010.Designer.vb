Namespace ESTUDER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xESC270010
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
        Me.lblListas = New System.Windows.Forms.Label()
        Me.lstListas = New System.Windows.Forms.ListBox()
        Me.btnNueva = New System.Windows.Forms.Button()
        Me.lblNombre = New System.Windows.Forms.Label()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.lblPasos = New System.Windows.Forms.Label()
        Me.lstPasos = New System.Windows.Forms.ListBox()
        Me.btnAgregar = New System.Windows.Forms.Button()
        Me.btnQuitar = New System.Windows.Forms.Button()
        Me.btnSubir = New System.Windows.Forms.Button()
        Me.btnBajar = New System.Windows.Forms.Button()
        Me.lblPreProc = New System.Windows.Forms.Label()
        Me.txtPreProc = New System.Windows.Forms.TextBox()
        Me.lblVariables = New System.Windows.Forms.Label()
        Me.lstVariables = New System.Windows.Forms.ListBox()
        Me.btnGuardar = New System.Windows.Forms.Button()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.mnuOpciones = New System.Windows.Forms.ContextMenu()
        Me.SuspendLayout()
        '
        'lblListas
        '
        Me.lblListas.Location = New System.Drawing.Point(12, 9)
        Me.lblListas.Name = "lblListas"
        Me.lblListas.Size = New System.Drawing.Size(200, 16)
        Me.lblListas.TabIndex = 0
        Me.lblListas.Text = "Listas de tareas:"
        '
        'lstListas
        '
        Me.lstListas.Location = New System.Drawing.Point(12, 28)
        Me.lstListas.Name = "lstListas"
        Me.lstListas.Size = New System.Drawing.Size(200, 368)
        Me.lstListas.TabIndex = 1
        '
        'btnNueva
        '
        Me.btnNueva.Location = New System.Drawing.Point(12, 404)
        Me.btnNueva.Name = "btnNueva"
        Me.btnNueva.Size = New System.Drawing.Size(100, 25)
        Me.btnNueva.TabIndex = 2
        Me.btnNueva.Text = "Nueva lista"
        '
        'lblNombre
        '
        Me.lblNombre.Location = New System.Drawing.Point(228, 12)
        Me.lblNombre.Name = "lblNombre"
        Me.lblNombre.Size = New System.Drawing.Size(60, 16)
        Me.lblNombre.TabIndex = 3
        Me.lblNombre.Text = "Nombre:"
        '
        'txtNombre
        '
        Me.txtNombre.Location = New System.Drawing.Point(290, 9)
        Me.txtNombre.MaxLength = 100
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(418, 20)
        Me.txtNombre.TabIndex = 4
        '
        'lblPasos
        '
        Me.lblPasos.Location = New System.Drawing.Point(228, 38)
        Me.lblPasos.Name = "lblPasos"
        Me.lblPasos.Size = New System.Drawing.Size(380, 16)
        Me.lblPasos.TabIndex = 5
        Me.lblPasos.Text = "Pasos (opciones del menú, en el orden en que se ejecutan):"
        '
        'lstPasos
        '
        Me.lstPasos.Location = New System.Drawing.Point(228, 57)
        Me.lstPasos.Name = "lstPasos"
        Me.lstPasos.Size = New System.Drawing.Size(380, 147)
        Me.lstPasos.TabIndex = 6
        '
        'btnAgregar
        '
        Me.btnAgregar.Location = New System.Drawing.Point(614, 57)
        Me.btnAgregar.Name = "btnAgregar"
        Me.btnAgregar.Size = New System.Drawing.Size(94, 25)
        Me.btnAgregar.TabIndex = 7
        Me.btnAgregar.Text = "Agregar paso..."
        '
        'btnQuitar
        '
        Me.btnQuitar.Location = New System.Drawing.Point(614, 88)
        Me.btnQuitar.Name = "btnQuitar"
        Me.btnQuitar.Size = New System.Drawing.Size(94, 25)
        Me.btnQuitar.TabIndex = 8
        Me.btnQuitar.Text = "Quitar"
        '
        'btnSubir
        '
        Me.btnSubir.Location = New System.Drawing.Point(614, 119)
        Me.btnSubir.Name = "btnSubir"
        Me.btnSubir.Size = New System.Drawing.Size(94, 25)
        Me.btnSubir.TabIndex = 9
        Me.btnSubir.Text = "Subir"
        '
        'btnBajar
        '
        Me.btnBajar.Location = New System.Drawing.Point(614, 150)
        Me.btnBajar.Name = "btnBajar"
        Me.btnBajar.Size = New System.Drawing.Size(94, 25)
        Me.btnBajar.TabIndex = 10
        Me.btnBajar.Text = "Bajar"
        '
        'lblPreProc
        '
        Me.lblPreProc.Location = New System.Drawing.Point(228, 212)
        Me.lblPreProc.Name = "lblPreProc"
        Me.lblPreProc.Size = New System.Drawing.Size(300, 30)
        Me.lblPreProc.TabIndex = 11
        Me.lblPreProc.Text = "Pre-proceso del paso: sus variables de sesión, una por línea (NOMBRE=valor):"
        '
        'txtPreProc
        '
        Me.txtPreProc.AcceptsReturn = True
        Me.txtPreProc.Location = New System.Drawing.Point(228, 245)
        Me.txtPreProc.Multiline = True
        Me.txtPreProc.Name = "txtPreProc"
        Me.txtPreProc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPreProc.Size = New System.Drawing.Size(300, 151)
        Me.txtPreProc.TabIndex = 12
        '
        'lblVariables
        '
        Me.lblVariables.Location = New System.Drawing.Point(538, 212)
        Me.lblVariables.Name = "lblVariables"
        Me.lblVariables.Size = New System.Drawing.Size(170, 30)
        Me.lblVariables.TabIndex = 13
        Me.lblVariables.Text = "Variables de la opción (doble clic para agregarla):"
        '
        'lstVariables
        '
        Me.lstVariables.Location = New System.Drawing.Point(538, 245)
        Me.lstVariables.Name = "lstVariables"
        Me.lstVariables.Size = New System.Drawing.Size(170, 147)
        Me.lstVariables.TabIndex = 14
        '
        'btnGuardar
        '
        Me.btnGuardar.Location = New System.Drawing.Point(527, 404)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(88, 25)
        Me.btnGuardar.TabIndex = 15
        Me.btnGuardar.Text = "Guardar"
        '
        'btnCerrar
        '
        Me.btnCerrar.Location = New System.Drawing.Point(621, 404)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(88, 25)
        Me.btnCerrar.TabIndex = 16
        Me.btnCerrar.Text = "Cerrar"
        '
        'lblEstado
        '
        Me.lblEstado.Location = New System.Drawing.Point(118, 408)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(400, 16)
        Me.lblEstado.TabIndex = 17
        '
        'xESC270010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 441)
        Me.Controls.Add(Me.lblEstado)
        Me.Controls.Add(Me.btnCerrar)
        Me.Controls.Add(Me.btnGuardar)
        Me.Controls.Add(Me.lstVariables)
        Me.Controls.Add(Me.lblVariables)
        Me.Controls.Add(Me.txtPreProc)
        Me.Controls.Add(Me.lblPreProc)
        Me.Controls.Add(Me.btnBajar)
        Me.Controls.Add(Me.btnSubir)
        Me.Controls.Add(Me.btnQuitar)
        Me.Controls.Add(Me.btnAgregar)
        Me.Controls.Add(Me.lstPasos)
        Me.Controls.Add(Me.lblPasos)
        Me.Controls.Add(Me.txtNombre)
        Me.Controls.Add(Me.lblNombre)
        Me.Controls.Add(Me.btnNueva)
        Me.Controls.Add(Me.lstListas)
        Me.Controls.Add(Me.lblListas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "xESC270010"
        Me.Text = "Listas de tareas"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblListas As System.Windows.Forms.Label
    Friend WithEvents lstListas As System.Windows.Forms.ListBox
    Friend WithEvents btnNueva As System.Windows.Forms.Button
    Friend WithEvents lblNombre As System.Windows.Forms.Label
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents lblPasos As System.Windows.Forms.Label
    Friend WithEvents lstPasos As System.Windows.Forms.ListBox
    Friend WithEvents btnAgregar As System.Windows.Forms.Button
    Friend WithEvents btnQuitar As System.Windows.Forms.Button
    Friend WithEvents btnSubir As System.Windows.Forms.Button
    Friend WithEvents btnBajar As System.Windows.Forms.Button
    Friend WithEvents lblPreProc As System.Windows.Forms.Label
    Friend WithEvents txtPreProc As System.Windows.Forms.TextBox
    Friend WithEvents lblVariables As System.Windows.Forms.Label
    Friend WithEvents lstVariables As System.Windows.Forms.ListBox
    Friend WithEvents btnGuardar As System.Windows.Forms.Button
    Friend WithEvents btnCerrar As System.Windows.Forms.Button
    Friend WithEvents lblEstado As System.Windows.Forms.Label
    Friend WithEvents mnuOpciones As System.Windows.Forms.ContextMenu
End Class
End Namespace
