Namespace MINETRA.WinForms
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class SP100011
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()>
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

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.lblTitle = New System.Windows.Forms.Label()
            Me.lblInfo = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'lblTitle
            '
            Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
            Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(31, 73, 125)
            Me.lblTitle.Location = New System.Drawing.Point(0, 0)
            Me.lblTitle.Name = "lblTitle"
            Me.lblTitle.Size = New System.Drawing.Size(420, 146)
            Me.lblTitle.TabIndex = 0
            Me.lblTitle.Text = "LORVAVEX"
            Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'lblInfo
            '
            Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.lblInfo.Location = New System.Drawing.Point(0, 146)
            Me.lblInfo.Name = "lblInfo"
            Me.lblInfo.Padding = New System.Windows.Forms.Padding(8, 0, 8, 0)
            Me.lblInfo.Size = New System.Drawing.Size(420, 34)
            Me.lblInfo.TabIndex = 1
            Me.lblInfo.Text = "Iniciando..."
            Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'SP100011
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.Color.White
            Me.ClientSize = New System.Drawing.Size(420, 180)
            Me.Controls.Add(Me.lblTitle)
            Me.Controls.Add(Me.lblInfo)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.ControlBox = False
            Me.Name = "SP100011"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "LORVAVEX"
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents lblTitle As System.Windows.Forms.Label
        Public WithEvents lblInfo As System.Windows.Forms.Label
    End Class
End Namespace
