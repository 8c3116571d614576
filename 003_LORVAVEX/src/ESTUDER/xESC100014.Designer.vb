Namespace ESTUDER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xESC100014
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
        Me.BitacoraDataGridView = New System.Windows.Forms.DataGridView()
        CType(Me.BitacoraDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BitacoraDataGridView
        '
        Me.BitacoraDataGridView.AllowUserToAddRows = False
        Me.BitacoraDataGridView.AllowUserToDeleteRows = False
        Me.BitacoraDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.BitacoraDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BitacoraDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.BitacoraDataGridView.Name = "BitacoraDataGridView"
        Me.BitacoraDataGridView.ReadOnly = True
        Me.BitacoraDataGridView.RowHeadersVisible = False
        Me.BitacoraDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.BitacoraDataGridView.Size = New System.Drawing.Size(640, 400)
        Me.BitacoraDataGridView.TabIndex = 0
        '
        'xESC100014
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 400)
        Me.Controls.Add(Me.BitacoraDataGridView)
        Me.Name = "xESC100014"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bitácora"
        CType(Me.BitacoraDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BitacoraDataGridView As System.Windows.Forms.DataGridView
End Class
End Namespace
