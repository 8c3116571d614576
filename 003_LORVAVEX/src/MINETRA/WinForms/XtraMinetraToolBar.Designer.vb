Namespace MINETRA.WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XtraMinetraToolBar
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
        Me.ToolBarToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ProductsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.TrainingToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolBarToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBarToolStrip
        '
        Me.ToolBarToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolBarToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolBarToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProductsToolStripButton, Me.TrainingToolStripButton})
        Me.ToolBarToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolBarToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolBarToolStrip.Name = "ToolBarToolStrip"
        Me.ToolBarToolStrip.Size = New System.Drawing.Size(47, 340)
        Me.ToolBarToolStrip.TabIndex = 0
        '
        'ProductsToolStripButton
        '
        Me.ProductsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ProductsToolStripButton.Name = "ProductsToolStripButton"
        Me.ProductsToolStripButton.Text = "Productos"
        Me.ProductsToolStripButton.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        Me.ProductsToolStripButton.ToolTipText = "Administración de productos instalados"
        '
        'TrainingToolStripButton
        '
        Me.TrainingToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TrainingToolStripButton.Name = "TrainingToolStripButton"
        Me.TrainingToolStripButton.Text = "Entrenamiento"
        Me.TrainingToolStripButton.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        Me.TrainingToolStripButton.ToolTipText = "Área de entrenamiento de los productos instalados"
        '
        'XtraMinetraToolBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolBarToolStrip)
        Me.Name = "XtraMinetraToolBar"
        Me.Size = New System.Drawing.Size(47, 340)
        Me.ToolBarToolStrip.ResumeLayout(False)
        Me.ToolBarToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolBarToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ProductsToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrainingToolStripButton As System.Windows.Forms.ToolStripButton
End Class
End Namespace
