Namespace PROCNASA.Forms.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_EBook_Grl1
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
        Me.pnlPantalla = New System.Windows.Forms.Panel()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.grpAreaTrabajo = New System.Windows.Forms.GroupBox()
        Me.grpBotones = New System.Windows.Forms.GroupBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.StaBar = New System.Windows.Forms.StatusBar()
        Me.StbpnlEstatus = New System.Windows.Forms.StatusBarPanel()
        Me.StbpnlMensaje = New System.Windows.Forms.StatusBarPanel()
        Me.pnlPantalla.SuspendLayout()
        Me.grpBotones.SuspendLayout()
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPantalla
        '
        Me.pnlPantalla.Controls.Add(Me.grpBotones)
        Me.pnlPantalla.Controls.Add(Me.grpAreaTrabajo)
        Me.pnlPantalla.Controls.Add(Me.lblTitulo)
        Me.pnlPantalla.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPantalla.Location = New System.Drawing.Point(0, 0)
        Me.pnlPantalla.Name = "pnlPantalla"
        Me.pnlPantalla.Size = New System.Drawing.Size(774, 522)
        Me.pnlPantalla.TabIndex = 0
        '
        'lblTitulo
        '
        Me.lblTitulo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitulo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(774, 32)
        Me.lblTitulo.TabIndex = 2
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAreaTrabajo.Location = New System.Drawing.Point(6, 34)
        Me.grpAreaTrabajo.Name = "grpAreaTrabajo"
        Me.grpAreaTrabajo.Size = New System.Drawing.Size(762, 428)
        Me.grpAreaTrabajo.TabIndex = 0
        Me.grpAreaTrabajo.TabStop = False
        '
        'grpBotones
        '
        Me.grpBotones.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBotones.Controls.Add(Me.btnCancelar)
        Me.grpBotones.Location = New System.Drawing.Point(6, 464)
        Me.grpBotones.Name = "grpBotones"
        Me.grpBotones.Size = New System.Drawing.Size(762, 56)
        Me.grpBotones.TabIndex = 1
        Me.grpBotones.TabStop = False
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Location = New System.Drawing.Point(648, 16)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(104, 32)
        Me.btnCancelar.TabIndex = 1
        Me.btnCancelar.Text = "&Cancelar"
        '
        'StaBar
        '
        Me.StaBar.Location = New System.Drawing.Point(0, 522)
        Me.StaBar.Name = "StaBar"
        Me.StaBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StbpnlEstatus, Me.StbpnlMensaje})
        Me.StaBar.ShowPanels = True
        Me.StaBar.Size = New System.Drawing.Size(774, 22)
        Me.StaBar.TabIndex = 1
        '
        'StbpnlEstatus
        '
        Me.StbpnlEstatus.Name = "StbpnlEstatus"
        Me.StbpnlEstatus.Width = 150
        '
        'StbpnlMensaje
        '
        Me.StbpnlMensaje.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StbpnlMensaje.Name = "StbpnlMensaje"
        Me.StbpnlMensaje.Width = 608
        '
        'FRM_EBook_Grl1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.pnlPantalla)
        Me.Controls.Add(Me.StaBar)
        Me.KeyPreview = True
        Me.Name = "FRM_EBook_Grl1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlPantalla.ResumeLayout(False)
        Me.grpBotones.ResumeLayout(False)
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlPantalla As System.Windows.Forms.Panel
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents grpAreaTrabajo As System.Windows.Forms.GroupBox
    Friend WithEvents grpBotones As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents StaBar As System.Windows.Forms.StatusBar
    Friend WithEvents StbpnlEstatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StbpnlMensaje As System.Windows.Forms.StatusBarPanel
End Class
End Namespace
