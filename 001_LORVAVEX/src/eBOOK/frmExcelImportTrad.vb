Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports SpreadsheetGear

Namespace eBOOK
''' <summary>
''' Formulario implementado para el proceso de importacion de archivos Excel o DBF a books
''' </summary>
''' <remarks></remarks>
Public Class frmExcelImportTrad

    Inherits eBookGeneralRibbonForm

    ' Declaration area
    Private ds As DataSet                       ' Dataset que contendra los datos del archivo
    Private selectable() As Integer             ' Mantiene el arreglo de renglones desplegados en grid 1
    Private TextBoxColumn() As DataGridTextBoxColumn
    ''' <summary>
    ''' Makes the Activated setup run only once.
    ''' </summary>
    Private inicio As Boolean = True            ' Variable para controlar evento 'Activate'
    Private ConfObject As New CLS_EXCEL_IMPORT_CNF  ' Objeto conteniendo informacion de configuracion.
    Private ConfList As CLS_EXCEL_IMPORT_LIST
    ''' <summary>
    ''' True means ConfObject drives sheet choice, column mapping and the book name; performStep1
    ''' sets it from the selected mode.
    ''' </summary>
    Private useConfObject As Boolean = True         ' Variable para indicar si los valores de la configuracion serán utilizados o se creará
    ' un book nuevo. Esta variable cambia por la opcion seleccionada en pagina 1 del Wizard
    Private filesArray() As String                  ' arreglo de posibles archivos de donde sacar el trabajo
    Private rawDataTable As New DataTable           ' Datagrid con informacion de fichero Excel en Bruto
    ''' <summary>
    ''' Template key of the book picked in BookHelp.
    ''' </summary>
    Private templateCode_ As Integer                ' Clave de plantilla
    Private allowRowSelection As Integer = 0        ' Permiso para seleccionar renglones
    Private Const DbfSheetName = "Default"          ' Nombre para el libro de trabajo en un archivo .dbf

    Private Sub btnContinuar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Valida que se haya ingresado el nombre del archivo
        If txtFileName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor especifique el nombre del archivo Excel a importar")
            Exit Sub
        End If

        ' Validando si el archivo existe
        Dim vnTamArchivo As Long
        If Not CLS_EXCEL_SUPPORT.ValidaArchivoExista(txtFileName, vnTamArchivo) Then
            Exit Sub
        End If

        ' Valida que sea un archivo valido de Excel
        If Not CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(txtFileName.Text.Trim) Then
            MessageBox.Show("El archivo especificado no tiene un formato de Excel valido")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Evento de Click de boton continuar de pagina 2
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnContinuar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Lee hoja de trabajo
        If Me.readWorkSheet(ds) Then
            DataGrid2.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Evento de Click de boton continuar de pagina 3
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnContinuar3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Valida datos del Grid

        If Me.validateGrid Then
            If useConfObject Then
                ' Obtiene el nombre del book y lo pone en el siguiente campo
                txtBookName.Text = ConfObject.BookName
                txtBookName.Enabled = False
                lblBookName.Enabled = False
            Else
                lblBookName.Enabled = True
                txtBookName.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Evento de Click en boton 'Continuar' en el paso1 del asistente
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Se realizan siguientes pasos:
    ''' 1) Valida
    ''' </remarks>
    Private Sub btnContinuar5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Realiza funcionamiento del Nuevo Boton Continuar en Paso1 del asistente
        Me.performStep1()

    End Sub

    ''' <summary>
    ''' Evento de click en boton 'Start' de pagina 4. Aqui se deben correr transacciones de MDB
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnContinuar4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Validar nombre de archivo:
        If Me.validateBookName Then

            ' Correr transacciones
            Me.generateBook()
        End If

    End Sub

    ''' <summary>
    ''' Evento de click para mandar llamar el dialogo de selección de archivo (Examinar). 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>El resultado del dialogo de selecciòn (nombre del archivo + ruta) lo pone en el campo
    ''' txtFileName
    ''' </remarks>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        Dim fileName As String
        Dim fileLength As Integer
        fileName = CLS_EXCEL_SUPPORT.getFileNameFromUser("", "")

        ' Validando si se selecciono un archivo
        fileLength = fileName.Length
        ' An empty result means no file was chosen in the dialog.
        If fileLength = 0 Then
            txtFileName.Focus()
            Exit Sub
        End If

        ' Validando longitud del campo para saber si .MaxLength anda en tema
        txtFileName.Text = fileName
        ' MaxLength limits only typed input, and text assigned in code can exceed 250 characters.
        ' The length is checked here, and a path that is too long stays in the box with a warning.
        If txtFileName.MaxLength < fileLength Then
            MessageBox.Show("La ruta del archivo se excedió el número máximo de caracteres perimitidos.", "Aviso",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            If Not CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(txtFileName.Text.Trim) Then
                txtFileName.Text = ""
                MessageBox.Show("El archivo especificado no tiene un formato valido")
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evento Load de la forma
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmExcelImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Guarda el control Name en la barra de estado
        Me.FormNameBarStaticItem.Caption = Me.Name
        ' Tag starts as an empty string so performStep1 can call Trim on it before any book is
        ' picked.
        Me.txtBook.Tag = ""
        CLS_CONFIGIMPORTEXCEL.getBookId()

    End Sub


    ''' <summary>
    ''' Maneja la seleccion del menu de tipos de columna
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click, _
                                MenuItem2.Click, MenuItem3.Click, MenuItem4.Click

        ' The menu text goes both to the grid cell and to the open edit box so both show the same
        ' value. The item texts must match the strings compared elsewhere in the form.
        DataGrid2.Item(Me.DataGrid2.CurrentRowIndex, Me.DataGrid2.CurrentCell.ColumnNumber) = sender.Text
        TextBoxColumn(Me.DataGrid2.CurrentCell.ColumnNumber).TextBox.Text = sender.Text

    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click, _
                        MenuItem6.Click

        DataGrid2.Item(Me.DataGrid2.CurrentRowIndex, Me.DataGrid2.CurrentCell.ColumnNumber) = sender.Text
        TextBoxColumn(Me.DataGrid2.CurrentCell.ColumnNumber).TextBox.Text = sender.Text

    End Sub


    ' Implementa soporte de teclas para columna tipo
    Private Sub typeColumn_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.C Then
            sender.text = "Clave"
        End If
        If e.KeyCode = Keys.F Then
            sender.text = "Fecha"
        End If
        If e.KeyCode = Keys.N Then
            sender.text = "Numero"
        End If
        If e.KeyCode = Keys.T Then
            sender.text = "Texto"
        End If
        If e.KeyCode = Keys.Space Then
            ' Space cycles Texto, Clave, Fecha, Numero and back to Texto.
            sender.text = getNextTypeValue(DataGrid2.CurrentCell)
        End If

        ' Moviendo valor a grid2
        Me.DataGrid2.Item(Me.DataGrid2.CurrentRowIndex, Me.DataGrid2.CurrentCell.ColumnNumber) = sender.Text

    End Sub

    ' Incluir/No Incluir Columna keydown
    Private Sub IncColumn_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.I Then
            sender.text = "Incluir"
        End If
        If e.KeyCode = Keys.N Then
            sender.text = "No Incluir"
        End If
        If e.KeyCode = Keys.Space Then
            ' Space toggles between Incluir and No Incluir; any other value gives "".
            sender.text = getNextIncValue(DataGrid2.CurrentCell)
        End If

        ' Moviendo valor a grid2
        Me.DataGrid2.Item(Me.DataGrid2.CurrentRowIndex, Me.DataGrid2.CurrentCell.ColumnNumber) = sender.Text

    End Sub

    Private Sub IncColumn_LEAVE(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Hides the edit box when focus leaves the column.
        sender.hide()
    End Sub

    Private Sub DataGrid2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.GotFocus
        Me.SetProgramMessage("Puede cambiar los valores de la columna 'Incluir' y 'Tipo' con Barra Espaciadora o Boton Derecho del Mouse")
    End Sub

    Private Sub DataGrid1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.GotFocus
        ' A value of 1 allows importing a subset of rows; 0 makes validateGrid select every row.
        If allowRowSelection = 1 Then
            Me.SetProgramMessage("Puede limitar el rango de renglones seleccionando solamente aquellos que desea incluir en la importacion")
        Else
            Me.SetProgramMessage("")
        End If
    End Sub

    Private Sub DataGrid2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.LostFocus
        Me.SetProgramMessage("")
    End Sub

    Private Sub DataGrid1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.LostFocus
        Me.SetProgramMessage("")
    End Sub

    ' Cuando se presiona F4, llama al dialogo de seleccion de archivo
    Private Sub txtFileName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFileName.KeyUp
        If e.KeyCode = Keys.F4 Then
            btnBrowse_Click(sender, e)
        End If
    End Sub

    Private Sub txtFileName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.GotFocus
        Me.SetProgramMessage("Presione boton 'Examinar' o F4 para ayuda en seleccion de archivos")
    End Sub

    Private Sub txtFileName_lostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.LostFocus
        Me.SetProgramMessage("")
    End Sub

    Private Sub btnBrowse_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.GotFocus
        Me.SetProgramMessage("")
    End Sub

    Private Sub btnContinuar1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Valida activacion de la forma, y valida que se encuentre instalada la DLL de hojas de calculo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmExcelImport_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires each time the form is activated; inicio limits this setup to the first
        ' time.
        If inicio Then
            inicio = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' Creating an empty workbook checks that the spreadsheet library loads; if it does
                ' not, the form is disposed.
                SpreadsheetGear.Factory.GetWorkbook()
            Catch ex As Exception
                MessageBox.Show("Para utilizar esta opcion se requiere instalar un archivo DLL." & vbCrLf & _
                    "Por favor descarguelo de la pagina de internet de Minetra, en la seccion 'Descargas'", "Aviso")
                Me.Dispose()
            Finally
                Me.Cursor = Cursors.Default
            End Try

            txtFileName.Text = ""
            Me.Cursor = Cursors.Default

        End If
    End Sub

    ''' <summary>
    ''' Valida cuando se presiona la tecla ESC en la forma para salir de la misma.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmExcelImport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            ' KeyPreview is on, so Escape reaches the form and closes it even when a child control
            ' has focus.
            Me.Dispose()
        End If

    End Sub

    Private Sub lstSheet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSheet.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Lee Hoja de trabajo, en caso de dobleclick
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lstSheet_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSheet.DoubleClick

        ' Lee Hoja de trabajo, en caso de dobleclick
        If Me.readWorkSheet(ds) Then
            DataGrid2.Focus()
        End If

    End Sub

    Private Sub lstConf_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' llama formas de busqueda para la seleccion del archivo de excel a importar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtFileName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.DoubleClick
        btnBrowse_Click(sender, e)
    End Sub

    Private Sub rdoUpdateBook_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoUpdateBook.CheckedChanged

        Me.setInputFields()
        txtBook.Focus()

    End Sub

    Private Sub rdoUpdateBookX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoNewBook.CheckedChanged
        Me.setInputFields()
    End Sub

    Private Sub txtBook_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBook.GotFocus
        Me.SetProgramMessage("Presione F4 para ayuda en seleccion de books")
    End Sub

    Private Sub txtBook_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBook.LostFocus
        Me.SetProgramMessage("")
    End Sub

    Private Sub txtBook_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBook.TextChanged
        ' Any change to the text drops the stored book key, so a key in Tag always belongs to the
        ' name last picked in BookHelp.
        sender.tag = ""
    End Sub

    Private Sub txtBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBook.KeyDown
        If e.KeyCode = Keys.F4 Then
            Me.BookHelp()
        End If
    End Sub

    Private Sub txtBook_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBook.DoubleClick
        Me.BookHelp()
    End Sub

    Private Sub txtBook_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBook.KeyPress
        ' Printable characters and Backspace are blocked, so the book name can only come from the
        ' help list, which also fills Tag with the key.
        If Char.IsControl(e.KeyChar) Then
            If e.KeyChar = ChrW(Keys.Back) Then
                e.Handled = True
            End If
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtFileName_TextChanged(sender As Object, e As EventArgs) Handles txtFileName.TextChanged
        If txtFileName.Text.Trim.Length = 0 Then
            ' The view button is enabled only while a path is present.
            btnViewFile.Enabled = False
        Else
            btnViewFile.Enabled = True
        End If
    End Sub


    Private Sub btnViewFile_Click(sender As Object, e As EventArgs) Handles btnViewFile.Click

        Me.SetProgramMessage("Abriendo archivo de excel...")

        ' Valida que se haya ingresado el nombre del archivo
        If txtFileName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor especifique el nombre del archivo a visualizar")
            txtFileName.Focus()
            Exit Sub
        End If

        ' Validar si el archivo existe
        Dim vnTamArchivo As Long
        If Not CLS_EXCEL_SUPPORT.ValidaArchivoExista(txtFileName, vnTamArchivo) Then
            ' El mensaje de error ya se desplegó
            Exit Sub
        End If

        ' Validando si el archivo es utilizable
        ' Valida que sea un archivo valido de Excel
        If Not CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(txtFileName.Text.Trim) Then
            MessageBox.Show("El archivo especificado no tiene un formato valido. Debe ser Excel 97-2003 o .DBF")
            Exit Sub
        End If

        MessageBox.Show("A continuacion se abrira el archivo de Excel o DBF." & vbCrLf &
            "Si requiere hacer modificaciones no olvide salvarlas y cerrar Excel o el programa que este usando." & vbCrLf &
            "Al terminar presione el boton 'Continuar'", "Aviso")

        ' Abrir aplicacion de trabajo
        CLS_EXCEL_SUPPORT.showExcelFile(txtFileName.Text.Trim)

    End Sub

    Private Sub btnViewFile_Leave(sender As Object, e As EventArgs) Handles btnViewFile.Leave
        Me.SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Calcula las cifras de control de las columnas
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnCalcs_Click(sender As Object, e As EventArgs) Handles btnCalcs.Click
        Me.Cursor = Cursors.WaitCursor
        ' performCalcs reads the sheet data from DataGrid1 and the column mappings from DataGrid2.
        Call CLS_EXCEL_SUPPORT.performCalcs(DataGrid1, DataGrid2)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Lee lista de hojas de trabajo disponible en archivo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub loadWorkSheets(ByRef dataSet As DataSet, ByVal fileName As String)
        Dim workBook As SpreadsheetGear.IWorkbook
        Dim sheets As SpreadsheetGear.ISheets
        Dim sheetCount As Integer
        Dim loopIndex As Integer
        Dim itemIndex As Integer
        Dim itemSelected As Boolean = False
        Dim fileExtension As String
        Dim newDbfTable As DataTable
        Dim newDbfCatalog As String
        Dim dbfAlias As String

        lstSheet.Items.Clear()

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Desplegando lista de hojas de trabajo
            fileExtension = UCase(Path.GetExtension(fileName))

            ' Si es un archivo de excel:
            If fileExtension = ".XLS" Then

                workBook = SpreadsheetGear.Factory.GetWorkbook(fileName)
                sheets = workBook.Sheets

                ' FormattedText returns cells as displayed text, NoColumnHeaders keeps the first
                ' row as data, and NoColumnTypes leaves every column untyped. Table i of the
                ' DataSet is sheet i, so the list index chosen later doubles as the table index in
                ' readWorkSheet.
                dataSet = workBook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.FormattedText Or SpreadsheetGear.Data.GetDataFlags.NoColumnHeaders Or SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)

                sheetCount = sheets.Count
                ' ReDim with sheetCount gives sheetCount + 1 elements.
                ReDim selectable(sheetCount)

                For loopIndex = 1 To sheetCount

                    ' Agrega sheets de primer libro a listbox 
                    Dim ws = sheets(loopIndex - 1)
                    Dim workSheetName As String = ws.Name.Trim
                    ' Sheets are added in sheet order, which keeps each list index equal to its
                    ' DataSet table index.
                    itemIndex = lstSheet.Items.Add(workSheetName)

                    ' Validando si el nombre del worksheet es igual al que esta en la tabla de configuracion
                    If useConfObject Then
                        If workSheetName = ConfObject.WorkSheetName Then
                            ' Seleccionando este indice
                            lstSheet.SelectedIndex = itemIndex
                            itemSelected = True
                        End If
                    End If

                Next loopIndex

            Else

                ' Llenando ComboBox
                sheetCount = 1
                ' A DBF file has a single table, listed under the fixed name DbfSheetName. A saved
                ' configuration matches it only if it stored that same name.
                itemIndex = lstSheet.Items.Add(DbfSheetName)

                ' Validando si el nombre del worksheet es igual al que esta en la tabla de configuracion
                If useConfObject Then
                    If DbfSheetName = ConfObject.WorkSheetName Then
                        ' Seleccionando este indice
                        lstSheet.SelectedIndex = itemIndex
                        itemSelected = True
                    End If
                End If

                ' Leyendo mediante set .dbf
                dataSet = New DataSet()
                ' QueryDBF receives the file name without extension as the table and the folder as
                ' the catalog; ventas.dbf in folder D gives alias "ventas" and catalog D.
                dbfAlias = Path.GetFileNameWithoutExtension(fileName)
                newDbfCatalog = Path.GetDirectoryName(fileName)
                newDbfTable = CLS_EXCEL_SUPPORT.QueryDBF(dbfAlias, newDbfCatalog)

                ' Copiando valores a DataSet
                dataSet.Tables.Add(newDbfTable)

            End If

            ' Asegurando si al menos se tiene una hoja en el archivo
            If sheetCount > 0 Then
                ' Without a configuration the first sheet is always selected. With one, the first
                ' sheet is the fallback when the stored name is not found.
                If Not useConfObject Then
                    lstSheet.SelectedIndex = 0
                Else
                    ' Busca el nombre de hoja entre los elementos del listbox
                    If Not itemSelected Then
                        lstSheet.SelectedIndex = 0
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Rethrown, so performStep1 passes the message on and the wizard stays on step 1.
            Throw New Exception("No es posible obtener la lista de Hojas de Trabajo. Error: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Lee Hoja de trabajo
    ''' 
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function readWorkSheet(ByRef ds As DataSet) As Boolean

        Dim sheetIndex As Integer
        Dim selectedSheetTable As New DataTable
        Dim mappingsTable As New DataTable

        Try
            sheetIndex = lstSheet.SelectedIndex
            Me.Cursor = Cursors.WaitCursor

            ' sheetIndex is the list position, equal to the table index. With nothing selected it
            ' is -1, the lookup raises, and the exception below carries the message.
            selectedSheetTable = ds.Tables(sheetIndex)

            ' Crea el dataset en base de informacion de libro de excel
            Dim colIndex As Integer
            Dim totCols As Integer = selectedSheetTable.Columns.Count

            ' Desplegando datos en DataGrid 1
            For colIndex = 1 To totCols
                ' Columns are renamed with getExcelColumnName of their 1-based position, because
                ' NoColumnHeaders left generic names. These names become the default field names
                ' below.
                selectedSheetTable.Columns(colIndex - 1).ColumnName = CLS_EXCEL_SUPPORT.getExcelColumnName(colIndex)
            Next colIndex

            DataGrid1.DataSource = selectedSheetTable.DefaultView

            ' Creando tabla de relacion label - propiedad 

            Dim Column As DataColumn
            ' The column order of this table is a contract. Position 1 (Incluir), 2 (Nombre Campo)
            ' and 3 (Tipo) are read by number in validateGrid, generateBook, CreateBookStructure
            ' and saveConfObject, and the menu and key handlers write to the current column by
            ' number.
            Column = New DataColumn("Columna")
            Column.DataType = System.Type.GetType("System.String")
            Column.ReadOnly = True
            mappingsTable.Columns.Add(Column)

            Column = New DataColumn("Incluir")
            Column.DataType = System.Type.GetType("System.String")
            Column.ReadOnly = False
            mappingsTable.Columns.Add(Column)

            Column = New DataColumn("Nombre Campo")
            Column.DataType = System.Type.GetType("System.String")
            Column.ReadOnly = False
            mappingsTable.Columns.Add(Column)

            Column = New DataColumn("Tipo")
            Column.DataType = System.Type.GetType("System.String")
            Column.ReadOnly = False
            mappingsTable.Columns.Add(Column)

            Column = New DataColumn("Cifra Control")
            Column.DataType = System.Type.GetType("System.String")
            Column.ReadOnly = False
            mappingsTable.Columns.Add(Column)

            mappingsTable.TableName = "ColType"

            ' Llenando renglones de data table
            Dim row As DataRow
            For colIndex = 1 To selectedSheetTable.Columns.Count
                ' There is one mapping row per sheet column, in the same order, so mapping row i
                ' describes sheet column i. includedCols later stores these row indexes to address
                ' DataGrid1 columns.
                row = mappingsTable.NewRow()
                row("Columna") = CLS_EXCEL_SUPPORT.getExcelColumnName(colIndex)
                row("Nombre Campo") = selectedSheetTable.Columns(colIndex - 1).ColumnName.Trim
                ' Defaults are: included, type Texto, and the name assigned just above.
                row("Tipo") = "Texto"
                row("Incluir") = "Incluir"
                row("Cifra Control") = ""
                mappingsTable.Rows.Add(row)
            Next colIndex

            ' En base a campos en memoria de Configuracion, mapear TipoCampo, Incuir y Nombredecampo
            Dim totItems As Integer
            Dim tipoCampo As String
            ' Saved settings overwrite the defaults position by position, only where a position
            ' exists in both the configuration and the sheet. Extra configured entries are
            ' ignored, and extra sheet columns keep the defaults.
            If useConfObject Then
                totItems = ConfObject.IncludeColumn.Length
                For colIndex = 1 To totItems

                    If colIndex <= selectedSheetTable.Columns.Count Then

                        ' Agregando valor de Incluir Columna
                        row = mappingsTable.Rows(colIndex - 1)
                        If ConfObject.IncludeColumn(colIndex - 1) = "I" Then
                            row("Incluir") = "Incluir"
                        Else
                            row("Incluir") = "No Incluir"
                        End If

                        ' Agregando nombre Campo
                        row("Nombre Campo") = ConfObject.ColumnName(colIndex - 1)

                        ' Agregando tipo columna
                        tipoCampo = ConfObject.ColumnType(colIndex - 1)
                        ' An unknown type code leaves the default Texto.
                        Select Case tipoCampo
                            Case "N"
                                row("Tipo") = "Numero"
                            Case "T"
                                row("Tipo") = "Texto"
                            Case "C"
                                row("Tipo") = "Clave"
                            Case "F"
                                row("Tipo") = "Fecha"
                        End Select
                    End If

                Next colIndex

                ' Columns the sheet gained after the configuration was saved are not part of the book.
                For colIndex = totItems + 1 To selectedSheetTable.Columns.Count
                    mappingsTable.Rows(colIndex - 1)("Incluir") = "No Incluir"
                Next colIndex

            End If

            ' Asignando grid de captura de informacion
            mappingsTable.DefaultView.AllowNew = False      ' Elimina posibilidad de agregar/eliminar renglones
            ' The row count must stay equal to the sheet column count, so adding and deleting rows
            ' is disabled.
            mappingsTable.DefaultView.AllowDelete = False   ' Elimina posibilidad de agregar/eliminar renglones

            DataGrid2.AllowSorting = False

            Dim gridStyle As New DataGridTableStyle
            gridStyle.GridColumnStyles.Clear()
            ' MappingName must equal the table name "ColType" for this style to apply to the bound
            ' view.
            gridStyle.MappingName = mappingsTable.TableName.Trim
            gridStyle.AllowSorting = False
            DataGrid2.TableStyles.Clear()
            DataGrid2.TableStyles.Add(gridStyle)

            If useConfObject Then
                ' With a saved configuration the mappings are locked, so they stay consistent with
                ' the ColumnCode and ColumnType that generateBook reuses.
                GroupBox8.Enabled = False
            Else
                GroupBox8.Enabled = True
            End If

            gridStyle.GridColumnStyles.Clear()
            ' The upper bound equals Count, so slot 5 is never filled; only indexes 0 to 4 are
            ' used.
            ReDim TextBoxColumn(mappingsTable.Columns.Count)
            For colIndex = 0 To mappingsTable.Columns.Count - 1

                If colIndex = 0 Then
                    TextBoxColumn(colIndex) = New DataGridTextBoxColumn()
                    TextBoxColumn(colIndex).HeaderText = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).MappingName = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).NullText = ""
                    TextBoxColumn(colIndex).ReadOnly = True
                    TextBoxColumn(colIndex).Width = 70
                    TextBoxColumn(colIndex).TextBox.MaxLength = 4
                    gridStyle.GridColumnStyles.Add(TextBoxColumn(colIndex))
                End If
                If colIndex = 1 Then
                    TextBoxColumn(colIndex) = New DataGridTextBoxColumn()
                    TextBoxColumn(colIndex).HeaderText = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).MappingName = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).NullText = ""
                    ' Incluir cannot be typed into. It changes only through ContextMenu2 or
                    ' IncColumn_Keydown, which write the exact strings the rest of the form
                    ' compares against.
                    TextBoxColumn(colIndex).ReadOnly = True
                    TextBoxColumn(colIndex).Width = 100
                    TextBoxColumn(colIndex).TextBox.MaxLength = 20
                    TextBoxColumn(colIndex).TextBox.ContextMenu = Me.ContextMenu2
                    gridStyle.GridColumnStyles.Add(TextBoxColumn(colIndex))
                    AddHandler TextBoxColumn(colIndex).TextBox.KeyDown, AddressOf Me.IncColumn_Keydown
                    AddHandler TextBoxColumn(colIndex).TextBox.Leave, AddressOf Me.IncColumn_LEAVE
                End If
                If colIndex = 2 Then
                    TextBoxColumn(colIndex) = New DataGridTextBoxColumn()
                    TextBoxColumn(colIndex).HeaderText = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).MappingName = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).NullText = ""
                    TextBoxColumn(colIndex).Width = 200
                    TextBoxColumn(colIndex).TextBox.MaxLength = 50
                    gridStyle.GridColumnStyles.Add(TextBoxColumn(colIndex))
                End If
                If colIndex = 3 Then
                    TextBoxColumn(colIndex) = New DataGridTextBoxColumn()
                    TextBoxColumn(colIndex).HeaderText = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).MappingName = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).NullText = ""
                    ' Tipo changes only through ContextMenu1 or typeColumn_Keydown, for the same
                    ' reason.
                    TextBoxColumn(colIndex).ReadOnly = True
                    TextBoxColumn(colIndex).Width = 100
                    TextBoxColumn(colIndex).TextBox.MaxLength = 20
                    TextBoxColumn(colIndex).TextBox.ContextMenu = Me.ContextMenu1
                    gridStyle.GridColumnStyles.Add(TextBoxColumn(colIndex))
                    AddHandler TextBoxColumn(colIndex).TextBox.KeyDown, AddressOf Me.typeColumn_Keydown
                    AddHandler TextBoxColumn(colIndex).TextBox.Leave, AddressOf Me.IncColumn_LEAVE
                End If
                If colIndex = 4 Then
                    TextBoxColumn(colIndex) = New DataGridTextBoxColumn()
                    TextBoxColumn(colIndex).HeaderText = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).MappingName = mappingsTable.Columns(colIndex).ColumnName
                    TextBoxColumn(colIndex).NullText = ""
                    TextBoxColumn(colIndex).ReadOnly = True
                    TextBoxColumn(colIndex).Width = 100
                    TextBoxColumn(colIndex).TextBox.MaxLength = 20
                    gridStyle.GridColumnStyles.Add(TextBoxColumn(colIndex))
                End If
            Next colIndex

            DataGrid2.DataSource = mappingsTable.DefaultView

            Me.Cursor = Cursors.Default
            readWorkSheet = True

        Catch exp As Exception
            ' Rethrown so page validation keeps the wizard on the sheet page.
            Throw New Exception("No es posible leer la Hoja de Trabajo:" & exp.Message)

        Finally
            ' resetting cursor
            Me.Cursor = Cursors.Default
        End Try


    End Function

    ''' <summary>
    ''' Funcion para movimiento rotativo de valores de columna tipo
    ''' </summary>
    ''' <param name="cell"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getNextTypeValue(ByVal cell As DataGridCell) As String
        Dim oldValue As String
        oldValue = DataGrid2.Item(Me.DataGrid2.CurrentRowIndex, Me.DataGrid2.CurrentCell.ColumnNumber).ToString()
        If oldValue = "Texto" Then
            Return "Clave"
        ElseIf oldValue = "Clave" Then
            Return "Fecha"
        ElseIf oldValue = "Numero" Then
            Return "Texto"
        ElseIf oldValue = "Fecha" Then
            Return "Numero"
        Else
            ' Any other value yields "???", which saveConfObject would store as type F.
            Return "???"
        End If
    End Function

    ''' <summary>
    ''' Funcion de movimiento rotativo para valor de columna incluir
    ''' </summary>
    ''' <param name="cell"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getNextIncValue(ByVal cell As DataGridCell) As String
        Dim oldValue As String
        oldValue = DataGrid2.Item(Me.DataGrid2.CurrentRowIndex, Me.DataGrid2.CurrentCell.ColumnNumber).ToString()

        If oldValue = "Incluir" Then
            Return "No Incluir"
        ElseIf oldValue = "No Incluir" Then
            Return "Incluir"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Valida informacion en grid y en caso de success regresa true (self explanatory)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function validateGrid() As Boolean

        Dim k As Integer

        Dim totColsIncluded As Integer = 0
        Dim columnName As String
        Dim columnNames As String = ""

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Validaciones para columnas incluidas
            For k = 1 To DataGrid2.DataSource.count

                ' Column 1 is Incluir; only the exact text "Incluir" counts as included.
                If CStr(DataGrid2.Item(k - 1, 1)) = "Incluir" Then
                    totColsIncluded += 1

                    ' Nombre de la columna no puede estar en blanco
                    columnName = DataGrid2.Item(k - 1, 2).ToString().Trim

                    ' Removiendo espacios en blanco:

                    columnName = columnName.Replace(" ", "_")

                    ' Actualizando datagrid con el valor de la columna
                    DataGrid2.Item(k - 1, 2) = columnName

                    ' Spaces were replaced by underscores and written back, so the table column
                    ' gets the name shown in the grid. A name that was all blanks is still empty
                    ' here.
                    If columnName.Trim.Length = 0 Then
                        DataGrid2.CurrentRowIndex = k - 1
                        Throw New Exception("Los nombres de las columnas no pueden estar vacios")
                    End If

                    ' Valida el nombre no esté en la lista de reservados (el metodo ignora mayusculas y minusculas)
                    If ModFunciones.isReservedName(columnName.Trim) Then
                        DataGrid2.CurrentRowIndex = k - 1
                        Throw New Exception("El nombre de la columna '" & columnName.Trim & "' es reservado. Por favor cambielo")
                    End If

                    ' Builds "a,b,c," with a trailing comma, the layout the duplicate check below
                    ' expects.
                    columnNames = columnNames & columnName.Trim & ","
                End If

            Next k

            If totColsIncluded < 1 Then
                Throw New Exception("Debe incluir por lo menos una columna")
            End If

            ' Validando que no haya columnas repetidas

            Dim splittedNames() As String = columnNames.Split(","c)

            ' Splitting "a,b,c," gives four elements, the last one empty. Running k and j only to
            ' Length - 1 compares each pair of real names once and skips the empty tail. ToUpper
            ' makes the check ignore case, so "Total" and "TOTAL" collide.
            For k = 1 To splittedNames.Length - 1
                Dim j As Integer
                For j = k + 1 To splittedNames.Length - 1
                    If splittedNames(k - 1).ToUpper = splittedNames(j - 1).ToUpper Then
                        DataGrid2.CurrentRowIndex = k - 1
                        Throw New Exception("El nombre de la columna '" & splittedNames(k - 1) & "' esta repetido. Por favor cambielo")
                    End If
                Next j
            Next k

            ' Deteccion de renglones seleccionados
            Dim somethingSelected As Boolean = False
            For k = 1 To DataGrid1.DataSource.count
                If DataGrid1.IsSelected(k - 1) = True Then
                    somethingSelected = True
                    Exit For
                End If
            Next

            ' Si nada esta seleccionado, selecciona todo
            If Not somethingSelected Or allowRowSelection = 0 Then
                ' Selecting every row when none is chosen, or when row selection is off, makes
                ' generateBook import all rows, since it imports only selected rows.
                For k = 1 To DataGrid1.DataSource.count
                    DataGrid1.Select(k - 1)
                Next
            End If

            ' Revisa cifra Control
            Dim succ As Boolean = CLS_EXCEL_SUPPORT.performCalcs(DataGrid1, DataGrid2)

            ' performCalcs decides success and writes its messages into the Cifra Control column.
            If Not succ Then
                Throw New Exception("Hay errores en los datos, favor de revisar los mensajes de la columna 'Cifra Control'")
            End If
            Return succ

        Catch ex As Exception
            ' Every failure surfaces as an exception so page validation can stop; this method
            ' never returns False.
            Throw New Exception("Error en validateGrid: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Genera Book a partir de la informacion de grid 2
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub generateBook()

        Dim book As New CLS_PLANTILLA                   ' Objeto de Template 
        Dim folio As New CLS_BLOQUE                     ' Nuevo objeto de folio
        Dim bookCode As Integer                         ' Codigo de Book
        Dim templateCode As Integer                     ' Codigo de Template
        Dim insertEnc As String = ""                    ' Instruccion SQL
        Dim insertEncVals As String = ""                ' Instruccion SQL, valores a insertar
        Dim insertEncCons As String = ""
        Dim queryResult As Integer = 0                  ' Resultado de la ultima instruccion SQL
        Dim inc As String

        ' Variables para construccion de QUERY
        Dim i As Integer
        Dim colIndex As Integer
        Dim includedCols() As Integer = Nothing
        Dim includedTypes() As String = Nothing
        Dim includedColsCount As Integer
        Dim totCols As Integer
        Dim query As String = ""
        Dim rows As Integer
        Dim batchLength As Integer = 500
        Dim startRow As Integer
        Dim totErrors As Integer = 0
        Dim selectedRows As String = ""
        Dim msg As String

        ' Variables auxiliares para desempacar en aristas del programa
        Dim dblValue As Double
        Dim scannedValue As String
        Dim dateInvalid As Boolean
        Dim dateValue As Date
        Dim dateCompound As String
        Dim fieldSlashIndex As Integer
        Dim fieldSecondSlashIndex As Integer
        Dim fieldMonth As String
        Dim fieldYear As String
        Dim fieldDay As String


        Try
            ' Validando nombre de book
            If txtBookName.Text.Trim.Length = 0 Then
                Throw New Exception("Debe especificar el nombre del Book a generar")
            End If

            ' Obteniendo datos de renglones seleccionados en grid 1
            For i = 1 To DataGrid1.DataSource.count

                ' Collects selected row indexes as "0,2,5,", with a trailing comma.
                If DataGrid1.IsSelected(i - 1) Then
                    selectedRows = selectedRows & CStr(i - 1) & ","
                End If

            Next

            ' Splitting de Selected Rows
            Dim rowsSelected() As String = selectedRows.Split(","c)

            ' Iterando para meter a arreglo de renglones seleccionados
            For i = 1 To rowsSelected.Length - 1
                ' The trailing comma leaves an empty last element after Split, and the loop bound
                ' stops before it.
                DataGrid1.Select(CInt(rowsSelected(i - 1)))
            Next

            Me.Cursor = Cursors.WaitCursor

            ' ********************************** Creando nueva estructura
            If Not useConfObject Then

                ' Asignando parametros de plantilla:
                book.DESC_DOC = txtBookName.Text.Trim

                ' Insertando par
                templateCode = book.insert()

                ' A template key of 0 or less means the insert failed.
                If templateCode <= 0 Then
                    Throw New Exception("Ocurrio un error al tratar de importar el archivo (Insercion de Plantilla)")
                End If

                ' CreateBookStructure takes totalIncludedColumns before totalColumns, so totCols
                ' receives the number of included columns and includedColsCount receives the
                ' number of grid rows. The row loop below depends on this, because it uses totCols
                ' to index includedCols and includedTypes.
                bookCode = CreateBookStructure(folio, templateCode, totCols, includedColsCount, includedCols, insertEnc, includedTypes)

                ' CreateBookStructure has already shown its own message.
                If bookCode <= 0 Then
                    Exit Sub
                End If
            Else
                ' Utilizando configuracion anterior
                templateCode = Me.ConfObject.templateCode

                If rdoNewBook.Checked Then
                    ' Creando nuevo book
                    bookCode = CreateBookStructure(folio, templateCode, totCols, includedColsCount, includedCols, insertEnc, includedTypes)
                    If bookCode <= 0 Then
                        Exit Sub
                    End If
                Else
                    ' Utilizando book existente
                    bookCode = ConfObject.bookCode
                End If

                ' With a saved configuration, column positions come from ColumnCode, the sheet
                ' column indexes stored by saveConfObject. This holds even when a new book was
                ' just created above.
                totCols = ConfObject.ColumnCode.Length
                includedCols = ConfObject.ColumnCode
                ReDim includedTypes(includedCols.Length - 1)

                Dim k As Integer = 0
                ' includedTypes is built in ColumnCode order: the k-th column flagged "I" fills
                ' slot k. This lines up only because saveConfObject stores ColumnCode and the "I"
                ' flags from the same grid.
                For i = 0 To ConfObject.ColumnType.Length - 1
                    If ConfObject.IncludeColumn(i) = "I" Then
                        If ConfObject.ColumnType(i) = "T" Then
                            includedTypes(k) = "Texto"
                        End If
                        If ConfObject.ColumnType(i) = "C" Then
                            includedTypes(k) = "Clave"
                        End If
                        If ConfObject.ColumnType(i) = "N" Then
                            includedTypes(k) = "Numero"
                        End If
                        If ConfObject.ColumnType(i) = "F" Then
                            includedTypes(k) = "Fecha"
                        End If
                        k += 1
                    End If
                Next

                ' The list is rebuilt from grid rows marked Incluir, in grid order, so the insert
                ' column list matches includedCols and includedTypes position by position.
                insertEnc = ""
                For i = 1 To DataGrid2.DataSource.count
                    If DataGrid2.Item(i - 1, 1).ToString.Trim = "Incluir" Then
                        inc = DataGrid2.Item(i - 1, 2).ToString.Trim
                        insertEnc = insertEnc & "," & quoteIdentifier(inc)
                    End If
                Next

                Dim deleteQuery As String

                ' Borrar informacion si es necesario
                If chkApplyZap.Checked Then
                    ' Removes every existing header row of the book before importing.
                    deleteQuery = "delete dbENC" & bookCode & ";"

                    Me.SetProgramMessage("Eliminando informacion existente")
                    SqlHelper.ExecuteNonQuery(deleteQuery, CONFIG.SystemConnectionString)
                    Me.SetProgramMessage("")

                End If

            End If

            ' ************************* Realizando importacion
            batchLength = getBatchLength(DataGrid1.DataSource.count)
            startRow = 1

            ' This is the fixed part of each INSERT: book key, both timestamps from the server,
            ' the user initials with single quotes doubled, and constant flags. Each row appends
            ' its own values and ");".
            insertEncCons = "insert into dbENC" & bookCode & " (cve_bloq,fha_alta,fha_cambio,usuario,ultimousr,actualizado,numdocpadre,blqpadre,cont_enc" _
                    & insertEnc & ") values (" & bookCode & ",getDate(),getDate(),'" & Replace(Configuracion.gUSUARIO.Iniciales, "'", "''") & "','" _
                    & Replace(Configuracion.gUSUARIO.Iniciales, "'", "''") & "',0,0,0,1"

            ' Desplegando primera llave
            msg = "Procesando renglones " & CStr(startRow) & " al " &
                IIf(startRow + batchLength - 1 < DataGrid1.DataSource.count, startRow + batchLength - 1, DataGrid1.DataSource.count)

            ' The upper bound shown is capped at the row count. With 250 rows and batch 100, the
            ' last range reads 201 to 250.
            Me.SetProgramMessage(msg)

            ' Importando selecciones
            For rows = 1 To DataGrid1.DataSource.count

                ' Iterando entre renglones
                Application.DoEvents()

                If DataGrid1.IsSelected(rows - 1) Then

                    insertEncVals = ""

                    For colIndex = 1 To totCols

                        ' Cuatro tipos de valores a manejar:
                        ' Numero
                        ' fecha
                        ' Texto
                        ' CLAVE (Sacar del programa)

                        If includedTypes(colIndex - 1) = "Texto" Or includedTypes(colIndex - 1) = "Clave" Then
                            ' Text and key columns are trimmed, escaped and quoted.
                            insertEncVals &= ",'" & CLS_EXCEL_SUPPORT.sqlEscape(DataGrid1.Item(rows - 1, includedCols(colIndex - 1)).ToString.Trim) & "'"
                        End If

                        If includedTypes(colIndex - 1) = "Numero" Then
                            scannedValue = CLS_EXCEL_SUPPORT.sqlEscape(DataGrid1.Item(rows - 1, includedCols(colIndex - 1)).ToString().Trim())
                            ' Non-numeric text, including an empty cell, is stored as 0.
                            If IsNumeric(scannedValue) Then
                                dblValue = CDbl(scannedValue)
                                insertEncVals &= "," & CStr(dblValue)
                            Else
                                insertEncVals &= ",0"
                            End If
                        End If

                        If includedTypes(colIndex - 1) = "Fecha" Then
                            ' Only a value parsed as a date is written; every other path writes null.
                            dateInvalid = False
                            dateCompound = CLS_EXCEL_SUPPORT.sqlEscape(DataGrid1.Item(rows - 1, includedCols(colIndex - 1)).ToString().Trim())
                            If dateCompound.Length > 0 Then

                                ' Scanning for dateMonth
                                fieldSlashIndex = InStr(dateCompound, "/")
                                ' A value without a slash is not treated as a date and is stored
                                ' as null.
                                If fieldSlashIndex <= 0 Then
                                    dateInvalid = True
                                Else
                                    ' Scanning for dateDay
                                    fieldMonth = dateCompound.Substring(0, fieldSlashIndex - 1)
                                    ' The month is the text before the first slash, the day the
                                    ' text between the slashes, and the year everything after the
                                    ' second slash. InStr is 1-based, so with slashes at positions
                                    ' 3 and 6 the month is characters 1-2, the day 4-5 and the
                                    ' year from 7 on.
                                    fieldSecondSlashIndex = InStr(fieldSlashIndex + 1, dateCompound, "/")
                                    If fieldSecondSlashIndex <= 0 Then
                                        dateInvalid = True
                                    Else
                                        fieldDay = dateCompound.Substring(fieldSlashIndex, fieldSecondSlashIndex - fieldSlashIndex - 1)
                                        fieldYear = dateCompound.Substring(fieldSecondSlashIndex)
                                        ' The sheet shows dates in the user's culture: day first in es-MX.
                                        If Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d") Then
                                            fieldDay = fieldMonth
                                            fieldMonth = dateCompound.Substring(fieldSlashIndex, fieldSecondSlashIndex - fieldSlashIndex - 1)
                                        End If
                                        If Not IsNumeric(fieldYear) Then
                                            dateInvalid = True
                                        End If
                                        If Not IsNumeric(fieldMonth) Then
                                            dateInvalid = True
                                        End If
                                        If Not IsNumeric(fieldDay) Then
                                            dateInvalid = True
                                        End If

                                        Try
                                            ' Out-of-range parts, such as month 13 or day 31 in a
                                            ' 30-day month, make the constructor throw, and the
                                            ' value becomes null.
                                            dateValue = New Date(CInt(fieldYear), CInt(fieldMonth), CInt(fieldDay))
                                        Catch ex As Exception
                                            dateInvalid = True
                                        End Try

                                        If IsNothing(dateValue) Then
                                            dateInvalid = True
                                        End If

                                    End If
                                End If
                                If Not dateInvalid Then
                                    ' The parsed date is written back into the insert as
                                    ' month/day/year text.
                                    insertEncVals &= ",'" & Format(dateValue, "MM/dd/yyyy") & "'"
                                Else
                                    ' valor no valido
                                    insertEncVals &= ",null"
                                End If
                            Else
                                ' valor en blanco
                                insertEncVals &= ",null"
                            End If
                        End If


                    Next colIndex

                    ' Statements accumulate in one string and are sent to the server as a single
                    ' batch.
                    query &= insertEncCons & insertEncVals & ");"

                    ' Grabando renglones
                    If (rows Mod batchLength = 0) Then
                        ' The flush test uses the grid row number, not the number of buffered
                        ' statements, and runs only when that row is selected. With 250 rows the
                        ' batch is 100, so flushes happen at rows 100 and 200 if those rows are
                        ' selected; everything else goes out in the final send.
                        msg = "Grabando renglones " & CStr(startRow) & " al " & CStr(rows)
                        Me.SetProgramMessage(msg)
                        queryResult = SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString)
                        If queryResult < 0 Then Throw New Exception("No fue posible grabar los renglones del archivo en el book")

                        ' Reseteando query
                        query = ""
                        ' startRow only feeds the progress text.
                        startRow = rows + 1
                        msg = "Procesando renglones " & CStr(startRow) & " al " &
                            IIf(startRow + batchLength - 1 < DataGrid1.DataSource.count, startRow + batchLength - 1, DataGrid1.DataSource.count)
                        Me.SetProgramMessage(msg)
                    End If
                End If

            Next rows

            ' Agregando query para los ultimos renglones
            If query.Length > 0 Then
                ' Sends whatever remains after the last flushed batch.
                queryResult = SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString)
                If queryResult < 0 Then Throw New Exception("No fue posible grabar los renglones del archivo en el book")
            End If

            msg = "Actualizando datos de book"
            Me.SetProgramMessage(msg)

            ' num_doc copies each header row's key. FOL_ACT grows by the sheet's full row count,
            ' whether the rows were selected or not.
            query = "Update dbENC" & bookCode & " set num_doc=cve_enc;" &
                    "UPDATE dbCONF_BLOQ set FOL_ACT=FOL_ACT+" & DataGrid1.DataSource.count & " Where cve_bloq=" & bookCode & ";"

            queryResult = SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString)
            Me.SetProgramMessage("")

            ' Insertando informacion en maestra
            If Not useConfObject Or (useConfObject And rdoNewBook.Checked) Then

                ' The header and detail table names are registered only when a new book was made;
                ' an update keeps the existing registration.
                query = "insert into dbMAESTRA (cve_bloq,id_doc,tab_enc,tab_det) values (" &
                    bookCode & "," & templateCode & ",'dbENC" & bookCode & "','dbDET" & bookCode & "');"
                queryResult = SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString)

            End If

            queryResult = 1

            ' Copiado de archivo en base de datos
            If chkKeepOriginal.Checked Then

                ' The whole file is read into memory. performStep1 allows this option only for
                ' files up to 3,000,000 bytes.
                Dim fInfo As New System.IO.FileInfo(txtFileName.Text)
                Dim fFiles As New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_BLOQ", .IdSec = bookCode}
                Dim bytes() As Byte

                Dim workFile As System.IO.FileStream

                ' Leyendo archivo
                workFile = New System.IO.FileStream(fInfo.FullName, IO.FileMode.Open, IO.FileAccess.Read)

                ' Cargando variables
                fFiles.FileName = txtFileName.Text
                fFiles.ContentType = fInfo.Extension
                fFiles.IdSec = bookCode
                fFiles.ProgramSec = "dbCONF_BLOQ"
                fFiles.AttachDate = Now()

                ' Copiando buffer
                ReDim bytes(fInfo.Length - 1)
                workFile.Read(bytes, 0, workFile.Length)
                workFile.Close()

                ' Asignando buffer a objeto de archivos adjuntos
                fFiles.FileData = bytes

                ' Salvando archivo
                Dim dataBroker As New CLS_FileAttach
                dataBroker.Save(fFiles)

            End If

            ' Salvando objeto de configuracion en base de datos
            queryResult = 0
            ' queryResult was just set to 0, so the queryResult = 0 checks below always hold.
            If Not useConfObject Then

                If queryResult = 0 Then

                    If totErrors <> 0 Then
                        Dim rta As DialogResult = MessageBox.Show("El Book de Captura se creo correctamente, sin embargo, ocurrio por lo menos un error en la importacion de datos del archivo Excel o DBF." &
                              vbCrLf & "Presione 'OK' para continuar y 'Cancelar/Cancel' para cancelar el proceso", "Aviso", MessageBoxButtons.OKCancel)

                        ' Cancel removes the book and template through deleteProgress and closes
                        ' the form without saving the configuration.
                        If rta = DialogResult.Cancel Then
                            CLS_EXCEL_SUPPORT.deleteProgress(bookCode, templateCode, True)
                            Me.Dispose()
                            Exit Sub
                        End If
                    End If

                    ' Salvando configuracion
                    saveConfObject(bookCode, templateCode, includedCols)

                    MessageBox.Show("Book '" & txtBookName.Text.Trim & "' creado correctamente con clave " &
                        CStr(bookCode) & ".", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Dispose()

                End If

            Else

                If queryResult = 0 Then

                    If totErrors <> 0 Then
                        MessageBox.Show("Ocurrio por lo menos un error en la importacion de datos del archivo Excel o DBF.", "Aviso")

                        ' Salvando configuracion
                        saveConfObject(bookCode, templateCode, includedCols)

                        Me.Dispose()
                        Exit Sub
                    End If

                    ' Salvando configuracion
                    saveConfObject(bookCode, templateCode, includedCols)

                    MessageBox.Show("Book '" & txtBookName.Text.Trim & "' actualizado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Dispose()

                End If

            End If

        Catch exp As Exception
            ' Rethrown, so Paso4 page validation shows the error and keeps the wizard on its page.
            Throw New Exception("Error en generateBook: " & exp.Message)

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Salva configuracion en la base de datos
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub saveConfObject(ByVal bookCode As Integer, ByVal templateCode As Integer, ByVal includedColumns As Integer())
        ' Salvando objeto de configuracion en base de datos
        Try
            Dim includeColumn() As String
            Dim loopIndex As Integer
            Dim columnName() As String
            Dim columnType() As String
            Dim fieldType As String

            ' There is one entry per sheet column, included or not; ColumnCode holds only the
            ' included column indexes.
            ReDim includeColumn(DataGrid2.DataSource.Count - 1)
            ReDim columnName(DataGrid2.DataSource.Count - 1)
            ReDim columnType(DataGrid2.DataSource.Count - 1)

            ' Objeto book
            ConfObject.BookName = txtBookName.Text.Trim
            ConfObject.bookCode = bookCode
            ConfObject.templateCode = templateCode

            ' Complementando Objeto
            ConfObject.lastFileImported = txtFileName.Text.Trim
            ConfObject.lastImportDate = Now()
            ' Stored so the next import preselects the same sheet.
            ConfObject.WorkSheetName = lstSheet.Items.Item(lstSheet.SelectedIndex).ToString
            ConfObject.ColumnCode = includedColumns

            ' Obteniendo inclusion, nombre y tipo de cada columna de grid 2
            For loopIndex = 1 To DataGrid2.DataSource.Count
                If DataGrid2.Item(loopIndex - 1, 1).ToString = "Incluir" Then
                    includeColumn(loopIndex - 1) = "I"
                Else
                    includeColumn(loopIndex - 1) = "N"
                End If

                columnName(loopIndex - 1) = DataGrid2.Item(loopIndex - 1, 2).ToString.Trim

                fieldType = DataGrid2.Item(loopIndex - 1, 3).ToString
                If fieldType = "Clave" Then
                    columnType(loopIndex - 1) = "C"
                ElseIf fieldType = "Numero" Then
                    columnType(loopIndex - 1) = "N"
                ElseIf fieldType = "Texto" Then
                    columnType(loopIndex - 1) = "T"
                Else
                    ' Anything other than Clave, Numero or Texto is saved as F.
                    columnType(loopIndex - 1) = "F"
                End If
            Next loopIndex

            ConfObject.ColumnName = columnName
            ConfObject.ColumnType = columnType
            ConfObject.IncludeColumn = includeColumn
            ConfObject.saveConf()

        Catch exp As Exception
            ' Errors are shown and not rethrown, so the import result stands even when the
            ' configuration was not saved.
            MessageBox.Show("Error en saveconfobject: " & exp.Message & vbCrLf & exp.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Rutina que calcula el tamaño del lote de renglones a procesar (insert por cada 'n' reglones copiados, donde e = funcion(y)
    ''' </summary>
    ''' <param name="count"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getBatchLength(ByVal count As Integer) As Integer

        ' Fewer than 100 rows gives batches of 2, 100 to 999 gives 100, and 1000 or more gives
        ' 500. For example, 99 rows gives 2, 100 gives 100 and 1000 gives 500.
        If count < 100 Then
            Return 2
        ElseIf count < 1000 Then
            Return 100
        Else
            Return 500
        End If

    End Function

    ''' <summary>
    ''' Delimita un nombre de columna como identificador SQL entre corchetes
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function quoteIdentifier(ByVal name As String) As String
        ' Closing brackets are doubled so a name cannot end the identifier early: "a]b" becomes
        ' "[a]]b]".
        Return "[" & name.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Realiza funcionamiento del Nuevo Boton Continuar en Paso1 del asistente
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub performStep1()
        'Paso 1
        Dim vnTamArchivo As Long
        Try
            ' Valida que se haya ingresado el nombre del archivo
            If txtFileName.Text.Trim.Length = 0 Then
                Throw New Exception("Por favor especifique el nombre del archivo Excel o DBF a importar")
            End If

            ' Validando si el archivo existe
            If Not File.Exists(txtFileName.Text.Trim) Then
                Throw New Exception("El archivo '" & txtFileName.Text.Trim & "' no existe. Favor de verificar.")
            End If
            If Not CLS_EXCEL_SUPPORT.ValidaArchivoExista(txtFileName, vnTamArchivo) Then
                ' El mensaje de error ya se desplegó
                Exit Sub
            End If

            ' Valida que sea un archivo valido de Excel o DBF
            If Not CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(txtFileName.Text.Trim) Then
                Throw New Exception("El archivo especificado no tiene un formato valido")
            End If

            If vnTamArchivo > 3000000 Then
                ' Files over 3,000,000 bytes cannot be stored with the book. A file of 3,000,001
                ' bytes unchecks and disables the option.
                chkKeepOriginal.Checked = False
                chkKeepOriginal.Enabled = False
            Else
                chkKeepOriginal.Enabled = True
            End If

            ' Si el control se encuentra habilitado:
            If txtBook.Enabled Then
                ' Si el campo Tag esta vacio:
                If txtBook.Tag.Trim.Length = 0 Then
                    ' An empty Tag means no book was picked from the list, or the text changed
                    ' after picking; the visible text is cleared before the error is raised.
                    txtBook.Text = ""
                    Throw New Exception("Por favor especifique el nombre del book")
                End If
            End If

            If Me.rdoNewBook.Checked Then
                ' useConfObject has to be set before loadWorkSheets, which reads it to decide
                ' whether to preselect a configured sheet name.
                useConfObject = False
                Me.txtBookName.Text = ""

                ' Carga workbooks en lista de nombres de hojas
                Me.loadWorkSheets(ds, txtFileName.Text.Trim)
                Me.lstSheet.Focus()

            Else
                ' Reading configuration here
                ConfObject = New CLS_EXCEL_IMPORT_CNF(CInt(txtBook.Tag), templateCode_, txtBook.Text.Trim)
                ' The configuration is loaded before the sheets because loadWorkSheets compares
                ' each sheet name with ConfObject.WorkSheetName. From here on, readWorkSheet takes
                ' include flags, names and types from this object.
                useConfObject = True

            End If

            ' Carga workbooks en lista de nombres de hojas
            Me.loadWorkSheets(ds, txtFileName.Text.Trim)
            Me.lstSheet.Focus()

        Catch exp As Exception
            ' Only the message is kept, for Paso1WizardPage_PageValidating to display.
            Throw New Exception(exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Obtiene informacion de datatable en memoria mediante data table en base de una hoja de trabajo
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <param name="selectedIndex"></param>
    ''' <remarks></remarks>
    Private Sub getRawDataTable(ByVal fileName As String, ByVal selectedIndex As Integer)


        Dim workBook As SpreadsheetGear.IWorkbook
        Dim sheets As SpreadsheetGear.ISheets

        Dim ds As System.Data.DataSet

        Try

            Me.Cursor = Cursors.WaitCursor
            workBook = SpreadsheetGear.Factory.GetWorkbook(fileName)
            sheets = workBook.Sheets
            ' Unlike loadWorkSheets, FormattedText is omitted, so cells keep their underlying
            ' values instead of the displayed text. selectedIndex must be a valid table index.
            ds = workBook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.NoColumnHeaders Or SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)
            rawDataTable = ds.Tables(selectedIndex)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            MessageBox.Show("Error en funcion getRawDataTable: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Funcion que crea la nueva estructura del book y regresa el numero del book creado.
    ''' </summary>
    ''' <param name="book">Book recien creado (pasado por referencia)</param>
    ''' <param name="templateCode">Clave de Template original</param>
    ''' <param name="totalIncludedColumns">Total de columnas a incluir en captura de datos (pasado por referencia)</param>
    ''' <param name="totalColumns">Total de columnas originales en archivo Excel (pasado por referencia)</param>
    ''' <param name="includedColumns">Arreglo de columnas de Excel que serán importadas</param>
    ''' <param name="insertFields"></param>
    ''' <param name="includedTypes">Arreglo de tipos a utilizar en importacion (clave/texto/fecha/numero etc)</param>
    ''' <returns>Regresa entero con el numero de book creado</returns>
    ''' <remarks></remarks>
    Private Function CreateBookStructure(ByRef book As CLS_BLOQUE, ByVal templateCode As Integer,
                                         ByRef totalIncludedColumns As Integer,
                                         ByRef totalColumns As Integer, ByRef includedColumns() As Integer,
                                         ByRef insertFields As String, ByRef includedTypes() As String) As Integer

        Dim totCols As Integer

        Dim bookCode As Integer
        ' Debemos manejar totales de valores de tipo 'delta r' and 'delta C' de acuerdo a 
        ' las columnas que elija el usuario. Estos no se relacionan con las columnas originales
        ' del archivo de Excel o DBF.

        Dim row As Integer
        Dim col As Integer

        ' Valores iniciales para data entry engine en plantillla
        Dim renglonIni As Integer = 5
        Dim columnaIni As Integer = 5

        Dim renglonIncr As Integer = 20
        Dim columnaIncr As Integer = 240

        Dim tInd As Integer = 0         ' Indice de Seccion de campos
        Dim tabIndex As Integer = 0     ' Tab index a utilizar desde velocidad
        Dim batchModulo As Integer = 10 ' Tamaño de lote de renglones a saltar
        Dim letra As String = ""        ' Letra asignada a columnas numericas
        Dim ordenCalculo As Integer = 0 ' Orden de calculo de columnas numericas
        Dim sqlCreateTable As String = ""       ' Instruccion SQL a construir
        Dim ancho As Integer = 112
        Dim sqlType As String = ""

        Dim nombreColumna As String
        Dim tipoColumna As String

        Try
            ' After insert, this object's key becomes the suffix of the new tables.
            book.CVE_DOC = templateCode
            book.DES_BLOQ = txtBookName.Text.Trim
            book.EXCEL = True

            ' Insertando registros necesarios para la captura de nuevo book
            bookCode = book.insert()

            ' 0 or less means the insert failed, the same test the caller applies.
            If bookCode <= 0 Then
                MessageBox.Show("Ocurrio un error al tratar de importar el archivo (Insercion de Book)", "Aviso")
                Return bookCode
            End If

            ' Solo si se tienen que crear nuevas columnas
            row = renglonIni
            col = columnaIni

            Dim modVal As Integer
            Dim campoCtrlBase As CLS_ControlBase

            ' Loop por grid 2 para insertar campos en encabezado
            For modVal = 1 To DataGrid2.DataSource.count

                ' Procesa renglones a incluir
                If DataGrid2.Item(modVal - 1, 1).ToString.Trim = "Incluir" Then

                    ' Obteniendo tipo de dato y nombre de columna
                    totCols += 1
                    nombreColumna = DataGrid2.Item(modVal - 1, 2).ToString.Trim
                    tipoColumna = DataGrid2.Item(modVal - 1, 3).ToString.Trim
                    campoCtrlBase = New CLS_ControlBase
                    ' TipoCampo is stored in upper case, hence the "NUMERO" comparison below.
                    campoCtrlBase.TipoCampo = tipoColumna.Trim.ToUpper
                    campoCtrlBase.ID_Plantilla = templateCode
                    campoCtrlBase.Descripcion = nombreColumna.Trim.ToLower
                    campoCtrlBase.Location = New System.Drawing.Point(col, row)
                    ' Tab indexes run 0, 4, 8 and so on, one per included field.
                    campoCtrlBase.TabIndex = tabIndex
                    campoCtrlBase.Width = ancho
                    campoCtrlBase.Nombre = nombreColumna

                    ' Asignando letras y ordenes de calculo en caso de ser columnas numericas
                    If campoCtrlBase.TipoCampo.Trim = "NUMERO" Then
                        ' Only numeric fields get a letter and a calculation order. Orders run 0,
                        ' 1, 2 in grid order, and getNextLetter starts from an empty string.
                        letra = CLS_EXCEL_SUPPORT.getNextLetter(letra)
                        campoCtrlBase.Letra = letra
                        campoCtrlBase.OrdenCalculo = ordenCalculo
                        ordenCalculo = ordenCalculo + 1
                    End If

                    ' Insertando nuevo registro
                    campoCtrlBase.Insert()

                    ' Avanzando puntero de tabindex
                    tabIndex += 4

                    ' Moviendo la posicion de la celda
                    If totCols Mod batchModulo = 0 Then ' cambio de renglon y columna
                        row = renglonIni
                        col = col + columnaIncr
                    Else                         ' cambio de renglon en la misma columna
                        row += renglonIncr
                    End If

                    campoCtrlBase = Nothing
                End If
            Next modVal

            ' Tables are named after the new book key, so key 42 gives dbENC42 and dbDET42.
            sqlCreateTable = "CREATE TABLE dbENC" & bookCode & " (" & book.sqlCamposENC

            ' generando listado de campos a incluir
            ' Loop entre grid para Seleccionar unicamente las columnas incluidas
            For modVal = 1 To DataGrid2.DataSource.count
                If DataGrid2.Item(modVal - 1, 1).ToString.Trim = "Incluir" Then

                    ' Creando arreglo de columnas incluidas
                    ReDim Preserve includedColumns(tInd)
                    ReDim Preserve includedTypes(tInd)

                    ' Stores the 0-based grid row, which is also the sheet column index in
                    ' DataGrid1. This loop must pick the same rows as the one above so that fields
                    ' and table columns match.
                    includedColumns(tInd) = modVal - 1

                    ' Agregando columna a expresion de creacion de tabla
                    nombreColumna = DataGrid2.Item(modVal - 1, 2).ToString.Trim
                    tipoColumna = DataGrid2.Item(modVal - 1, 3).ToString.Trim
                    includedTypes(tInd) = tipoColumna

                    ' Clave maps to char(50), Texto to varchar(1000), Fecha to datetime and Numero
                    ' to float; every column is nullable.
                    If tipoColumna = "Clave" Then
                        sqlType = "char(50)"
                    End If
                    If tipoColumna = "Texto" Then
                        sqlType = "varchar(1000)"
                    End If
                    If tipoColumna = "Fecha" Then
                        sqlType = "datetime"
                    End If
                    If tipoColumna = "Numero" Then
                        sqlType = "float"
                    End If

                    sqlCreateTable &= "," & quoteIdentifier(nombreColumna) & " " & sqlType & " null"
                    ' insertFields uses the same quoted names, in the same order, as the CREATE
                    ' TABLE column list.
                    insertFields &= "," & quoteIdentifier(nombreColumna)
                    tInd += 1
                End If

            Next modVal '(columnas originales del archivo)

            ' Cerrando instruccion de creacion de tabla
            sqlCreateTable &= ");"

            ' Estableciendo variables de llamadas
            totalIncludedColumns = tInd
            ' Counts all grid rows, included or not.
            totalColumns = DataGrid2.DataSource.count

            ' Construyendo instruccion SQL para creacion de tabla
            Dim insertTable As String = sqlCreateTable & "CREATE TABLE dbDET" & bookCode & " (" & book.sqlCamposDET & ");"

            ' Ejecutando instruccion SQL
            SqlHelper.ExecuteNonQuery(insertTable, CONFIG.SystemConnectionString)

            ' Both CREATE TABLE statements are sent in one call before returning the key.
            Return bookCode

        Catch ex As Exception
            MessageBox.Show("Error en CreateBookStructure: " & ex.Message)
            ' -1 tells the caller to stop; the message was already shown here.
            Return -1

        End Try

    End Function

    ''' <summary>
    ''' Pone valores de campos de entrada en base de condiciones de pagina 1 (seleccion de modo de
    ''' importacion)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setInputFields()
        ' Clearing existing data only applies when updating an existing book, and the book field
        ' is used only in that mode.
        If Me.rdoNewBook.Checked Then
            chkApplyZap.Enabled = False
        Else
            chkApplyZap.Enabled = True
        End If
        grpAction.Enabled = True
        If Me.rdoNewBook.Checked Then
            Me.lblBook.Enabled = False
            Me.txtBook.Enabled = False
        Else
            Me.lblBook.Enabled = True
            Me.txtBook.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Despliega la ayuda de books y asigna el book seleccionado
    ''' </summary>
    Private Sub BookHelp()

        ' Ayuda de Books

        Try
            Me.Cursor = Cursors.WaitCursor

            ' The help list returns a row with DES_BLOQ, CVE_BLOQ and ID_DOC; Nothing means the
            ' user closed it without choosing.
            Dim row As DataRow = Funciones.ayudaF4x_(CLS_EXCEL_IMPORT_LIST.getAllBookList(), Me.txtBook.Text, "Ayuda de Books",
                                                     "des_bloq", "Descripcion",
                                                     "cve_bloq", "Clave",
                                                     "", "",
                                                     "", "")

            If Not row Is Nothing Then
                ' Text has to be assigned before Tag. txtBook_TextChanged clears Tag, so the
                ' reverse order would leave the key empty and performStep1 would reject the book.
                Me.txtBook.Text = row("DES_BLOQ").ToString.Trim
                Me.txtBook.Tag = row("CVE_BLOQ").ToString.Trim
                ' templateCode_ feeds the CLS_EXCEL_IMPORT_CNF constructor in performStep1.
                templateCode_ = CInt(row("ID_DOC").ToString.Trim)
            End If

        Catch ex As Exception
            MessageBox.Show("Error al obtener la lista de Books: " & ex.Message, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Funcion de ayuda generada a partir de pedido mas o menos encriptado
    ''' </summary>
    ''' <param name="Ctrl"></param>
    ''' <param name="EsF4"></param>
    ''' <remarks></remarks>
    Private Sub DespliegaAyudaF4(ByVal Ctrl As Object, ByVal EsF4 As Boolean)
        Try

            ' Despliega Formas de Ayudas
            Dim Acceso As CLS_DATA = New CLS_DATA(CONFIG.SystemConnectionString)
            Dim dstemporal As New DataSet("dstemporal")
            Dim row As DataRow = Nothing
            Dim CampoCve As String = ""
            Dim CampoDes As String = ""
            Dim Campo3 As String = ""
            Dim CampoCveDes As String = ""
            Dim CampoDes2 As String = ""
            Dim CampoDes3 As String = ""
            Dim CampoDes4 As String = ""
            Dim CampoSQL As Char()
            Dim SQLTemp As String = ""

            ' obtiene informaccion del grid (La tabla la toma del tab, por lo que es el "TAB" que va en curso.
            ' en la forma para la cual se cargar el grid

            Acceso.SetDataAdapter_("SELECT DESCRIP, TABNOM, CAMPO1, CAMPO2, CAMPO3, HEADER1, HEADER2, HEADER3, " &
                                    "SERVIDOR, BASEDATOS, USUARIO, PASSWORD, TIPOBD FROM dbTAB_EST WHERE TAB_ID = " & Ctrl.tag)

            ' Obtiene informacion de la ayuda
            dstemporal.Clear()
            ' Ctrl.tag is the TAB_ID of the dbTAB_EST row that describes this help list.
            Acceso.DataAdapter.Fill(dstemporal, "TabEst")
            If dstemporal.Tables("TabEst").Rows.Count > 0 Then

                ' Obtiene Campo de  busqueda
                If Not dstemporal.Tables("TabEst").Rows(0)("CAMPO1").Equals(DBNull.Value) Then
                    If dstemporal.Tables("TabEst").Rows(0)("CAMPO1").Trim <> "" Then
                        CampoCve = dstemporal.Tables("TabEst").Rows(0)("CAMPO1").Trim
                        CampoCveDes = CampoCve & ", "
                    End If
                End If
                If Not dstemporal.Tables("TabEst").Rows(0)("CAMPO2").Equals(DBNull.Value) Then
                    If dstemporal.Tables("TabEst").Rows(0)("CAMPO2").Trim <> "" Then
                        CampoDes = dstemporal.Tables("TabEst").Rows(0)("CAMPO2").Trim
                        CampoCveDes &= CampoDes & ", "
                    End If
                End If
                If Not dstemporal.Tables("TabEst").Rows(0)("CAMPO3").Equals(DBNull.Value) Then
                    If dstemporal.Tables("TabEst").Rows(0)("CAMPO3").Trim <> "" Then
                        Campo3 = dstemporal.Tables("TabEst").Rows(0)("CAMPO3").Trim
                        CampoCveDes &= Campo3 & ", "
                    End If
                End If
                If Not dstemporal.Tables("TabEst").Rows(0)("HEADER1").Equals(DBNull.Value) Then
                    If dstemporal.Tables("TabEst").Rows(0)("HEADER1").Trim <> "" Then
                        CampoDes2 = dstemporal.Tables("TabEst").Rows(0)("HEADER1").Trim
                    End If
                End If
                If Not dstemporal.Tables("TabEst").Rows(0)("HEADER2").Equals(DBNull.Value) Then
                    If dstemporal.Tables("TabEst").Rows(0)("HEADER2").Trim <> "" Then
                        CampoDes3 = dstemporal.Tables("TabEst").Rows(0)("HEADER2").Trim
                    End If
                End If
                If Not dstemporal.Tables("TabEst").Rows(0)("HEADER3").Equals(DBNull.Value) Then
                    If dstemporal.Tables("TabEst").Rows(0)("HEADER3").Trim <> "" Then
                        CampoDes4 = dstemporal.Tables("TabEst").Rows(0)("HEADER3").Trim
                    End If
                End If
                ' Obtine el tamaño del arreglo para el ciclo
                CampoSQL = CampoCveDes.ToCharArray(0, CampoCveDes.Length - 2)
                ' Obtine el valor la consulta que se utilizara SQL
                If SQLTemp = "" And (dstemporal.Tables("TabEst").Rows(0)("SERVIDOR").Equals(DBNull.Value) OrElse dstemporal.Tables("TabEst").Rows(0)("SERVIDOR").Trim = "") Then
                    ' The NUM_DOC > 0 filter applies only when SERVIDOR is empty.
                    SQLTemp = " WHERE NUM_DOC > 0"
                End If
                ' CampoCveDes ends with ", ", and the character array drops those two characters,
                ' so "CVE, DES, " becomes "CVE, DES". If CAMPO1 to CAMPO3 are all empty, the
                ' length passed is negative and the Catch below reports the error.
                Acceso.DataAdapter.SelectCommand.CommandText = "SELECT NUM_DOC," & New String(CampoSQL) & " FROM " & EncOwnerDatos_(dstemporal.Tables("TabEst").Rows(0)("TABNOM").Trim) & SQLTemp
                Acceso.DataAdapter.Fill(dstemporal, "TabAyudaF4")

                If Campo3 <> "" Then
                    ' EsF4 puts the key column first; otherwise the description column leads.
                    If EsF4 Then
                        row = Funciones.ayudaF4x_(dstemporal.Tables("TabAyudaF4"), Ctrl.Text, dstemporal.Tables("TabEst").Rows(0)("DESCRIP").Trim, CampoCve, CampoDes2, CampoDes, CampoDes3, Campo3, CampoDes4, "", "")
                    Else
                        row = Funciones.ayudaF4x_(dstemporal.Tables("TabAyudaF4"), Ctrl.Text, dstemporal.Tables("TabEst").Rows(0)("DESCRIP").Trim, CampoDes, CampoDes3, Campo3, CampoDes4, CampoCve, CampoDes2, "", "")
                    End If
                ElseIf CampoDes <> "" Then
                    If EsF4 Then
                        row = Funciones.ayudaF4x_(dstemporal.Tables("TabAyudaF4"), Ctrl.Text, dstemporal.Tables("TabEst").Rows(0)("DESCRIP").Trim, CampoCve, CampoDes2, CampoDes, CampoDes3, "", "", "", "")
                    Else
                        row = Funciones.ayudaF4x_(dstemporal.Tables("TabAyudaF4"), Ctrl.Text, dstemporal.Tables("TabEst").Rows(0)("DESCRIP").Trim, CampoDes, CampoDes3, CampoCve, CampoDes2, "", "", "", "")
                    End If
                ElseIf CampoCve <> "" Then
                    row = Funciones.ayudaF4x_(dstemporal.Tables("TabAyudaF4"), Ctrl.Text, dstemporal.Tables("TabEst").Rows(0)("DESCRIP").Trim, CampoCve, CampoDes2, "", "", "", "", "", "")
                End If

            End If

            ' String and DateTime keys are assigned as trimmed text; other types are assigned as
            ' they are.
            If Not row Is Nothing Then

                ' Obtiene el tipo de Variable
                Dim specialType As System.Type = row(CampoCve).GetType

                ' Revisa si el tipo es una cadena de texto
                If specialType.Equals(System.Type.GetType("System.String")) Or specialType.Equals(System.Type.GetType("System.DateTime")) Then

                    ' Presenta la cadena
                    Ctrl.text = row(CampoCve).Trim

                    ' Obtine el Numero de Documento
                    Dim numdoc As String = row("NUM_DOC")

                    ' Obtine el Tag del Control
                    Dim tagctrl As String = Ctrl.tag

                Else
                    ' Presenta cualquier otro tipo existente
                    Ctrl.Text = row(CampoCve)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Error en la función DespliegaAyudaF4(): " & ex.Message & " : " & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try


    End Sub

    ''' <summary>
    ''' Obtiene el nombre de la tabla calificado con su propietario
    ''' </summary>
    ''' <remarks></remarks>
    Private Function EncOwnerDatos_(ByVal tabEst As String) As String
        Dim Acceso As CLS_DATA = New CLS_DATA(CONFIG.SystemConnectionString)
        Dim dsOwner As DataSet = New DataSet("DSOwner")
        Dim SQLEnc As String = ""
        Dim ownerTable As String = ""

        Dim IEOwner As IEnumerator
        ' The table name is quoted with single quotes doubled. If several owners match, the last
        ' row wins; if none match, the result is empty. Owner dbo and table TAB give "dbo.TAB".
        SQLEnc = "SELECT U.NAME FROM SYSUSERS U, SYSOBJECTS O WHERE O.NAME='" & Replace(tabEst, "'", "''") & "'"
        SQLEnc &= " AND U.UID=O.UID"
        Acceso.SetDataAdapter_(SQLEnc)
        ' Fill the DataSet
        Acceso.DataAdapter.Fill(dsOwner, "Owner")
        IEOwner = dsOwner.Tables("Owner").Rows.GetEnumerator

        Do While IEOwner.MoveNext
            ownerTable = CType(IEOwner.Current, DataRow)(0) & "." & tabEst
        Loop

        Return ownerTable
    End Function

    ''' <summary>
    ''' Valida encabezado de plantilla requerido para Book
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function validateBookName() As Boolean

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Validando nombre de book
            If txtBookName.Text.Trim.Length = 0 Then
                Throw New Exception("Favor de especificar el nombre del book")
            End If

            ' Validando que no exista el bloque de captura en caso
            ' nuevo:
            If Me.rdoNewBook.Checked Then
                Dim bookCode As Integer = CLS_BLOQUE.getBookIdFromName(txtBookName.Text.Trim)
                ' Any key of 0 or more is treated as an existing book. The check runs only when
                ' creating a new book.
                If bookCode >= 0 Then
                    Throw New Exception("Ya existe un book con ese mismo nombre. Favor de revisar")
                End If
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Function

    Private Sub Paso1WizardPage_PageValidating(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso1WizardPage.PageValidating

        Try
            ' Only forward moves are validated. An exception sets e.Valid to False and keeps the
            ' wizard on this page with the message.
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                Me.performStep1()
            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub Paso2WizardPage_PageValidating(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso2WizardPage.PageValidating

        Try
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                ' Lee Hoja de trabajo
                If Me.readWorkSheet(ds) Then
                    DataGrid2.Focus()
                End If
            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub Paso3WizardPage_PageValidating(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso3WizardPage.PageValidating

        Try
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                ' validateGrid either returns True or throws.
                If validateGrid() Then
                    If useConfObject Then
                        txtBookName.Text = ConfObject.BookName
                        txtBookName.Enabled = False
                        lblBookName.Enabled = False
                    Else
                        lblBookName.Enabled = True
                        txtBookName.Enabled = True
                    End If

                End If
            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


    End Sub

    Private Sub Paso4WizardPage_PageValidating(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles Paso4WizardPage.PageValidating

        Try
            Me.Cursor = Cursors.WaitCursor
            If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
                ' A failed name check or a failed import (generateBook throws) keeps the wizard
                ' on this page.
                If validateBookName() Then
                    ' Correr transacciones
                    Me.generateBook()
                End If
            End If

        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
End Class
End Namespace
