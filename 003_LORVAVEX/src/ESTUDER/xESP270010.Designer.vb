Namespace ESTUDER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xESP270010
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
        Me.lblLista = New System.Windows.Forms.Label()
        Me.StepsDataGridView = New System.Windows.Forms.DataGridView()
        Me.btnEjecutarPaso = New System.Windows.Forms.Button()
        Me.btnEjecutarLista = New System.Windows.Forms.Button()
        Me.btnRestablecer = New System.Windows.Forms.Button()
        Me.btnCerrar = New System.Windows.Forms.Button()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.lblBitacora = New System.Windows.Forms.Label()
        Me.LogDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.StepsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblLista
        '
        Me.lblLista.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblLista.Location = New System.Drawing.Point(12, 9)
        Me.lblLista.Name = "lblLista"
        Me.lblLista.Size = New System.Drawing.Size(560, 20)
        Me.lblLista.TabIndex = 0
        '
        'StepsDataGridView
        '
        Me.StepsDataGridView.AllowUserToAddRows = False
        Me.StepsDataGridView.AllowUserToDeleteRows = False
        Me.StepsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StepsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.StepsDataGridView.Location = New System.Drawing.Point(12, 32)
        Me.StepsDataGridView.MultiSelect = False
        Me.StepsDataGridView.Name = "StepsDataGridView"
        Me.StepsDataGridView.ReadOnly = True
        Me.StepsDataGridView.RowHeadersVisible = False
        Me.StepsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.StepsDataGridView.Size = New System.Drawing.Size(560, 170)
        Me.StepsDataGridView.TabIndex = 1
        '
        'btnEjecutarPaso
        '
        Me.btnEjecutarPaso.Location = New System.Drawing.Point(12, 208)
        Me.btnEjecutarPaso.Name = "btnEjecutarPaso"
        Me.btnEjecutarPaso.Size = New System.Drawing.Size(110, 25)
        Me.btnEjecutarPaso.TabIndex = 2
        Me.btnEjecutarPaso.Text = "Ejecutar paso"
        '
        'btnEjecutarLista
        '
        Me.btnEjecutarLista.Location = New System.Drawing.Point(128, 208)
        Me.btnEjecutarLista.Name = "btnEjecutarLista"
        Me.btnEjecutarLista.Size = New System.Drawing.Size(110, 25)
        Me.btnEjecutarLista.TabIndex = 3
        Me.btnEjecutarLista.Text = "Ejecutar lista"
        '
        'btnRestablecer
        '
        Me.btnRestablecer.Location = New System.Drawing.Point(244, 208)
        Me.btnRestablecer.Name = "btnRestablecer"
        Me.btnRestablecer.Size = New System.Drawing.Size(110, 25)
        Me.btnRestablecer.TabIndex = 4
        Me.btnRestablecer.Text = "Restablecer"
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.Location = New System.Drawing.Point(497, 208)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(75, 25)
        Me.btnCerrar.TabIndex = 5
        Me.btnCerrar.Text = "Cerrar"
        '
        'lblEstado
        '
        Me.lblEstado.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEstado.Location = New System.Drawing.Point(12, 238)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(560, 32)
        Me.lblEstado.TabIndex = 6
        '
        'lblBitacora
        '
        Me.lblBitacora.Location = New System.Drawing.Point(12, 272)
        Me.lblBitacora.Name = "lblBitacora"
        Me.lblBitacora.Size = New System.Drawing.Size(200, 16)
        Me.lblBitacora.TabIndex = 7
        Me.lblBitacora.Text = "Bitácora de la lista:"
        '
        'LogDataGridView
        '
        Me.LogDataGridView.AllowUserToAddRows = False
        Me.LogDataGridView.AllowUserToDeleteRows = False
        Me.LogDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.LogDataGridView.Location = New System.Drawing.Point(12, 291)
        Me.LogDataGridView.Name = "LogDataGridView"
        Me.LogDataGridView.ReadOnly = True
        Me.LogDataGridView.RowHeadersVisible = False
        Me.LogDataGridView.Size = New System.Drawing.Size(560, 160)
        Me.LogDataGridView.TabIndex = 8
        '
        'xESP270010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 463)
        Me.Controls.Add(Me.LogDataGridView)
        Me.Controls.Add(Me.lblBitacora)
        Me.Controls.Add(Me.lblEstado)
        Me.Controls.Add(Me.btnCerrar)
        Me.Controls.Add(Me.btnRestablecer)
        Me.Controls.Add(Me.btnEjecutarLista)
        Me.Controls.Add(Me.btnEjecutarPaso)
        Me.Controls.Add(Me.StepsDataGridView)
        Me.Controls.Add(Me.lblLista)
        Me.Name = "xESP270010"
        Me.Text = "Ejecución de lista de tareas"
        CType(Me.StepsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblLista As System.Windows.Forms.Label
    Friend WithEvents StepsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents btnEjecutarPaso As System.Windows.Forms.Button
    Friend WithEvents btnEjecutarLista As System.Windows.Forms.Button
    Friend WithEvents btnRestablecer As System.Windows.Forms.Button
    Friend WithEvents btnCerrar As System.Windows.Forms.Button
    Friend WithEvents lblEstado As System.Windows.Forms.Label
    Friend WithEvents lblBitacora As System.Windows.Forms.Label
    Friend WithEvents LogDataGridView As System.Windows.Forms.DataGridView
End Class
End Namespace
