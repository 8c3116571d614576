Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.Core
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace eBOOK
Public Class frmUpdateExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is set by DataGrid1_MouseDown and read by ContextMenu1_Popup.
    ''' </summary>
    Private HitInfo As System.Windows.Forms.DataGrid.HitTestInfo

    Dim headerTableName As String = ""

    ''' <summary>
    ''' This holds every sheet read by loadWorkSheets. lstSheet indexes map one-to-one onto its
    ''' tables.
    ''' </summary>
    Dim ds As DataSet
    Dim selectable As Integer()
    Dim TextBoxColumn As DataGridTextBoxColumn()
    Dim inicio As Boolean = True
    Dim useConfObject As Boolean = True
    Dim filesArray As String()


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    ' Creado 20030719
    ' Permite cargar y validar que existan los datos del archivo Excel que se utilizara como origen 
    ' del proceso de importacion.
    Private Sub btnContinuar1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContinuar1.Click
        Dim size As Long

        If txtFileNameOld.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor especifique el nombre del archivo a utilizar")
            Exit Sub
        End If

        If CLS_EXCEL_SUPPORT.ValidaArchivoExista(txtFileNameOld, size) Then
            If Not CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(txtFileNameOld.Text.Trim) Then
                MessageBox.Show("El archivo especificado no tiene un formato valido (.XLS o .DBF)")
                Exit Sub
            End If
            ' With this False, step 4 enables txtBookName for the user.
            useConfObject = False
            pnlAreaTrabajo2.Enabled = True
            loadWorkSheets(ds, txtFileNameOld.Text.Trim)
            lstSheet.Focus()
            pnlAreaTrabajo2.BringToFront()
            pnlAreaTrabajo1.Enabled = False

            pnlAreaTrabajo3.Enabled = False
            pnlAreaTrabajo4.Enabled = False
        End If
    End Sub
    ' Creado 20030719
    ' Permite cargar y validar la informacion contenida en la hoja de trabajo seleccionada
    ' Valida que la hoja de trabajo exista en el Excel, la valida y lee.
    Private Sub btnContinuar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContinuar2.Click
        If readWorkSheet(ds) Then
            pnlAreaTrabajo3.Enabled = True
            txtKeyColumn.Focus()
            pnlAreaTrabajo3.BringToFront()
            pnlAreaTrabajo1.Enabled = False

            pnlAreaTrabajo2.Enabled = False
            pnlAreaTrabajo4.Enabled = False
        End If
    End Sub
    ' Creado y validado 20030719
    ' Esta rutina comprueba que se haya eseleccionado una columna como llave y otra como la columna
    ' a actualizar
    Private Sub btnContinuar3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContinuar3.Click
        If validateGrid() Then
            pnlAreaTrabajo4.Enabled = True
            If Not useConfObject Then
                txtBookName.Enabled = True
            End If
            txtBookName.Focus()
            pnlAreaTrabajo4.BringToFront()
            pnlAreaTrabajo1.Enabled = False

            pnlAreaTrabajo2.Enabled = False
            pnlAreaTrabajo3.Enabled = False
        End If
    End Sub
    ' Creado y validado 20030718
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseOld.Click
        Dim openfile As New OpenFileDialog
        Dim x As Integer
        openfile.Multiselect = False
        openfile.Title = "Seleccione archivo"
        openfile.Filter = "Archivos Excel 97-2003(*.xls)|*.xls"
        openfile.ShowDialog()
        Application.DoEvents()
        x = openfile.FileName.Length
        If x = 0 Then
            openfile.RestoreDirectory = True
            txtFileNameOld.Focus()
        Else
            ' A path longer than the box's MaxLength of 250 is rejected rather than cut short.
            If txtFileNameOld.MaxLength >= x Then
                txtFileNameOld.Text = openfile.FileName
                ' Valida que tenga un formato correcto de Excel
                If Not CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(txtFileNameOld.Text.Trim) Then
                    txtFileNameOld.Text = ""
                    MessageBox.Show("El archivo especificado no tiene un formato de Excel valido")
                End If
            Else
                MessageBox.Show("La ruta del archivo se excedió el número máximo de caracteres perimitidos.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        openfile.RestoreDirectory = True
    End Sub
    ' Creado y validado 20030718
    Private Sub loadWorkSheets(ByRef dataSet As DataSet, ByVal fileName As String)
        Dim spreadWorkBook As SpreadsheetGear.IWorkbook
        Dim numberOfWS As Integer
        Dim counter As Integer
        Dim isFound As Boolean = False
        Dim tName As String
        ' Limpia el lstSheet ya que se procedera a leer las hojas de trabajo del archivo Excel especiicado
        lstSheet.Items.Clear()
        Try
            ' Forza un cambio en el puntero del mouse mientras carga la informacion
            Me.Cursor = Cursors.WaitCursor
            ' Lee el Workbook
            spreadWorkBook = SpreadsheetGear.Factory.GetWorkbook(fileName)
            ' Lee los datos de todas las hojas de trabajo del workbook
            dataSet = spreadWorkBook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.FormattedText Or SpreadsheetGear.Data.GetDataFlags.NoColumnHeaders Or SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)
            ' Obtiene la cantidad de hojas de trabajo que contiene
            numberOfWS = dataSet.Tables.Count
            ' Redimenciona el vector donde guarda los datos de los libros seleccionables (
            ' a partir de la hoja 2). Agrega 1 por las dudas.
            ReDim selectable(numberOfWS)
            ' Itera sobre todas las hojas de trabajo obteniendo los nombres de las
            ' mismas
            For counter = 1 To numberOfWS
                tName = dataSet.Tables(counter - 1).TableName
                lstSheet.Items.Add(tName)
            Next
            ' Se quita la opcion del depend de Excel para que tome el indice 1
            ' y que esta obtenga el counter 1
            ' Setea el indice de la hoja de trabajo seleccionada.
            If numberOfWS > 0 Then
                ' Verifica si se usara configuracion
                If Not useConfObject Then
                    ' Selecciona la primera hoja del Excel ya que se utilizara como base
                    lstSheet.SelectedIndex = 0
                Else
                    If Not isFound Then
                        lstSheet.SelectedIndex = 0
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show("No es posible obtener la lista de Hojas de Trabajo. Error: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub
    ' Creado y validado 20030718
    Private Function readWorkSheet(ByRef ds As DataSet) As Boolean
        Dim tb As New DataTable
        Dim sheetIndex As Integer
        Dim counter As Integer
        Try
            ' Obtiene la hoja de trabajo a utilizar del dataset
            sheetIndex = lstSheet.SelectedIndex
            ' Forza un cambio en el puntero del mouse mientras carga la informacion
            Me.Cursor = Cursors.WaitCursor
            ' The columns are renamed on the table inside ds. Going back and reading the same
            ' sheet again just reapplies the same names.
            tb = ds.Tables(sheetIndex)
            ' Aqui se debe hacer la corrección de nombre de columna si esta
            ' en blanco. Ponerle otro nombre y reportarlo
            With tb
                For counter = 1 To .Columns.Count
                    ' Cambia el nombre de la columna por el correspondiente valor
                    ' segun el valor autonumerico que posea. A --> AA
                    .Columns(counter - 1).ColumnName = CLS_EXCEL_SUPPORT.getExcelColumnName(counter)
                Next counter
            End With
            ' The grid is bound to the DataView that validateGrid sorts and doUpdateBook loops
            ' over, so the update runs in key order.
            DataGrid1.DataSource = tb.DefaultView
            DataGrid1.AllowSorting = False
            DataGrid2.Visible = False
            Me.Cursor = Cursors.Default
            Return True
        Catch ex As Exception
            MessageBox.Show("No es posible leer la Hoja de Trabajo:" & ex.Message)
            Return False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function
    Private Sub frmUpdateExcel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pnlAreaTrabajo1.Enabled = True
        pnlAreaTrabajo1.BringToFront()
        pnlAreaTrabajo2.Enabled = False
        pnlAreaTrabajo3.Enabled = False
        pnlAreaTrabajo4.Enabled = False

    End Sub
    Private Sub btnRegresar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegresar2.Click
        pnlAreaTrabajo1.Enabled = True
        pnlAreaTrabajo1.BringToFront()
        pnlAreaTrabajo2.Enabled = False
        pnlAreaTrabajo3.Enabled = False
        pnlAreaTrabajo4.Enabled = False
    End Sub
    Private Sub btnRegresar3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegresar3.Click

        pnlAreaTrabajo2.Enabled = True
        lstSheet.Focus()
        pnlAreaTrabajo2.BringToFront()
        pnlAreaTrabajo1.Enabled = False
        pnlAreaTrabajo3.Enabled = False
        pnlAreaTrabajo4.Enabled = False
    End Sub
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        txtKeyColumn.Text = CLS_EXCEL_SUPPORT.getExcelColumnName(DataGrid1.CurrentCell.ColumnNumber + 1)
        ' Text shows the 1-based letter, while Tag keeps the 0-based index that validateGrid later
        ' recomputes.
        txtKeyColumn.Tag = DataGrid1.CurrentCell.ColumnNumber

    End Sub
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        txtUpdateColumn.Text = CLS_EXCEL_SUPPORT.getExcelColumnName(DataGrid1.CurrentCell.ColumnNumber + 1)
        txtUpdateColumn.Tag = DataGrid1.CurrentCell.ColumnNumber

    End Sub
    Private Function validateGrid() As Boolean
        Dim columnKey As String
        Dim columnUpdate As String
        Dim i As Integer
        Dim ascii As Integer
        Dim dv As DataView
        Dim dr As DataRowView
        Dim dr1 As DataRowView

        Try
            Me.Cursor = Cursors.WaitCursor
            columnKey = txtKeyColumn.Text.Trim
            columnUpdate = txtUpdateColumn.Text.Trim
            ' Valida que los campos tengan un valor
            If columnKey.Length = 0 Then
                MessageBox.Show("Debe especificar la columna 'Llave'", "Aviso")
                txtKeyColumn.Focus()
                Return False
            End If

            If columnUpdate.Length = 0 Then
                MessageBox.Show("Debe especificar la columna a actualizar", "Aviso")
                txtUpdateColumn.Focus()
                Return False
            End If

            ' Valida que los valores del campo sea letras solamente
            ' Toma cada uno de los campos y si contiene algo valor distinto
            ' entre  65 y 90 (en el asc) muestra mensaje
            For i = 1 To columnKey.Length
                ascii = Asc(columnKey.Substring(i - 1, 1))
                If ascii < 65 Or ascii > 90 Then
                    MessageBox.Show("La columna 'Llave' especificada no es valida", "Aviso")
                    txtKeyColumn.Focus()
                    Return False
                End If
            Next
            For i = 1 To columnUpdate.Length
                ascii = Asc(columnUpdate.Substring(i - 1, 1))
                If ascii < 65 Or ascii > 90 Then
                    MessageBox.Show("La columna a actualizar especificada no es valida", "Aviso")
                    txtUpdateColumn.Focus()
                    Return False
                End If
            Next

            ' En este punto tanto la columna llave como la columna a actulizar estan ok
            ' falta validar la cantidad de columnas del excel
            dv = DataGrid1.DataSource

            ' Valida que las columnas seleccionados esten dentro de la cantidad de columnas del excel
            If (getColumnNumberFromExcel(columnKey) > dv.Table.Columns.Count) Then
                MessageBox.Show("La columna 'Llave' especificada no esta disponible en la hoja de Excel", "Aviso")
                txtKeyColumn.Focus()
                Return False

            End If
            If (getColumnNumberFromExcel(columnUpdate) > dv.Table.Columns.Count) Then
                MessageBox.Show("La columna a actualizar especificada no esta disponible en la hoja de Excel", "Aviso")
                txtUpdateColumn.Focus()
                Return False

            End If
            ' En este momento ya se tiene la cantidad de columna y las columnas 
            ' seleccionados son correctos. Ahora validaremos que los registros seleccionados por el usuario
            ' como llaves sean unicos.
            txtKeyColumn.Tag = getColumnNumberFromExcel(columnKey) - 1
            txtUpdateColumn.Tag = getColumnNumberFromExcel(columnUpdate) - 1

            ' Valida que sean distintas las columnas seleccionados para llave y actualizar
            If txtKeyColumn.Text.Trim = txtUpdateColumn.Text.Trim Then
                MessageBox.Show("La columna 'Llave' y la columna a actualizar no pueden ser las mismas", "Aviso")
                txtKeyColumn.Focus()
                Return False
            End If
            ' Hasta el momento se tiene que las columnas seleccionadas son validas
            ' que estan dentro de la cantidad de columnas de la hoja de trabajo
            ' y que las mismas son distintas 
            ' Falta validar que la llave sea unica~
            dv.Sort = txtKeyColumn.Text.Trim
            With dv
                For i = 2 To .Count
                    dr = .Item(i - 2)
                    dr1 = .Item(i - 1)
                    If Not ((dr(txtKeyColumn.Text.Trim) Is Nothing) Or (dr1(txtKeyColumn.Text.Trim) Is Nothing)) Then
                        ' Values are trimmed and compared as text, so "12 " and "12" count as
                        ' duplicates. An empty cell turns into an empty string, so two blank key
                        ' cells are also reported as a duplicate.
                        If (dr(txtKeyColumn.Text.Trim).ToString.Trim = dr1(txtKeyColumn.Text.Trim).ToString.Trim) Then
                            MessageBox.Show("Existen dos registros con la misma 'Llave'. Favor de revisar la informacion", "Aviso")
                            ' The grid shows the same sorted view, so this highlights the second
                            ' row of the duplicate pair.
                            DataGrid1.Select(i - 1)
                            Return False
                        End If
                    End If
                Next
            End With

            Return True

        Catch ex As Exception
            MessageBox.Show("Error en validateGrid: " & ex.Message)
            Return False
        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Function
    'Creado y validado el 20030719
    Private Sub btnRegresar4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegresar4.Click
        ' Codigo para el return
        pnlAreaTrabajo3.Enabled = True
        DataGrid2.Focus()
        pnlAreaTrabajo3.BringToFront()
        pnlAreaTrabajo1.Enabled = False
        pnlAreaTrabajo2.Enabled = False
        pnlAreaTrabajo4.Enabled = False
    End Sub
    'Creado el 20030719
    Private Sub btnContinuar4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContinuar4.Click
        ' Codigo para hacer el update
        updateBook()
    End Sub
    ' Creado el 20030723
    Private Sub DataGrid1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.GotFocus
    End Sub
    Private Sub DataGrid2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.LostFocus
        lblNotice.Text = ""
    End Sub
    Private Sub DataGrid1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.LostFocus
        lblNotice.Text = ""
    End Sub
    Private Sub txtFileName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFileNameOld.KeyUp
        ' Si F4 entonces llama al button_click 
        If e.KeyCode = Keys.F4 Then
            ' F4 opens the same file dialog as the Examinar button.
            btnBrowse_Click(sender, e)
        End If
    End Sub
    Private Sub txtFileName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileNameOld.GotFocus
        lblNotice1Old.Text = "Presione boton 'Examinar' o F4 para ayuda en seleccion de archivos"
    End Sub
    Private Sub txtFileName_lostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.LostFocus
        lblNotice1Old.Text = ""
    End Sub
    Private Sub btnBrowse_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseOld.GotFocus
        lblNotice1Old.Text = ""
    End Sub
    Private Sub btnContinuar1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContinuar1.GotFocus
        lblNotice1Old.Text = ""
    End Sub
    ' Creado el 20030801
    ' Verifica que el usuario tenga SpreadsheetGear instalado, ya que es necesario 
    ' para el funcionamiento de esta opcion
    Private Sub frmUpdateExcel_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires every time the form regains focus, so the flag limits this check to the
        ' first activation.
        If inicio Then
            inicio = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Building an empty workbook only tests whether SpreadsheetGear can be loaded. On
                ' failure the form is closed.
                SpreadsheetGear.Factory.GetWorkbook()
            Catch ex As Exception
                MessageBox.Show("Para utilizar esta opcion se requiere instalar un archivo DLL." & vbCrLf _
                  & "Por favor descarguelo de la pagina de internet de Minetra, en la seccion 'Descargas'", "Aviso")
                Me.Close()
            Finally
                Me.Cursor = Cursors.Default
            End Try
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub btnRegresar5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegresar5.Click
        pnlAreaTrabajo1.Enabled = True
        txtFileName.Focus()
        pnlAreaTrabajo1.BringToFront()
        pnlAreaTrabajo2.Enabled = False
        pnlAreaTrabajo3.Enabled = False
        pnlAreaTrabajo4.Enabled = False
    End Sub

    Private Sub lstConf_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConf.SelectedIndexChanged
    End Sub
    Private Function getColumnNumberFromExcel(ByVal col As String) As Integer
        Dim columns As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        If col.Length > 2 Then
            Return 0
        End If
        If col.Length = 1 Then
            Return InStr(columns, col.Substring(0, 1), CompareMethod.Binary)
        Else
            ' Two letters give first letter times 26 plus the second, so "A" is 1, "Z" is 26 and
            ' "AB" is 1*26+2 = 28. The result is 1-based, and anything longer than two letters
            ' returns 0.
            Return InStr(columns, col.Substring(0, 1), CompareMethod.Binary) * columns.Length + InStr(columns, col.Substring(1, 1), CompareMethod.Binary)
        End If

    End Function

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' This moves the current cell to the column under the last mouse-down, so MenuItem1 and
        ' MenuItem2 read the column that was clicked (none when no cell was clicked).
        If HitInfo Is Nothing OrElse HitInfo.Column < 0 Then Exit Sub
        Dim cur As DataGridCell = New DataGridCell(0, HitInfo.Column)
        DataGrid1.CurrentCell = cur
        Application.DoEvents()

    End Sub


    Private Sub DataGrid1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseDown
        ' Right-clicking fires MouseDown before the context menu's Popup, which reads HitInfo.
        HitInfo = DataGrid1.HitTest(e.X, e.Y)
    End Sub

    Private Sub txtBookName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBookName.KeyDown
        ' Si F4 entonces puede editar la tabla
        If e.KeyCode = Keys.F4 Then
            BookNameHelp()
        End If
    End Sub

    Private Sub BookNameHelp()

        Dim drSel As DataRow

        Try
            drSel = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(CLS_BLOQUE.GetAllDescBloques(), txtBookName.Text, _
            "Ayuda de Books", _
            "des_bloq", "Descripcion", _
            "cve_bloq", "Clave", "", "", "", "")
            If Not drSel Is Nothing Then
                Me.Cursor = Cursors.WaitCursor
                ' Desde aqui no juega ( agregar control)
                txtBookName.Text = drSel("DES_BLOQ").ToString.Trim
                ' Tag holds the book key, and each help routine reads it with CInt to build
                ' CLS_BLOQUE.
                txtBookName.Tag = drSel("CVE_BLOQ").ToString.Trim
                ' Lee campos de origen 
                showBookSample()
                ' Limpia los demas campos
                txtKeyFieldName.Text = ""
                ' Field picks belong to the previous book, so they are cleared whenever a new book
                ' is chosen.
                txtKeyFieldName.Tag = ""
                txtFieldName.Text = ""
                txtFieldName.Tag = ""

                txtKeyFieldName.Focus()

            End If
        Catch ex As Exception
            MessageBox.Show("Error al obtener informacion de Book: " & ex.Message, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub FieldNameHelp()
        Dim drSel As DataRow
        Dim cBloq As CLS_BLOQUE = New CLS_BLOQUE(CInt(txtBookName.Tag))
        ' This overwrites the table name that doUpdateBook will use.
        headerTableName = cBloq.TAB_ENC

        drSel = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(cBloq.GetCamposPlantilla(), txtFieldName.Text, _
        "Ayuda de Campos", _
        "nombre", "Descripcion", _
        "tipocampo", "Tipo", _
                "tiposec", "Seccion", "", "")

        If Not drSel Is Nothing Then
            ' Only header-section fields ("E") are accepted, because the UPDATE targets the header
            ' table, TAB_ENC.
            If drSel("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtFieldName.Text = drSel("nombre")
            ' Text holds the display name, while Tag holds the database column that the UPDATE
            ' writes to.
            txtFieldName.Tag = drSel("columna")
        End If

    End Sub

    Private Sub txtFieldName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFieldName.KeyDown
        ' Si F4 entonces puede editar la tabla
        If e.KeyCode = Keys.F4 Then
            FieldNameHelp()
        End If
    End Sub

    Private Sub txtBookName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBookName.TextChanged
        ' Si originalmente invalido entonces se habilita la hoja de trabajo 3
        ' Valida en cambio de texto esta capadopero no en change index
        ' Debe validar en changetext que existe el campo
        If txtBookName.Text.Trim.Length = 0 Then
            ' Without a book there is no template, so the field boxes are cleared and locked.
            txtFieldName.Text = ""
            txtFieldName.Enabled = False
            txtKeyFieldName.Text = ""
            txtKeyFieldName.Enabled = False
        Else
            txtFieldName.Enabled = True
            txtKeyFieldName.Enabled = True
        End If
    End Sub
    Private Sub updateBook()
        If validateBookField() Then
            ' doUpdateBook returns True on failure, so success is the Not branch.
            If Not doUpdateBook() Then
                MessageBox.Show("Proceso terminado correctamente", "Aviso")
            Else
                MessageBox.Show("Proceso terminado con errores", "Aviso")
            End If
            ' The wizard returns to step 1 whatever the outcome, leaving the earlier selections in
            ' place.
            pnlAreaTrabajo1.Enabled = True
            pnlAreaTrabajo1.BringToFront()
            txtFileNameOld.Focus()
            pnlAreaTrabajo2.Enabled = False
            pnlAreaTrabajo3.Enabled = False
            pnlAreaTrabajo4.Enabled = False
        End If
    End Sub
    Private Function validateBookField() As Boolean
        If txtBookName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Book a Actualizar", "Aviso")
            txtBookName.Focus()
            Return False
        End If
        If txtKeyFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo 'Llave'", "Aviso")
            txtKeyFieldName.Focus()
            Return False
        End If
        If txtFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo a Actualizar", "Aviso")
            txtFieldName.Focus()
            Return False
        End If

        Return True
    End Function
    Private Function doUpdateBook() As Boolean
        Dim updateQuery As String
        Dim dv As DataView = DataGrid1.DataSource
        Dim dr As DataRowView
        Dim updateKeyField As String
        Dim queryResult As Integer
        Dim errUpdateQuery As Boolean = False
        Try
            ' Forza un cambio en el puntero del mouse mientras carga la informacion
            Me.Cursor = Cursors.WaitCursor
            ' The whole batch goes to the server as one text in a single call, with BEGIN and
            ' COMMIT around it; XACT_ABORT makes a failing statement roll back the whole batch. An
            ' empty sheet sends only "SET XACT_ABORT ON;BEGIN TRAN;COMMIT TRAN;".
            updateQuery = "SET XACT_ABORT ON;BEGIN TRAN;"
            For i As Integer = 1 To dv.Count
                dr = dv.Item(i - 1)

                ' Rows whose key cell is empty produce no statement.
                If Not IsDBNull(dr.Item(txtKeyColumn.Tag)) Then
                    updateKeyField = dr.Item(txtKeyColumn.Tag)
                    ' Each statement also stamps FHA_CAMBIO and ULTIMOUSR. Both values are written
                    ' as quoted text, so an empty update cell stores '' rather than NULL.
                    updateQuery = updateQuery & _
                    "UPDATE " & headerTableName.Trim & " SET FHA_CAMBIO=getDate()," & _
                    "ULTIMOUSR='" & SqlText(Configuracion.gUSUARIO.Login) & "'," & txtFieldName.Tag.trim & _
                    " = '" & SqlText(dr.Item(txtUpdateColumn.Tag)) & "'" & _
                    " WHERE " & txtKeyFieldName.Tag.trim & "='" & SqlText(updateKeyField) & "';"

                End If

            Next
            updateQuery = updateQuery & "COMMIT TRAN;"
            Try
                queryResult = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(updateQuery, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                ' Cuando hay error no impacta ningun registros
                If queryResult Then
                    errUpdateQuery = True
                End If
            Catch ex As Exception
                errUpdateQuery = True
                MessageBox.Show("Error al ejecutar Actualizacion de Registros: " & ex.Message, "Aviso")
            End Try


            ' True here means errors, and updateBook reads it that way.
            Return (errUpdateQuery)

        Catch ex As Exception
            Return True

        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Function

    ' Convierte un valor en texto literal para SQL, duplicando las comillas simples
    Private Function SqlText(ByVal value As Object) As String
        ' Nothing and DBNull become an empty string. Quotes are doubled, so it's becomes it''s.
        If value Is Nothing OrElse IsDBNull(value) Then
            Return ""
        End If
        Return CStr(value).Replace("'", "''")
    End Function

    Private Sub txtKeyFieldName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKeyFieldName.KeyDown
        ' Si F4 entonces puede editar la tabla
        If e.KeyCode = Keys.F4 Then
            keyFieldNameHelp()
        End If

    End Sub
    Private Sub keyFieldNameHelp()
        Dim drSel As DataRow
        Dim cBloq As CLS_BLOQUE = New CLS_BLOQUE(CInt(txtBookName.Tag))
        headerTableName = cBloq.TAB_ENC

        drSel = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(cBloq.GetAllTemplateFields, _
                txtKeyFieldName.Text, "Ayuda de Campos", _
                "nombre", "Descripcion", _
                "tipocampo", "Tipo", _
                "tiposec", "Seccion", "", "")
        If Not drSel Is Nothing Then
            If drSel("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtKeyFieldName.Text = drSel("nombre")
            ' As with txtFieldName, the UPDATE's WHERE clause uses the Tag column, not the display
            ' text.
            txtKeyFieldName.Tag = drSel("columna")
            ' Coloca el focos en el otro campos
            txtFieldName.Focus()
        End If

    End Sub

    Private Sub txtKeyColumn_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUpdateColumn.KeyPress, txtKeyColumn.KeyPress
        ' Valida que el valor sea texto
        If Not (Char.IsControl(e.KeyChar) OrElse Char.IsLetter(e.KeyChar)) Then
            ' Si no es texto no la permite introducir
            e.Handled = True
        End If
    End Sub
    Private Sub showBookSample()
        Dim dt As New DataTable
        Dim dtInfo As New DataTable

        Dim cBloq As CLS_BLOQUE = New CLS_BLOQUE(CInt(txtBookName.Tag))
        headerTableName = cBloq.TAB_ENC
        dt = cBloq.GetAllTemplateFields
        ' Arma el Query
        Dim query As String = "select top 10 "
        Dim i As Integer
        For i = 1 To dt.Rows.Count
            ' The query aliases each column with its template name, for example "select top 10 C1
            ' as [Folio],C2 as [Fecha] from T;". Only 10 rows are shown as a sample.
            query &= dt.Rows(i - 1)("columna") & " as [" & dt.Rows(i - 1)("nombre") & "]"
            If i <> dt.Rows.Count Then
                query = query + ","
            End If
        Next
        query = query & " from " & headerTableName & ";"
        Dim data As LORVAVEX.PROCNASA.DataAccess.CLS_DATA
        data = New LORVAVEX.PROCNASA.DataAccess.CLS_DATA(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
        data.SetDataAdapter_(query)
        dtInfo = New DataTable("DataSource")
        '' DEBE CARGAR EL DataTable conteniendo 10 registros del Book 
        Try
            Me.Cursor = Cursors.WaitCursor

            data.DataAdapter.Fill(dtInfo)
        Catch ex As Exception
            MessageBox.Show("Error al obtener informacion actual de Book: " & ex.Message, "Error")
            ' On failure DataGrid3 keeps whatever it showed before.
            Exit Sub

        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' Carga informacion del book
        DataGrid3.DataSource = dtInfo
        Application.DoEvents()
    End Sub

    Private Sub txtKeyFieldName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKeyFieldName.TextChanged

    End Sub

    Private Sub txtFieldName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldName.TextChanged

    End Sub

    Private Sub frmUpdateExcel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape works from any panel because the form has KeyPreview set.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub lstSheet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSheet.SelectedIndexChanged
        ' se quita proque si no marca el foco en GridDetails
    End Sub

    Private Sub lstSheet_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSheet.DoubleClick
        If readWorkSheet(ds) Then
            pnlAreaTrabajo3.Enabled = True
            txtKeyColumn.Focus()
            pnlAreaTrabajo3.BringToFront()
            pnlAreaTrabajo1.Enabled = False

            pnlAreaTrabajo2.Enabled = False
            pnlAreaTrabajo4.Enabled = False
        End If
    End Sub

    Private Sub txtFileNameOld_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileNameOld.TextChanged

    End Sub

    Private Sub txtFileNameOld_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFileNameOld.KeyDown

    End Sub
    Private Sub txtFileNameOld_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileNameOld.DoubleClick
        btnBrowse_Click(sender, e)
    End Sub

    Private Sub txtBookName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBookName.DoubleClick
        BookNameHelp()
    End Sub

    Private Sub txtKeyFieldName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKeyFieldName.DoubleClick
        keyFieldNameHelp()
    End Sub

    Private Sub txtFieldName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldName.DoubleClick
        FieldNameHelp()
    End Sub

    Private Sub DocumentationButton_Click(sender As Object, e As EventArgs)
        Dim url As String = String.Format("http://docs.example/Extranet/FindDocumentation.aspx?MN={0}&FN={1}", My.Resources.AssemblyName, Me.Name)
        Process.Start("IExplore.exe", url)
    End Sub

End Class
End Namespace
