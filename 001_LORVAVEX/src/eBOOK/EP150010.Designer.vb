Namespace eBOOK
Partial Public Class EP150010
    Inherits PROCNASA.Forms.Generic.FRM_EBook_Grl1

#Region "Below Windows Generated Code"

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblBookName As System.Windows.Forms.Label
    Friend WithEvents DocumentationButton As System.Windows.Forms.Button
    Friend WithEvents txtMasterName As System.Windows.Forms.TextBox
    'Se requiere para el Diseñador de Windows Forms
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EP150010))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblBookName = New System.Windows.Forms.Label()
        Me.txtMasterName = New System.Windows.Forms.TextBox()
        Me.DocumentationButton = New System.Windows.Forms.Button()
        Me.grpAreaTrabajo.SuspendLayout()
        Me.grpBotones.SuspendLayout()
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPantalla.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancelar
        '
        Me.btnCancelar.TabIndex = 1
        '
        'lblTitulo
        '
        Me.lblTitulo.Text = "RECALCULO DE FORMULAS"
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Controls.Add(Me.DocumentationButton)
        Me.grpAreaTrabajo.Controls.Add(Me.lblBookName)
        Me.grpAreaTrabajo.Controls.Add(Me.txtMasterName)
        Me.grpAreaTrabajo.TabIndex = 0
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.Button1)
        Me.grpBotones.TabIndex = 1
        Me.grpBotones.Controls.SetChildIndex(Me.btnCancelar, 0)
        Me.grpBotones.Controls.SetChildIndex(Me.Button1, 0)
        '
        'StbpnlMensaje
        '
        Me.StbpnlMensaje.Width = 608
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(536, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 32)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Continuar"
        '
        'lblBookName
        '
        Me.lblBookName.AutoSize = True
        Me.lblBookName.Location = New System.Drawing.Point(81, 48)
        Me.lblBookName.Name = "lblBookName"
        Me.lblBookName.Size = New System.Drawing.Size(150, 14)
        Me.lblBookName.TabIndex = 27
        Me.lblBookName.Text = "Nombre del Book a actualizar:"
        '
        'txtMasterName
        '
        Me.txtMasterName.Location = New System.Drawing.Point(240, 48)
        Me.txtMasterName.MaxLength = 50
        Me.txtMasterName.Name = "txtMasterName"
        Me.txtMasterName.ReadOnly = True
        Me.txtMasterName.Size = New System.Drawing.Size(411, 20)
        Me.txtMasterName.TabIndex = 0
        '
        'DocumentationButton
        '
        Me.DocumentationButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentationButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocumentationButton.Image = CType(resources.GetObject("DocumentationButton.Image"), System.Drawing.Image)
        Me.DocumentationButton.Location = New System.Drawing.Point(702, 6)
        Me.DocumentationButton.Name = "DocumentationButton"
        Me.DocumentationButton.Size = New System.Drawing.Size(55, 48)
        Me.DocumentationButton.TabIndex = 28
        '
        'EP150010
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Name = "EP150010"
        Me.Text = "Recalculo de Formulas"
        Me.grpAreaTrabajo.ResumeLayout(False)
        Me.grpAreaTrabajo.PerformLayout()
        Me.grpBotones.ResumeLayout(False)
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPantalla.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
