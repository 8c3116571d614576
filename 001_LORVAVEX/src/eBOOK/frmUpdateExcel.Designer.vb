Namespace eBOOK
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateExcel
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DocumentationButton As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pnlAreaTrabajo4 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNotice4 As System.Windows.Forms.Label
    Friend WithEvents btnContinuar4 As System.Windows.Forms.Button
    Friend WithEvents btnRegresar4 As System.Windows.Forms.Button
    Friend WithEvents btnSalir4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtBookName As System.Windows.Forms.TextBox
    Friend WithEvents pnlAreaTrabajo3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNotice As System.Windows.Forms.Label
    Friend WithEvents btnContinuar3 As System.Windows.Forms.Button
    Friend WithEvents btnRegresar3 As System.Windows.Forms.Button
    Friend WithEvents btnSalir3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGrid
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents pnlAreaTrabajo1 As System.Windows.Forms.Panel
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents lblNotice1Old As System.Windows.Forms.Label
    Friend WithEvents btnContinuar1 As System.Windows.Forms.Button
    Friend WithEvents btnRegresar1 As System.Windows.Forms.Button
    Friend WithEvents btnSalir1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents pnlPaso1 As System.Windows.Forms.Label
    Friend WithEvents lblDescPaso1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtFileNameOld As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseOld As System.Windows.Forms.Button
    Friend WithEvents pnlAreaTrabajo5 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNotice1 As System.Windows.Forms.Label
    Friend WithEvents btnContinuar5 As System.Windows.Forms.Button
    Friend WithEvents btnRegresar5 As System.Windows.Forms.Button
    Friend WithEvents btnSalir5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents chkApplyZap As System.Windows.Forms.CheckBox
    Friend WithEvents lstConf As System.Windows.Forms.ListBox
    Friend WithEvents chkNewConf As System.Windows.Forms.CheckBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents pnlAreaTrabajo2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents btnContinuar2 As System.Windows.Forms.Button
    Friend WithEvents btnRegresar2 As System.Windows.Forms.Button
    Friend WithEvents btnSalir2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lstSheet As System.Windows.Forms.ListBox
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents grpDataGrid1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpColSelection As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtKeyColumn As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtUpdateColumn As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtFieldName As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtKeyFieldName As System.Windows.Forms.TextBox
    Friend WithEvents DataGrid3 As System.Windows.Forms.DataGrid
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateExcel))
        Me.pnlAreaTrabajo4 = New System.Windows.Forms.Panel()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.DataGrid3 = New System.Windows.Forms.DataGrid()
        Me.txtKeyFieldName = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtFieldName = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtBookName = New System.Windows.Forms.TextBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.DocumentationButton = New System.Windows.Forms.Button()
        Me.lblNotice4 = New System.Windows.Forms.Label()
        Me.btnContinuar4 = New System.Windows.Forms.Button()
        Me.btnRegresar4 = New System.Windows.Forms.Button()
        Me.btnSalir4 = New System.Windows.Forms.Button()
        Me.pnlAreaTrabajo3 = New System.Windows.Forms.Panel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.btnContinuar3 = New System.Windows.Forms.Button()
        Me.btnRegresar3 = New System.Windows.Forms.Button()
        Me.btnSalir3 = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.grpDataGrid1 = New System.Windows.Forms.GroupBox()
        Me.grpColSelection = New System.Windows.Forms.GroupBox()
        Me.txtUpdateColumn = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtKeyColumn = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGrid()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu()
        Me.pnlAreaTrabajo1 = New System.Windows.Forms.Panel()
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.lblNotice1Old = New System.Windows.Forms.Label()
        Me.btnContinuar1 = New System.Windows.Forms.Button()
        Me.btnRegresar1 = New System.Windows.Forms.Button()
        Me.btnSalir1 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lblDescPaso1 = New System.Windows.Forms.Label()
        Me.pnlPaso1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtFileNameOld = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnBrowseOld = New System.Windows.Forms.Button()
        Me.pnlAreaTrabajo5 = New System.Windows.Forms.Panel()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.chkApplyZap = New System.Windows.Forms.CheckBox()
        Me.lstConf = New System.Windows.Forms.ListBox()
        Me.chkNewConf = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.lblNotice1 = New System.Windows.Forms.Label()
        Me.btnContinuar5 = New System.Windows.Forms.Button()
        Me.btnRegresar5 = New System.Windows.Forms.Button()
        Me.btnSalir5 = New System.Windows.Forms.Button()
        Me.pnlAreaTrabajo2 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.btnContinuar2 = New System.Windows.Forms.Button()
        Me.btnRegresar2 = New System.Windows.Forms.Button()
        Me.btnSalir2 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lstSheet = New System.Windows.Forms.ListBox()
        Me.pnlTitle = New System.Windows.Forms.Panel()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.pnlAreaTrabajo4.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        Me.pnlAreaTrabajo3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.grpDataGrid1.SuspendLayout()
        Me.grpColSelection.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAreaTrabajo1.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlAreaTrabajo5.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.pnlAreaTrabajo2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAreaTrabajo4
        '
        Me.pnlAreaTrabajo4.Controls.Add(Me.GroupBox11)
        Me.pnlAreaTrabajo4.Controls.Add(Me.GroupBox10)
        Me.pnlAreaTrabajo4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaTrabajo4.Location = New System.Drawing.Point(0, 0)
        Me.pnlAreaTrabajo4.Name = "pnlAreaTrabajo4"
        Me.pnlAreaTrabajo4.Size = New System.Drawing.Size(774, 544)
        Me.pnlAreaTrabajo4.TabIndex = 12
        '
        'GroupBox11
        '
        Me.GroupBox11.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox11.Controls.Add(Me.Panel5)
        Me.GroupBox11.Controls.Add(Me.GroupBox12)
        Me.GroupBox11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox11.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(758, 480)
        Me.GroupBox11.TabIndex = 6
        Me.GroupBox11.TabStop = False
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 16)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(752, 56)
        Me.Panel5.TabIndex = 19
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 48)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "4"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(48, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(632, 24)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Seleccione book a utilizar:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.GroupBox12.Controls.Add(Me.DataGrid3)
        Me.GroupBox12.Controls.Add(Me.txtKeyFieldName)
        Me.GroupBox12.Controls.Add(Me.Label15)
        Me.GroupBox12.Controls.Add(Me.txtFieldName)
        Me.GroupBox12.Controls.Add(Me.Label14)
        Me.GroupBox12.Controls.Add(Me.Label8)
        Me.GroupBox12.Controls.Add(Me.txtBookName)
        Me.GroupBox12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox12.Location = New System.Drawing.Point(14, 86)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(732, 387)
        Me.GroupBox12.TabIndex = 15
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Nombre del Book"
        '
        'DataGrid3
        '
        Me.DataGrid3.CaptionVisible = False
        Me.DataGrid3.DataMember = ""
        Me.DataGrid3.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid3.Location = New System.Drawing.Point(11, 60)
        Me.DataGrid3.Name = "DataGrid3"
        Me.DataGrid3.ReadOnly = True
        Me.DataGrid3.Size = New System.Drawing.Size(711, 213)
        Me.DataGrid3.TabIndex = 1
        '
        'txtKeyFieldName
        '
        Me.txtKeyFieldName.Location = New System.Drawing.Point(195, 282)
        Me.txtKeyFieldName.MaxLength = 30
        Me.txtKeyFieldName.Name = "txtKeyFieldName"
        Me.txtKeyFieldName.ReadOnly = True
        Me.txtKeyFieldName.Size = New System.Drawing.Size(411, 21)
        Me.txtKeyFieldName.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(97, 285)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(89, 15)
        Me.Label15.TabIndex = 9
        Me.Label15.Text = "Campo 'Llave':"
        '
        'txtFieldName
        '
        Me.txtFieldName.Location = New System.Drawing.Point(195, 309)
        Me.txtFieldName.MaxLength = 30
        Me.txtFieldName.Name = "txtFieldName"
        Me.txtFieldName.ReadOnly = True
        Me.txtFieldName.Size = New System.Drawing.Size(411, 21)
        Me.txtFieldName.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(67, 312)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(119, 15)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "Campo a actualizar:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(137, 31)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 15)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Book:"
        '
        'txtBookName
        '
        Me.txtBookName.Location = New System.Drawing.Point(195, 30)
        Me.txtBookName.MaxLength = 50
        Me.txtBookName.Name = "txtBookName"
        Me.txtBookName.ReadOnly = True
        Me.txtBookName.Size = New System.Drawing.Size(411, 21)
        Me.txtBookName.TabIndex = 0
        '
        'GroupBox10
        '
        Me.GroupBox10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox10.Controls.Add(Me.DocumentationButton)
        Me.GroupBox10.Controls.Add(Me.lblNotice4)
        Me.GroupBox10.Controls.Add(Me.btnContinuar4)
        Me.GroupBox10.Controls.Add(Me.btnRegresar4)
        Me.GroupBox10.Controls.Add(Me.btnSalir4)
        Me.GroupBox10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox10.Location = New System.Drawing.Point(14, 482)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(752, 56)
        Me.GroupBox10.TabIndex = 7
        Me.GroupBox10.TabStop = False
        '
        'DocumentationButton
        '
        Me.DocumentationButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentationButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DocumentationButton.Image = CType(resources.GetObject("DocumentationButton.Image"), System.Drawing.Image)
        Me.DocumentationButton.Location = New System.Drawing.Point(275, 8)
        Me.DocumentationButton.Name = "DocumentationButton"
        Me.DocumentationButton.Size = New System.Drawing.Size(55, 48)
        Me.DocumentationButton.TabIndex = 63
        '
        'lblNotice4
        '
        Me.lblNotice4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotice4.Location = New System.Drawing.Point(6, 7)
        Me.lblNotice4.Name = "lblNotice4"
        Me.lblNotice4.Size = New System.Drawing.Size(263, 43)
        Me.lblNotice4.TabIndex = 4
        Me.lblNotice4.Text = "Utilice F4 para configurar estos campos"
        '
        'btnContinuar4
        '
        Me.btnContinuar4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinuar4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinuar4.Image = CType(resources.GetObject("btnContinuar4.Image"), System.Drawing.Image)
        Me.btnContinuar4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnContinuar4.Location = New System.Drawing.Point(528, 16)
        Me.btnContinuar4.Name = "btnContinuar4"
        Me.btnContinuar4.Size = New System.Drawing.Size(104, 32)
        Me.btnContinuar4.TabIndex = 1
        Me.btnContinuar4.Text = "     &Finalizar"
        '
        'btnRegresar4
        '
        Me.btnRegresar4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegresar4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegresar4.Image = CType(resources.GetObject("btnRegresar4.Image"), System.Drawing.Image)
        Me.btnRegresar4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegresar4.Location = New System.Drawing.Point(416, 16)
        Me.btnRegresar4.Name = "btnRegresar4"
        Me.btnRegresar4.Size = New System.Drawing.Size(104, 32)
        Me.btnRegresar4.TabIndex = 0
        Me.btnRegresar4.Text = "     &Regresar"
        '
        'btnSalir4
        '
        Me.btnSalir4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir4.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalir4.Image = CType(resources.GetObject("btnSalir4.Image"), System.Drawing.Image)
        Me.btnSalir4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalir4.Location = New System.Drawing.Point(640, 16)
        Me.btnSalir4.Name = "btnSalir4"
        Me.btnSalir4.Size = New System.Drawing.Size(104, 32)
        Me.btnSalir4.TabIndex = 2
        Me.btnSalir4.Text = "&Salir"
        '
        'pnlAreaTrabajo3
        '
        Me.pnlAreaTrabajo3.Controls.Add(Me.GroupBox6)
        Me.pnlAreaTrabajo3.Controls.Add(Me.GroupBox7)
        Me.pnlAreaTrabajo3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaTrabajo3.Location = New System.Drawing.Point(0, 0)
        Me.pnlAreaTrabajo3.Name = "pnlAreaTrabajo3"
        Me.pnlAreaTrabajo3.Size = New System.Drawing.Size(774, 544)
        Me.pnlAreaTrabajo3.TabIndex = 11
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.lblNotice)
        Me.GroupBox6.Controls.Add(Me.btnContinuar3)
        Me.GroupBox6.Controls.Add(Me.btnRegresar3)
        Me.GroupBox6.Controls.Add(Me.btnSalir3)
        Me.GroupBox6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox6.Location = New System.Drawing.Point(14, 482)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(752, 56)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        '
        'lblNotice
        '
        Me.lblNotice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotice.Location = New System.Drawing.Point(8, 19)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Size = New System.Drawing.Size(394, 32)
        Me.lblNotice.TabIndex = 3
        '
        'btnContinuar3
        '
        Me.btnContinuar3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinuar3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinuar3.Image = CType(resources.GetObject("btnContinuar3.Image"), System.Drawing.Image)
        Me.btnContinuar3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnContinuar3.Location = New System.Drawing.Point(528, 16)
        Me.btnContinuar3.Name = "btnContinuar3"
        Me.btnContinuar3.Size = New System.Drawing.Size(104, 32)
        Me.btnContinuar3.TabIndex = 1
        Me.btnContinuar3.Text = "     &Continuar"
        '
        'btnRegresar3
        '
        Me.btnRegresar3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegresar3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegresar3.Image = CType(resources.GetObject("btnRegresar3.Image"), System.Drawing.Image)
        Me.btnRegresar3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegresar3.Location = New System.Drawing.Point(416, 16)
        Me.btnRegresar3.Name = "btnRegresar3"
        Me.btnRegresar3.Size = New System.Drawing.Size(104, 32)
        Me.btnRegresar3.TabIndex = 0
        Me.btnRegresar3.Text = "     &Regresar"
        '
        'btnSalir3
        '
        Me.btnSalir3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalir3.Image = CType(resources.GetObject("btnSalir3.Image"), System.Drawing.Image)
        Me.btnSalir3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalir3.Location = New System.Drawing.Point(640, 16)
        Me.btnSalir3.Name = "btnSalir3"
        Me.btnSalir3.Size = New System.Drawing.Size(104, 32)
        Me.btnSalir3.TabIndex = 2
        Me.btnSalir3.Text = "&Salir"
        '
        'GroupBox7
        '
        Me.GroupBox7.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox7.Controls.Add(Me.grpDataGrid1)
        Me.GroupBox7.Controls.Add(Me.Panel4)
        Me.GroupBox7.Controls.Add(Me.GroupBox8)
        Me.GroupBox7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox7.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(758, 480)
        Me.GroupBox7.TabIndex = 6
        Me.GroupBox7.TabStop = False
        '
        'grpDataGrid1
        '
        Me.grpDataGrid1.Controls.Add(Me.grpColSelection)
        Me.grpDataGrid1.Controls.Add(Me.DataGrid1)
        Me.grpDataGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDataGrid1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDataGrid1.Location = New System.Drawing.Point(3, 72)
        Me.grpDataGrid1.Name = "grpDataGrid1"
        Me.grpDataGrid1.Size = New System.Drawing.Size(752, 405)
        Me.grpDataGrid1.TabIndex = 20
        Me.grpDataGrid1.TabStop = False
        Me.grpDataGrid1.Text = "Datos en la Hoja de Trabajo"
        '
        'grpColSelection
        '
        Me.grpColSelection.Controls.Add(Me.txtUpdateColumn)
        Me.grpColSelection.Controls.Add(Me.Label13)
        Me.grpColSelection.Controls.Add(Me.txtKeyColumn)
        Me.grpColSelection.Controls.Add(Me.Label9)
        Me.grpColSelection.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpColSelection.Location = New System.Drawing.Point(3, 302)
        Me.grpColSelection.Name = "grpColSelection"
        Me.grpColSelection.Size = New System.Drawing.Size(746, 100)
        Me.grpColSelection.TabIndex = 1
        Me.grpColSelection.TabStop = False
        Me.grpColSelection.Text = "Seleccion de Columnas "
        '
        'txtUpdateColumn
        '
        Me.txtUpdateColumn.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtUpdateColumn.Location = New System.Drawing.Point(370, 40)
        Me.txtUpdateColumn.MaxLength = 2
        Me.txtUpdateColumn.Name = "txtUpdateColumn"
        Me.txtUpdateColumn.Size = New System.Drawing.Size(50, 21)
        Me.txtUpdateColumn.TabIndex = 3
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(235, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(129, 15)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Columna a actualizar:"
        '
        'txtKeyColumn
        '
        Me.txtKeyColumn.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtKeyColumn.Location = New System.Drawing.Point(123, 40)
        Me.txtKeyColumn.MaxLength = 2
        Me.txtKeyColumn.Name = "txtKeyColumn"
        Me.txtKeyColumn.Size = New System.Drawing.Size(50, 21)
        Me.txtKeyColumn.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 42)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(99, 15)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Columna 'Llave':"
        '
        'DataGrid1
        '
        Me.DataGrid1.CaptionVisible = False
        Me.DataGrid1.ContextMenu = Me.ContextMenu1
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(3, 23)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.Size = New System.Drawing.Size(746, 241)
        Me.DataGrid1.TabIndex = 0
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Establecer como Columna 'Llave'"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Establecer como Columna a actualizar"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 16)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(752, 56)
        Me.Panel4.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 48)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "3"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(48, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(632, 24)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Defina columna 'Llave' y columna a actualizar por medio de boton derecho:  "
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.DataGrid2)
        Me.GroupBox8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.Location = New System.Drawing.Point(5, 86)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(750, 7)
        Me.GroupBox8.TabIndex = 15
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Columnas y Tipos"
        Me.GroupBox8.Visible = False
        '
        'DataGrid2
        '
        Me.DataGrid2.CaptionVisible = False
        Me.DataGrid2.DataMember = ""
        Me.DataGrid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.Location = New System.Drawing.Point(3, 17)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.Size = New System.Drawing.Size(744, 0)
        Me.DataGrid2.TabIndex = 0
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "Incluir"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "No Incluir"
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6})
        '
        'pnlAreaTrabajo1
        '
        Me.pnlAreaTrabajo1.Controls.Add(Me.grpButtons)
        Me.pnlAreaTrabajo1.Controls.Add(Me.GroupBox3)
        Me.pnlAreaTrabajo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaTrabajo1.Location = New System.Drawing.Point(0, 0)
        Me.pnlAreaTrabajo1.Name = "pnlAreaTrabajo1"
        Me.pnlAreaTrabajo1.Size = New System.Drawing.Size(774, 544)
        Me.pnlAreaTrabajo1.TabIndex = 9
        '
        'grpButtons
        '
        Me.grpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpButtons.Controls.Add(Me.lblNotice1Old)
        Me.grpButtons.Controls.Add(Me.btnContinuar1)
        Me.grpButtons.Controls.Add(Me.btnRegresar1)
        Me.grpButtons.Controls.Add(Me.btnSalir1)
        Me.grpButtons.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpButtons.Location = New System.Drawing.Point(14, 482)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Size = New System.Drawing.Size(752, 56)
        Me.grpButtons.TabIndex = 7
        Me.grpButtons.TabStop = False
        '
        'lblNotice1Old
        '
        Me.lblNotice1Old.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotice1Old.Location = New System.Drawing.Point(8, 18)
        Me.lblNotice1Old.Name = "lblNotice1Old"
        Me.lblNotice1Old.Size = New System.Drawing.Size(394, 32)
        Me.lblNotice1Old.TabIndex = 4
        '
        'btnContinuar1
        '
        Me.btnContinuar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinuar1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinuar1.Image = CType(resources.GetObject("btnContinuar1.Image"), System.Drawing.Image)
        Me.btnContinuar1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnContinuar1.Location = New System.Drawing.Point(528, 16)
        Me.btnContinuar1.Name = "btnContinuar1"
        Me.btnContinuar1.Size = New System.Drawing.Size(104, 32)
        Me.btnContinuar1.TabIndex = 1
        Me.btnContinuar1.Text = "     &Continuar"
        '
        'btnRegresar1
        '
        Me.btnRegresar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegresar1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnRegresar1.Enabled = False
        Me.btnRegresar1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegresar1.Image = CType(resources.GetObject("btnRegresar1.Image"), System.Drawing.Image)
        Me.btnRegresar1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegresar1.Location = New System.Drawing.Point(416, 16)
        Me.btnRegresar1.Name = "btnRegresar1"
        Me.btnRegresar1.Size = New System.Drawing.Size(104, 32)
        Me.btnRegresar1.TabIndex = 0
        Me.btnRegresar1.Text = "     &Regresar"
        '
        'btnSalir1
        '
        Me.btnSalir1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalir1.Image = CType(resources.GetObject("btnSalir1.Image"), System.Drawing.Image)
        Me.btnSalir1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalir1.Location = New System.Drawing.Point(640, 16)
        Me.btnSalir1.Name = "btnSalir1"
        Me.btnSalir1.Size = New System.Drawing.Size(104, 32)
        Me.btnSalir1.TabIndex = 2
        Me.btnSalir1.Text = "&Salir"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Panel7)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(758, 480)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.White
        Me.Panel7.Controls.Add(Me.lblDescPaso1)
        Me.Panel7.Controls.Add(Me.pnlPaso1)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(3, 16)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(752, 56)
        Me.Panel7.TabIndex = 19
        '
        'lblDescPaso1
        '
        Me.lblDescPaso1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescPaso1.Location = New System.Drawing.Point(48, 24)
        Me.lblDescPaso1.Name = "lblDescPaso1"
        Me.lblDescPaso1.Size = New System.Drawing.Size(632, 24)
        Me.lblDescPaso1.TabIndex = 0
        Me.lblDescPaso1.Text = "Seleccione el archivo desde el cual se actualizara:"
        '
        'pnlPaso1
        '
        Me.pnlPaso1.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlPaso1.Location = New System.Drawing.Point(8, 8)
        Me.pnlPaso1.Name = "pnlPaso1"
        Me.pnlPaso1.Size = New System.Drawing.Size(32, 48)
        Me.pnlPaso1.TabIndex = 17
        Me.pnlPaso1.Text = "1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtFileNameOld)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnBrowseOld)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(14, 86)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(732, 167)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Archivo a utilizar"
        '
        'txtFileNameOld
        '
        Me.txtFileNameOld.Location = New System.Drawing.Point(149, 57)
        Me.txtFileNameOld.MaxLength = 250
        Me.txtFileNameOld.Name = "txtFileNameOld"
        Me.txtFileNameOld.Size = New System.Drawing.Size(411, 21)
        Me.txtFileNameOld.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(83, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 18)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Archivo:"
        '
        'btnBrowseOld
        '
        Me.btnBrowseOld.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnBrowseOld.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowseOld.Location = New System.Drawing.Point(566, 69)
        Me.btnBrowseOld.Name = "btnBrowseOld"
        Me.btnBrowseOld.Size = New System.Drawing.Size(84, 24)
        Me.btnBrowseOld.TabIndex = 0
        Me.btnBrowseOld.Text = "Examinar..."
        '
        'pnlAreaTrabajo5
        '
        Me.pnlAreaTrabajo5.Controls.Add(Me.GroupBox14)
        Me.pnlAreaTrabajo5.Controls.Add(Me.GroupBox13)
        Me.pnlAreaTrabajo5.Enabled = False
        Me.pnlAreaTrabajo5.Location = New System.Drawing.Point(0, 0)
        Me.pnlAreaTrabajo5.Name = "pnlAreaTrabajo5"
        Me.pnlAreaTrabajo5.Size = New System.Drawing.Size(774, 544)
        Me.pnlAreaTrabajo5.TabIndex = 13
        '
        'GroupBox14
        '
        Me.GroupBox14.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox14.Controls.Add(Me.Panel6)
        Me.GroupBox14.Controls.Add(Me.GroupBox15)
        Me.GroupBox14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox14.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(758, 480)
        Me.GroupBox14.TabIndex = 6
        Me.GroupBox14.TabStop = False
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.Controls.Add(Me.Label10)
        Me.Panel6.Controls.Add(Me.Label11)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(3, 16)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(752, 56)
        Me.Panel6.TabIndex = 19
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 48)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "1"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(48, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(632, 24)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Seleccione configuracion a usar:"
        '
        'GroupBox15
        '
        Me.GroupBox15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.GroupBox15.Controls.Add(Me.GroupBox17)
        Me.GroupBox15.Controls.Add(Me.GroupBox16)
        Me.GroupBox15.Controls.Add(Me.chkNewConf)
        Me.GroupBox15.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox15.Location = New System.Drawing.Point(13, 75)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(732, 401)
        Me.GroupBox15.TabIndex = 20
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Cree nueva configuracion o seleccione una ya existente "
        '
        'GroupBox17
        '
        Me.GroupBox17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.GroupBox17.Controls.Add(Me.Label12)
        Me.GroupBox17.Controls.Add(Me.txtFileName)
        Me.GroupBox17.Controls.Add(Me.btnBrowse)
        Me.GroupBox17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox17.Location = New System.Drawing.Point(8, 272)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(714, 120)
        Me.GroupBox17.TabIndex = 16
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Archivo a importar"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(83, 39)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 18)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Archivo:"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(149, 38)
        Me.txtFileName.MaxLength = 250
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(411, 21)
        Me.txtFileName.TabIndex = 0
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnBrowse.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.Location = New System.Drawing.Point(564, 54)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(84, 24)
        Me.btnBrowse.TabIndex = 0
        Me.btnBrowse.Text = "Examinar..."
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.chkApplyZap)
        Me.GroupBox16.Controls.Add(Me.lstConf)
        Me.GroupBox16.Location = New System.Drawing.Point(8, 47)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(714, 223)
        Me.GroupBox16.TabIndex = 2
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Configuraciones de importacion ya existentes"
        '
        'chkApplyZap
        '
        Me.chkApplyZap.Location = New System.Drawing.Point(6, 194)
        Me.chkApplyZap.Name = "chkApplyZap"
        Me.chkApplyZap.Size = New System.Drawing.Size(680, 24)
        Me.chkApplyZap.TabIndex = 2
        Me.chkApplyZap.Text = "Eliminar informacion existente antes de realizar importacion"
        '
        'lstConf
        '
        Me.lstConf.ItemHeight = 15
        Me.lstConf.Location = New System.Drawing.Point(6, 21)
        Me.lstConf.Name = "lstConf"
        Me.lstConf.Size = New System.Drawing.Size(702, 169)
        Me.lstConf.TabIndex = 1
        '
        'chkNewConf
        '
        Me.chkNewConf.Location = New System.Drawing.Point(6, 19)
        Me.chkNewConf.Name = "chkNewConf"
        Me.chkNewConf.Size = New System.Drawing.Size(627, 24)
        Me.chkNewConf.TabIndex = 1
        Me.chkNewConf.Text = "Crear Nueva Configuracion (marque aqui si desea crear un nuevo book a partir de un" & _
            " archivo Excel)"
        '
        'GroupBox13
        '
        Me.GroupBox13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox13.Controls.Add(Me.lblNotice1)
        Me.GroupBox13.Controls.Add(Me.btnContinuar5)
        Me.GroupBox13.Controls.Add(Me.btnRegresar5)
        Me.GroupBox13.Controls.Add(Me.btnSalir5)
        Me.GroupBox13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox13.Location = New System.Drawing.Point(14, 482)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(752, 56)
        Me.GroupBox13.TabIndex = 7
        Me.GroupBox13.TabStop = False
        '
        'lblNotice1
        '
        Me.lblNotice1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotice1.Location = New System.Drawing.Point(8, 18)
        Me.lblNotice1.Name = "lblNotice1"
        Me.lblNotice1.Size = New System.Drawing.Size(394, 32)
        Me.lblNotice1.TabIndex = 4
        '
        'btnContinuar5
        '
        Me.btnContinuar5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinuar5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinuar5.Image = CType(resources.GetObject("btnContinuar5.Image"), System.Drawing.Image)
        Me.btnContinuar5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnContinuar5.Location = New System.Drawing.Point(528, 16)
        Me.btnContinuar5.Name = "btnContinuar5"
        Me.btnContinuar5.Size = New System.Drawing.Size(104, 32)
        Me.btnContinuar5.TabIndex = 0
        Me.btnContinuar5.Text = "     &Continuar"
        '
        'btnRegresar5
        '
        Me.btnRegresar5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegresar5.Enabled = False
        Me.btnRegresar5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegresar5.Image = CType(resources.GetObject("btnRegresar5.Image"), System.Drawing.Image)
        Me.btnRegresar5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegresar5.Location = New System.Drawing.Point(416, 16)
        Me.btnRegresar5.Name = "btnRegresar5"
        Me.btnRegresar5.Size = New System.Drawing.Size(104, 32)
        Me.btnRegresar5.TabIndex = 1
        Me.btnRegresar5.Text = "     &Regresar"
        '
        'btnSalir5
        '
        Me.btnSalir5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir5.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalir5.Image = CType(resources.GetObject("btnSalir5.Image"), System.Drawing.Image)
        Me.btnSalir5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalir5.Location = New System.Drawing.Point(640, 16)
        Me.btnSalir5.Name = "btnSalir5"
        Me.btnSalir5.Size = New System.Drawing.Size(104, 32)
        Me.btnSalir5.TabIndex = 1
        Me.btnSalir5.Text = "&Salir"
        '
        'pnlAreaTrabajo2
        '
        Me.pnlAreaTrabajo2.Controls.Add(Me.GroupBox2)
        Me.pnlAreaTrabajo2.Controls.Add(Me.GroupBox4)
        Me.pnlAreaTrabajo2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaTrabajo2.Location = New System.Drawing.Point(0, 0)
        Me.pnlAreaTrabajo2.Name = "pnlAreaTrabajo2"
        Me.pnlAreaTrabajo2.Size = New System.Drawing.Size(774, 544)
        Me.pnlAreaTrabajo2.TabIndex = 10
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ListBox1)
        Me.GroupBox2.Controls.Add(Me.btnContinuar2)
        Me.GroupBox2.Controls.Add(Me.btnRegresar2)
        Me.GroupBox2.Controls.Add(Me.btnSalir2)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(14, 482)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(752, 56)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        '
        'ListBox1
        '
        Me.ListBox1.Items.AddRange(New Object() {"CVE_ENC", "CVE_BLOQ", "NUM_DOC", "FHA_ALTA", "FHA_CAMBIO", "USUARIO", "ULTIMOUSR", "ACTUALIZADO", "NUMDOCPADRE", "BLQPADRE", "IDDET", "ESTATUS_ACT", "CONT_ENC", "CONT_DET"})
        Me.ListBox1.Location = New System.Drawing.Point(8, 32)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(56, 17)
        Me.ListBox1.TabIndex = 59
        Me.ListBox1.Visible = False
        '
        'btnContinuar2
        '
        Me.btnContinuar2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinuar2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinuar2.Image = CType(resources.GetObject("btnContinuar2.Image"), System.Drawing.Image)
        Me.btnContinuar2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnContinuar2.Location = New System.Drawing.Point(528, 16)
        Me.btnContinuar2.Name = "btnContinuar2"
        Me.btnContinuar2.Size = New System.Drawing.Size(104, 32)
        Me.btnContinuar2.TabIndex = 1
        Me.btnContinuar2.Text = "     &Continuar"
        '
        'btnRegresar2
        '
        Me.btnRegresar2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegresar2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegresar2.Image = CType(resources.GetObject("btnRegresar2.Image"), System.Drawing.Image)
        Me.btnRegresar2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRegresar2.Location = New System.Drawing.Point(416, 16)
        Me.btnRegresar2.Name = "btnRegresar2"
        Me.btnRegresar2.Size = New System.Drawing.Size(104, 32)
        Me.btnRegresar2.TabIndex = 0
        Me.btnRegresar2.Text = "     &Regresar"
        '
        'btnSalir2
        '
        Me.btnSalir2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSalir2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalir2.Image = CType(resources.GetObject("btnSalir2.Image"), System.Drawing.Image)
        Me.btnSalir2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSalir2.Location = New System.Drawing.Point(640, 16)
        Me.btnSalir2.Name = "btnSalir2"
        Me.btnSalir2.Size = New System.Drawing.Size(104, 32)
        Me.btnSalir2.TabIndex = 2
        Me.btnSalir2.Text = "&Salir"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Panel3)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox4.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(758, 480)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 16)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(752, 56)
        Me.Panel3.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 48)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "2"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(48, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(632, 24)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Seleccione la hoja de trabajo a utilizar"
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.lstSheet)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(14, 86)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(732, 387)
        Me.GroupBox5.TabIndex = 15
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Hoja de trabajo a utilizar"
        '
        'lstSheet
        '
        Me.lstSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSheet.ItemHeight = 15
        Me.lstSheet.Items.AddRange(New Object() {"HOJA1", "HOJA2"})
        Me.lstSheet.Location = New System.Drawing.Point(3, 17)
        Me.lstSheet.Name = "lstSheet"
        Me.lstSheet.Size = New System.Drawing.Size(726, 367)
        Me.lstSheet.TabIndex = 0
        '
        'pnlTitle
        '
        Me.pnlTitle.BackgroundImage = CType(resources.GetObject("pnlTitle.BackgroundImage"), System.Drawing.Image)
        Me.pnlTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTitle.Controls.Add(Me.lblTitulo)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(774, 32)
        Me.pnlTitle.TabIndex = 8
        '
        'lblTitulo
        '
        Me.lblTitulo.BackColor = System.Drawing.Color.Transparent
        Me.lblTitulo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.White
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(772, 30)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "ACTUALIZACION DE BOOK DESDE EXCEL"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmUpdateExcel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.pnlTitle)
        Me.Controls.Add(Me.pnlAreaTrabajo4)
        Me.Controls.Add(Me.pnlAreaTrabajo1)
        Me.Controls.Add(Me.pnlAreaTrabajo3)
        Me.Controls.Add(Me.pnlAreaTrabajo2)
        Me.Controls.Add(Me.pnlAreaTrabajo5)
        Me.KeyPreview = True
        Me.Name = "frmUpdateExcel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ebook"
        Me.pnlAreaTrabajo4.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.pnlAreaTrabajo3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.grpDataGrid1.ResumeLayout(False)
        Me.grpColSelection.ResumeLayout(False)
        Me.grpColSelection.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAreaTrabajo1.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlAreaTrabajo5.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.pnlAreaTrabajo2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.pnlTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
