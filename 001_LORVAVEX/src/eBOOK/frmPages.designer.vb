Namespace eBOOK
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPages
    Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents dgObjects As System.Windows.Forms.DataGrid
    Friend WithEvents ds As System.Data.DataSet
    Public WithEvents dtObjects As System.Data.DataTable
    Friend WithEvents dvObjects As System.Data.DataView
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents objectIdColumn As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents OrderColumn As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DisplayColumn As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents btnNueva As System.Windows.Forms.Button
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents btnBorrar As System.Windows.Forms.Button
    Friend WithEvents num_doc As System.Data.DataColumn
    Friend WithEvents pagename As System.Data.DataColumn
    Friend WithEvents pagedescription As System.Data.DataColumn
    Friend WithEvents pageorder As System.Data.DataColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPages))
        Me.dgObjects = New System.Windows.Forms.DataGrid()
        Me.dvObjects = New System.Data.DataView()
        Me.dtObjects = New System.Data.DataTable()
        Me.num_doc = New System.Data.DataColumn()
        Me.pagename = New System.Data.DataColumn()
        Me.pagedescription = New System.Data.DataColumn()
        Me.pageorder = New System.Data.DataColumn()
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle()
        Me.objectIdColumn = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.OrderColumn = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DisplayColumn = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.ds = New System.Data.DataSet()
        Me.btnNueva = New System.Windows.Forms.Button()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnBorrar = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.grpAreaTrabajo.SuspendLayout()
        Me.grpBotones.SuspendLayout()
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPantalla.SuspendLayout()
        CType(Me.dgObjects, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvObjects, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtObjects, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Text = "CONFIGURACIÓN DE PESTAÑAS PARA ENCABEZADO"
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Controls.Add(Me.Panel1)
        Me.grpAreaTrabajo.Controls.Add(Me.btnBorrar)
        Me.grpAreaTrabajo.Controls.Add(Me.btnNueva)
        Me.grpAreaTrabajo.Controls.Add(Me.PropertyGrid1)
        Me.grpAreaTrabajo.Controls.Add(Me.dgObjects)
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.btnAceptar)
        Me.grpBotones.Controls.SetChildIndex(Me.btnAceptar, 0)
        Me.grpBotones.Controls.SetChildIndex(Me.btnCancelar, 0)
        '
        'StbpnlMensaje
        '
        Me.StbpnlMensaje.Width = 607
        '
        'dgObjects
        '
        Me.dgObjects.AllowNavigation = False
        Me.dgObjects.AllowSorting = False
        Me.dgObjects.CaptionVisible = False
        Me.dgObjects.DataMember = ""
        Me.dgObjects.DataSource = Me.dvObjects
        Me.dgObjects.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgObjects.Location = New System.Drawing.Point(8, 16)
        Me.dgObjects.Name = "dgObjects"
        Me.dgObjects.ReadOnly = True
        Me.dgObjects.Size = New System.Drawing.Size(320, 360)
        Me.dgObjects.TabIndex = 0
        Me.dgObjects.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'dvObjects
        '
        Me.dvObjects.AllowDelete = False
        Me.dvObjects.AllowEdit = False
        Me.dvObjects.AllowNew = False
        Me.dvObjects.RowFilter = "NUM_DOC >= 0"
        Me.dvObjects.Sort = "pageorder"
        Me.dvObjects.Table = Me.dtObjects
        '
        'dtObjects
        '
        Me.dtObjects.Columns.AddRange(New System.Data.DataColumn() {Me.num_doc, Me.pagename, Me.pagedescription, Me.pageorder})
        Me.dtObjects.TableName = "Objetos"
        '
        'num_doc
        '
        Me.num_doc.ColumnName = "num_doc"
        Me.num_doc.DataType = GetType(System.Int32)
        '
        'pagename
        '
        Me.pagename.ColumnName = "pagename"
        '
        'pagedescription
        '
        Me.pagedescription.ColumnName = "pagedescription"
        '
        'pageorder
        '
        Me.pageorder.ColumnName = "pageorder"
        Me.pageorder.DataType = GetType(System.Int32)
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.AllowSorting = False
        Me.DataGridTableStyle1.DataGrid = Me.dgObjects
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.objectIdColumn, Me.OrderColumn, Me.DisplayColumn})
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle1.MappingName = "Objetos"
        '
        'objectIdColumn
        '
        Me.objectIdColumn.Format = ""
        Me.objectIdColumn.FormatInfo = Nothing
        Me.objectIdColumn.HeaderText = "ObjectId"
        Me.objectIdColumn.MappingName = "num_doc"
        Me.objectIdColumn.Width = 0
        '
        'OrderColumn
        '
        Me.OrderColumn.Format = ""
        Me.OrderColumn.FormatInfo = Nothing
        Me.OrderColumn.HeaderText = "Order"
        Me.OrderColumn.MappingName = "pageorder"
        Me.OrderColumn.Width = 30
        '
        'DisplayColumn
        '
        Me.DisplayColumn.Format = ""
        Me.DisplayColumn.FormatInfo = Nothing
        Me.DisplayColumn.HeaderText = "Objecto"
        Me.DisplayColumn.MappingName = "pagename"
        Me.DisplayColumn.Width = 250
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGrid1.Location = New System.Drawing.Point(384, 16)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(368, 400)
        Me.PropertyGrid1.TabIndex = 1
        '
        'ds
        '
        Me.ds.DataSetName = "NewDataSet"
        Me.ds.Locale = New System.Globalization.CultureInfo("es-MX")
        Me.ds.Tables.AddRange(New System.Data.DataTable() {Me.dtObjects})
        '
        'btnNueva
        '
        Me.btnNueva.Image = CType(resources.GetObject("btnNueva.Image"), System.Drawing.Image)
        Me.btnNueva.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNueva.Location = New System.Drawing.Point(40, 384)
        Me.btnNueva.Name = "btnNueva"
        Me.btnNueva.Size = New System.Drawing.Size(104, 32)
        Me.btnNueva.TabIndex = 2
        Me.btnNueva.Text = "     &Nueva"
        '
        'btnAceptar
        '
        Me.btnAceptar.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAceptar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAceptar.Image = CType(resources.GetObject("btnAceptar.Image"), System.Drawing.Image)
        Me.btnAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAceptar.Location = New System.Drawing.Point(536, 16)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(104, 32)
        Me.btnAceptar.TabIndex = 1
        Me.btnAceptar.Text = "     &Aceptar"
        '
        'btnBorrar
        '
        Me.btnBorrar.Image = CType(resources.GetObject("btnBorrar.Image"), System.Drawing.Image)
        Me.btnBorrar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBorrar.Location = New System.Drawing.Point(152, 384)
        Me.btnBorrar.Name = "btnBorrar"
        Me.btnBorrar.Size = New System.Drawing.Size(104, 32)
        Me.btnBorrar.TabIndex = 3
        Me.btnBorrar.Text = "     &Borrar"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnUp)
        Me.Panel1.Controls.Add(Me.btnDown)
        Me.Panel1.Location = New System.Drawing.Point(328, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(56, 416)
        Me.Panel1.TabIndex = 4
        '
        'btnUp
        '
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.Location = New System.Drawing.Point(8, 8)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(40, 40)
        Me.btnUp.TabIndex = 3
        '
        'btnDown
        '
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.Location = New System.Drawing.Point(8, 56)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(40, 40)
        Me.btnDown.TabIndex = 2
        '
        'frmPages
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmPages"
        Me.grpAreaTrabajo.ResumeLayout(False)
        Me.grpBotones.ResumeLayout(False)
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPantalla.ResumeLayout(False)
        CType(Me.dgObjects, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvObjects, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtObjects, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
