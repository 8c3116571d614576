Namespace eBOOK
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTRL_COMMONTEMPLATEPROMPTS
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpAreaTrabajo As System.Windows.Forms.GroupBox
    Friend WithEvents dtgPrompts As System.Windows.Forms.DataGrid
    Friend WithEvents dvBooks As System.Data.DataView
    Friend WithEvents dtBooks As System.Data.DataTable
    Friend WithEvents cve_bloqcomp As System.Data.DataColumn
    Friend WithEvents des_bloqcomp As System.Data.DataColumn
    Friend WithEvents Prompt As System.Data.DataColumn
    Friend WithEvents Anterior As System.Data.DataColumn
    Friend WithEvents dsBooks As System.Data.DataSet
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpAreaTrabajo = New System.Windows.Forms.GroupBox()
        Me.dtgPrompts = New System.Windows.Forms.DataGrid()
        Me.dvBooks = New System.Data.DataView()
        Me.dtBooks = New System.Data.DataTable()
        Me.cve_bloqcomp = New System.Data.DataColumn()
        Me.des_bloqcomp = New System.Data.DataColumn()
        Me.Prompt = New System.Data.DataColumn()
        Me.Anterior = New System.Data.DataColumn()
        Me.dsBooks = New System.Data.DataSet()
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle()
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.grpAreaTrabajo.SuspendLayout()
        CType(Me.dtgPrompts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvBooks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtBooks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsBooks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Controls.Add(Me.dtgPrompts)
        Me.grpAreaTrabajo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAreaTrabajo.Location = New System.Drawing.Point(0, 0)
        Me.grpAreaTrabajo.Name = "grpAreaTrabajo"
        Me.grpAreaTrabajo.Size = New System.Drawing.Size(576, 104)
        Me.grpAreaTrabajo.TabIndex = 0
        Me.grpAreaTrabajo.TabStop = False
        '
        'dtgPrompts
        '
        Me.dtgPrompts.AllowSorting = False
        Me.dtgPrompts.CaptionVisible = False
        Me.dtgPrompts.DataMember = ""
        Me.dtgPrompts.DataSource = Me.dvBooks
        Me.dtgPrompts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtgPrompts.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dtgPrompts.Location = New System.Drawing.Point(3, 16)
        Me.dtgPrompts.Name = "dtgPrompts"
        Me.dtgPrompts.Size = New System.Drawing.Size(570, 85)
        Me.dtgPrompts.TabIndex = 0
        Me.dtgPrompts.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'dvBooks
        '
        Me.dvBooks.AllowDelete = False
        Me.dvBooks.AllowNew = False
        Me.dvBooks.Table = Me.dtBooks
        '
        'dtBooks
        '
        Me.dtBooks.Columns.AddRange(New System.Data.DataColumn() {Me.cve_bloqcomp, Me.des_bloqcomp, Me.Prompt, Me.Anterior})
        Me.dtBooks.TableName = "dtBooks"
        '
        'cve_bloqcomp
        '
        Me.cve_bloqcomp.ColumnName = "cve_bloq"
        Me.cve_bloqcomp.DataType = GetType(Integer)
        '
        'des_bloqcomp
        '
        Me.des_bloqcomp.ColumnName = "des_bloq"
        '
        'Prompt
        '
        Me.Prompt.ColumnName = "Prompt"
        Me.Prompt.DefaultValue = ""
        Me.Prompt.MaxLength = 100
        '
        'Anterior
        '
        Me.Anterior.ColumnName = "Anterior"
        Me.Anterior.DataType = GetType(Boolean)
        Me.Anterior.DefaultValue = False
        '
        'dsBooks
        '
        Me.dsBooks.DataSetName = "Books"
        Me.dsBooks.Locale = New System.Globalization.CultureInfo("en")
        Me.dsBooks.Tables.AddRange(New System.Data.DataTable() {Me.dtBooks})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AllowSorting = False
        Me.DataGridTableStyle1.DataGrid = Me.dtgPrompts
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn1, Me.DataGridTextBoxColumn2})
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle1.MappingName = "dtBooks"
        '
        'DataGridTextBoxColumn1
        '
        Me.DataGridTextBoxColumn1.Format = ""
        Me.DataGridTextBoxColumn1.FormatInfo = Nothing
        Me.DataGridTextBoxColumn1.HeaderText = "Book"
        Me.DataGridTextBoxColumn1.MappingName = "des_bloq"
        Me.DataGridTextBoxColumn1.NullText = ""
        Me.DataGridTextBoxColumn1.ReadOnly = True
        Me.DataGridTextBoxColumn1.Width = 150
        '
        'DataGridTextBoxColumn2
        '
        Me.DataGridTextBoxColumn2.Format = ""
        Me.DataGridTextBoxColumn2.FormatInfo = Nothing
        Me.DataGridTextBoxColumn2.HeaderText = "Etiqueta"
        Me.DataGridTextBoxColumn2.MappingName = "Prompt"
        Me.DataGridTextBoxColumn2.NullText = ""
        Me.DataGridTextBoxColumn2.Width = 150
        '
        'CTRL_COMMONTEMPLATEPROMPTS
        '
        Me.Controls.Add(Me.grpAreaTrabajo)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CTRL_COMMONTEMPLATEPROMPTS"
        Me.Size = New System.Drawing.Size(576, 104)
        Me.grpAreaTrabajo.ResumeLayout(False)
        CType(Me.dtgPrompts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvBooks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtBooks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsBooks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
