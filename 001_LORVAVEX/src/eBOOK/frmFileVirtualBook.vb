' Runs a three-step wizard that turns an Excel .xls or DBF file into a new virtual book. In step
' 1, performStep1 checks the book name and the file, then loadWorkSheets fills the shared DataSet
' ds and lists its sheets. In step 2, readWorkSheet shows the chosen sheet in DataGrid1 and builds
' a five-column definition table in DataGrid2, which the key and menu handlers edit. In step 3,
' validateGrid checks those definitions and sets keyColNames; generateVirtualBook then inserts a
' template and a book, calls CreateBookStructure for the tables, calls saveConfObject and writes
' one transfer row per key column. The steps must run in this order, because each one reads state
' that the step before it leaves in ds, DataGrid2, TextBoxColumn and keyColNames.
Imports System.IO
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports DevExpress.XtraWizard
Imports DevExpress.XtraEditors.DXErrorProvider


Namespace eBOOK
Public Class frmFileVirtualBook
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Filled through the ByRef parameter of loadWorkSheets: one table per workbook sheet, or a
    ''' single table for a DBF. readWorkSheet picks a table by lstSheet's selected index, so table
    ''' order must match list order.
    ''' </summary>
    Dim ds As DataSet
    Dim selectable() As Integer
    ''' <summary>
    ''' Column styles of DataGrid2, rebuilt on each readWorkSheet call. The menu click handlers use
    ''' this array to reach the edit TextBox of the current column.
    ''' </summary>
    Dim TextBoxColumn() As DataGridTextBoxColumn
    ''' <summary>
    ''' Starts True so the SpreadsheetGear load check in the Activated handler runs on the first
    ''' activation only.
    ''' </summary>
    Dim inicio As Boolean = True
    ''' <summary>
    ''' Saved column configuration. readWorkSheet overlays it on the default column definitions when
    ''' useConfObject is True, and saveConfObject fills and persists it after the book is created.
    ''' </summary>
    Dim ConfObject As New MINETRA.CoreFoundation.eBook.CLS_FILE_VIRTUAL_CNF
    ''' <summary>
    ''' performStep1 sets this to False before loading sheets. After that, readWorkSheet ignores
    ''' ConfObject and GroupBox8 is enabled.
    ''' </summary>
    Dim useConfObject As Boolean = True
    Dim filesArray As String()
    Dim rawDataTable As New DataTable
    ''' <summary>
    ''' Set by validateGrid from a comma-terminated list, so the last element is an empty string.
    ''' generateVirtualBook skips blank entries.
    ''' </summary>
    Dim keyColNames As String()
    ''' <summary>
    ''' Name of the one pseudo-sheet listed for DBF files. A DBF therefore always yields exactly one
    ''' list entry and one table.
    ''' </summary>
    Const DbfSheetName As String = "Default"
    ''' <summary>
    ''' With 0, validateGrid selects every row of DataGrid1 and the DataGrid1 hint stays blank. With
    ''' 1, a user's row selection is kept and the hint is shown.
    ''' </summary>
    Dim allowRowSelection As Integer = 0
    ''' <summary>
    ''' Space-bar cycle for the Tipo column: Texto, Clave, Fecha, Numero, then back to Texto. The
    ''' value is read from DataGrid2's current cell, and any other text yields "???".
    ''' </summary>
    Private Function getNextTypeValue(ByVal cell As System.Windows.Forms.DataGridCell) As String
        Dim ret, currentValue As String
        currentValue = DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber).ToString
        If currentValue = "Texto" Then
            ret = "Clave"
        ElseIf currentValue = "Clave" Then
            ret = "Fecha"
        ElseIf currentValue = "Numero" Then
            ret = "Texto"
        ElseIf currentValue = "Fecha" Then
            ret = "Numero"
        Else
            ret = "???"
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Toggles the Incluir column between "Incluir" and "No Incluir". Any other current value
    ''' yields an empty string.
    ''' </summary>
    Private Function getNextIncValue(ByVal cell As System.Windows.Forms.DataGridCell) As String
        Dim ret, currentValue As String
        currentValue = DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber).ToString
        If currentValue = "Incluir" Then
            ret = "No Incluir"
        ElseIf currentValue = "No Incluir" Then
            ret = "Incluir"
        Else
            ret = ""
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Toggles the Es Llave column between "SI" and "NO". Any other current value yields an empty
    ''' string.
    ''' </summary>
    Private Function getNextKeyValue(ByVal cell As System.Windows.Forms.DataGridCell) As String
        Dim ret, currentValue As String
        currentValue = Me.DataGrid2.Item(Me.DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber).ToString
        If currentValue = "SI" Then
            ret = "NO"
        ElseIf currentValue = "NO" Then
            ret = "SI"
        Else
            ret = ""
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Fills dataSet and lstSheet from fileName, choosing the branch by extension in a
    ''' case-insensitive test. Any extension other than .XLS goes down the DBF path. The selected
    ''' sheet is the one matching ConfObject.WorkSheetName when configuration is in use and that
    ''' name is found; otherwise it is the first entry. Any failure is rethrown with a Spanish
    ''' prefix, and the Finally block restores the cursor.
    ''' </summary>
    Private Sub loadWorkSheets(ByRef dataSet As System.Data.DataSet, ByVal fileName As String)
        Dim count, i, itemIndex As Integer
        Dim sheets As ISheets
        Dim workBook As SpreadsheetGear.IWorkbook
        Dim sheetConfigured As Boolean = False
        ' Cleared first so that loading another file replaces the list instead of appending to it.
        Me.lstSheet.Items.Clear()
        Try
            Me.Cursor = Cursors.WaitCursor
            If UCase(Path.GetExtension(fileName)) = ".XLS" Then
                workBook = Factory.GetWorkbook(fileName)
                sheets = workBook.Sheets
                ' FormattedText gives each cell's displayed text. NoColumnHeaders keeps the first
                ' sheet row as data, and NoColumnTypes leaves every column untyped.
                dataSet = workBook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.FormattedText Or SpreadsheetGear.Data.GetDataFlags.NoColumnHeaders Or SpreadsheetGear.Data.GetDataFlags.NoColumnTypes)
                count = sheets.Count
                ReDim selectable(count)
                i = 1
                Do While i <= count
                    ' Names are trimmed, so a sheet named "Datos " still matches a saved
                    ' WorkSheetName of "Datos".
                    Dim sheetName As String = sheets(i - 1).Name.Trim
                    itemIndex = Me.lstSheet.Items.Add(sheetName)
                    If useConfObject Then
                        If sheetName = ConfObject.WorkSheetName Then
                            lstSheet.SelectedIndex = itemIndex
                            sheetConfigured = True
                        End If
                    End If
                    i = i + 1
                Loop
            Else
                ' count is set to 1 so the later fallback can select index 0 for the single DBF
                ' entry.
                count = 1
                itemIndex = Me.lstSheet.Items.Add(DbfSheetName)
                If useConfObject Then
                    If DbfSheetName = ConfObject.WorkSheetName Then
                        lstSheet.SelectedIndex = itemIndex
                        sheetConfigured = True
                    End If
                End If
                'Cargar dataset
                dataSet = New System.Data.DataSet
                ' For C:\data\ventas.dbf, QueryDBF receives table name "ventas" and directory
                ' "C:\data".
                Dim tableName As String = Path.GetFileNameWithoutExtension(fileName)
                Dim directoryName As String = Path.GetDirectoryName(fileName)
                Dim dt As DataTable
                dt = MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.QueryDBF(tableName, directoryName)
                dataSet.Tables.Add(dt)
            End If
            ' Both branches select the first entry: one when configuration is off, the other when
            ' the configured sheet was not found. A configured match found in the loop stays
            ' selected.
            If count > 0 Then
                If Not useConfObject Then
                    lstSheet.SelectedIndex = 0
                ElseIf Not sheetConfigured Then
                    lstSheet.SelectedIndex = 0
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Throw New Exception("No es posible obtener la lista de Hojas de Trabajo. Error: " + ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Shows the sheet picked in lstSheet and builds the column definition table "ColType" for
    ''' DataGrid2. Its columns, in order, are Columna, Incluir, Nombre Campo, Tipo and Es Llave.
    ''' validateGrid, saveConfObject and CreateBookStructure read those columns by position (1, 2,
    ''' 3, 4 and 0), so the order must not change. With no selection the index is -1, the lookup
    ''' fails, and the error is rethrown with a prefix.
    ''' </summary>
    Private Function readWorkSheet(ByRef ds As DataSet) As Boolean
        Dim workSheetIndex As Integer
        Dim ct As New DataTable
        Dim hdrTb As New DataTable
        Try
            workSheetIndex = Me.lstSheet.SelectedIndex
            Me.Cursor = Cursors.WaitCursor
            ct = ds.Tables(workSheetIndex)

            Dim icol, i As Integer
            ' Only .XLS columns are renamed, by calling getExcelColumnName with each 1-based
            ' position. DBF columns keep the field names that QueryDBF returned.
            If UCase(Path.GetExtension(txtFileName.Text.Trim())) = ".XLS" Then
                i = 1
                icol = ct.Columns.Count
                Do While i <= icol
                    ct.Columns(i - 1).ColumnName = MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.getExcelColumnName(i)
                    i = i + 1
                Loop
            End If
            DataGrid1.DataSource = ct.DefaultView

            Dim col As DataColumn

            'Table de Grid 2
            col = New DataColumn("Columna")
            col.DataType = System.Type.GetType("System.String")
            col.ReadOnly = True
            hdrTb.Columns.Add(col)

            col = New DataColumn("Incluir")
            col.DataType = System.Type.GetType("System.String")
            col.ReadOnly = False
            hdrTb.Columns.Add(col)

            col = New DataColumn("Nombre Campo")
            col.DataType = System.Type.GetType("System.String")
            col.ReadOnly = False
            hdrTb.Columns.Add(col)

            col = New DataColumn("Tipo")
            col.DataType = System.Type.GetType("System.String")
            col.ReadOnly = False
            hdrTb.Columns.Add(col)

            col = New DataColumn("Es Llave")
            col.DataType = System.Type.GetType("System.String")
            col.ReadOnly = False
            hdrTb.Columns.Add(col)

            ' This name must equal the table style's MappingName set below, or DataGrid2 ignores
            ' the custom column styles.
            hdrTb.TableName = "ColType"
            i = 1
            icol = ct.Columns.Count
            Dim row As DataRow
            ' One definition row per source column, with defaults: field name equal to the source
            ' column name, type Texto, included, not a key.
            Do While i <= icol
                row = hdrTb.NewRow
                row.Item("Columna") = ct.Columns(i - 1).ColumnName.Trim
                row.Item("Nombre Campo") = ct.Columns(i - 1).ColumnName.Trim
                row.Item("Tipo") = "Texto"
                row.Item("Incluir") = "Incluir"
                row.Item("Es Llave") = "NO"
                hdrTb.Rows.Add(row)
                i = i + 1
            Loop
            ' Overlays saved settings by position. Saved entry k applies to source column k.
            ' Entries beyond the sheet's column count are skipped, and an unknown type code leaves
            ' the default Texto.
            If useConfObject Then
                'Cargar informacion buscando codigos utilizados anteriormente
                Dim columnCode As Integer
                Dim columnTypeCode As String
                columnCode = ConfObject.IncludeColumn.Length
                i = 1
                Do While i <= columnCode
                    If i <= ct.Columns.Count Then
                        row = hdrTb.Rows(i - 1)
                        If ConfObject.IncludeColumn(i - 1) = "I" Then
                            row.Item("Incluir") = "Incluir"
                        Else
                            row.Item("Incluir") = "No Incluir"
                        End If
                        row.Item("Nombre Campo") = ConfObject.ColumnName(i - 1)
                        columnTypeCode = ConfObject.ColumnType(i - 1)
                        If columnTypeCode = "N" Then
                            row.Item("Tipo") = "Numero"
                        ElseIf columnTypeCode = "T" Then
                            row.Item("Tipo") = "Texto"
                        ElseIf columnTypeCode = "C" Then
                            row.Item("Tipo") = "Clave"
                        ElseIf columnTypeCode = "F" Then
                            row.Item("Tipo") = "Fecha"
                        End If
                    End If
                    i = i + 1
                Loop
            End If
            ' Blocking new and deleted rows keeps DataGrid2's row count equal to the source column
            ' count, which the positional overlay and saveConfObject depend on.
            hdrTb.DefaultView.AllowNew = False
            hdrTb.DefaultView.AllowDelete = False

            DataGrid2.AllowSorting = False

            'configuracion inicial del grid
            Dim ts As New DataGridTableStyle
            Dim n As Integer

            ts.GridColumnStyles.Clear()


            ts.MappingName = hdrTb.TableName.Trim
            ts.AllowSorting = False
            DataGrid2.TableStyles.Clear()
            DataGrid2.TableStyles.Add(ts)
            ' GroupBox8 is enabled only when no saved configuration is being applied.
            If useConfObject Then
                GroupBox8.Enabled = False
            Else
                GroupBox8.Enabled = True
            End If

            ts.GridColumnStyles.Clear()


            ' The array has one spare slot. Indexes 0 to 4 must match grid column numbers, because
            ' the menu handlers look up TextBoxColumn by CurrentCell.ColumnNumber.
            ReDim TextBoxColumn(hdrTb.Columns.Count)

            ' Columns 0, 1, 3 and 4 are read-only, so their values change only through the key
            ' handlers and context menus. Only column 2, Nombre Campo, accepts free text, up to 50
            ' characters.
            For n = 0 To hdrTb.Columns.Count - 1

                If n = 0 Then   ' CREO UNA COLUMNA PARA EL CAMPO 1 
                    TextBoxColumn(n) = New DataGridTextBoxColumn
                    TextBoxColumn(n).HeaderText = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).MappingName = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).NullText = ""
                    TextBoxColumn(n).ReadOnly = True
                    TextBoxColumn(n).Width = 70
                    TextBoxColumn(n).TextBox.MaxLength = 4
                    ts.GridColumnStyles.Add(TextBoxColumn(n))
                End If

                If n = 1 Then   ' CREO UNA COLUMNA PARA EL CAMPO 2 
                    TextBoxColumn(n) = New DataGridTextBoxColumn
                    TextBoxColumn(n).HeaderText = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).MappingName = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).NullText = ""
                    TextBoxColumn(n).ReadOnly = True
                    TextBoxColumn(n).Width = 100

                    TextBoxColumn(n).TextBox.MaxLength = 20
                    TextBoxColumn(n).TextBox.ContextMenu = Me.ContextMenu2
                    ts.GridColumnStyles.Add(TextBoxColumn(n))

                    ' New column styles are created on every call, so the handlers attach to fresh
                    ' TextBox instances rather than piling up on old ones.
                    AddHandler TextBoxColumn(n).TextBox.KeyDown, AddressOf IncColumn_Keydown
                    ' The shared Leave handler hides the edit TextBox when focus leaves columns 1,
                    ' 3 and 4.
                    AddHandler TextBoxColumn(n).TextBox.Leave, AddressOf IncColumn_LEAVE
                End If

                If n = 2 Then   ' CREO UNA COLUMNA PARA EL CAMPO 3 
                    TextBoxColumn(n) = New DataGridTextBoxColumn
                    TextBoxColumn(n).HeaderText = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).MappingName = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).NullText = ""
                    TextBoxColumn(n).Width = 200
                    TextBoxColumn(n).TextBox.MaxLength = 50
                    ts.GridColumnStyles.Add(TextBoxColumn(n))
                End If

                If n = 3 Then   ' CREO UNA COLUMNA PARA EL CAMPO 4 
                    TextBoxColumn(n) = New DataGridTextBoxColumn
                    TextBoxColumn(n).HeaderText = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).MappingName = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).NullText = ""
                    TextBoxColumn(n).ReadOnly = True
                    TextBoxColumn(n).Width = 100
                    TextBoxColumn(n).TextBox.MaxLength = 20
                    TextBoxColumn(n).TextBox.ContextMenu = Me.ContextMenu1
                    ts.GridColumnStyles.Add(TextBoxColumn(n))
                    AddHandler TextBoxColumn(n).TextBox.KeyDown, AddressOf typeColumn_Keydown
                    AddHandler TextBoxColumn(n).TextBox.Leave, AddressOf IncColumn_LEAVE
                End If

                If n = 4 Then   ' CREO UNA COLUMNA PARA EL CAMPO 5 
                    TextBoxColumn(n) = New DataGridTextBoxColumn
                    TextBoxColumn(n).HeaderText = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).MappingName = hdrTb.Columns(n).ColumnName
                    TextBoxColumn(n).NullText = ""
                    TextBoxColumn(n).ReadOnly = True
                    TextBoxColumn(n).Width = 80
                    TextBoxColumn(n).TextBox.MaxLength = 5
                    TextBoxColumn(n).TextBox.ContextMenu = Me.ContextMenu1
                    ts.GridColumnStyles.Add(TextBoxColumn(n))
                    AddHandler TextBoxColumn(n).TextBox.KeyDown, AddressOf keyColumn_Keydown
                    AddHandler TextBoxColumn(n).TextBox.Leave, AddressOf IncColumn_LEAVE
                End If

            Next
            DataGrid2.DataSource = hdrTb.DefaultView
            Me.Cursor = Cursors.Default
            Return True
        Catch ex As Exception
            Throw New Exception("No es posible leer la Hoja de Trabajo:" + ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Creates the book in this order: template row, book row, table structure, saved
    ''' configuration, transfer configuration rows. It returns -1 when any step reports failure;
    ''' otherwise it returns CreateBookStructure's result, which is 0 on success. virtualBookId
    ''' receives the new book id as soon as the book insert succeeds.
    ''' </summary>
    Private Function generateVirtualBook(ByRef virtualBookId As Integer) As Integer
        Dim template As New MINETRA.CoreFoundation.eBook.CLS_PLANTILLA
        Dim book As New MINETRA.CoreFoundation.eBook.CLS_BLOQUE, templateId, bookId, totalIncludedColumns, totalColumns As Integer
        Dim transferConstructorString As String = ""
        Dim insertFields As String = ""
        Dim includedColumns() As Integer = Nothing
        Dim includedTypes() As String = Nothing
        Dim ret As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Starts at 0 so the caller sees 0 unless the book insert succeeds.
            virtualBookId = 0
            template.DESC_DOC = txtTemplate.Text.Trim
            ' The template is flagged as common (CommonTemplate = 1) and takes the entered book
            ' name as its description.
            template.CommonTemplate = 1
            templateId = template.insert()
            ' Any result of 0 or less from insert is treated as failure.
            If templateId <= 0 Then
                MessageBox.Show("Ocurrio un error al tratar de crear el Book Virtual (Insercion de Plantilla)", "Aviso")
                Return -1
            End If
            With book
                .DES_BLOQ = txtTemplate.Text.Trim
                .CVE_DOC = templateId
                .BOOKVIRTUAL = 1
                bookId = .insert
                If bookId <= 0 Then
                    MessageBox.Show("No fue posible crear el Book Virtual", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return -1
                End If
                ' CVE_BLOQ is set here because CreateBookStructure reads the book id from
                ' book.CVE_BLOQ to name the tables.
                book.CVE_BLOQ = bookId
                ' The caller opens the book configuration (xEBC100013) for this book.
                virtualBookId = bookId
                ' includedColumns is filled here through a ByRef parameter and then handed to
                ' saveConfObject.
                ret = CreateBookStructure(book, templateId, totalIncludedColumns, totalColumns, includedColumns, insertFields, includedTypes)
                ' saveConfObject reports its own errors and leaves ret unchanged, so a failed save
                ' does not stop the transfer rows below.
                If ret = 0 Then saveConfObject(bookId, templateId, includedColumns)
                If ret = 0 Then
                    'Crear tabla que almacenara la configuracion para transferencia
                    transferConstructorString = ""
                    Dim key As String
                    ' Example: keys "Id" and "Fecha" give keyColNames {"Id","Fecha",""}, so two
                    ' INSERT statements are built and the empty entry is skipped.
                    For Each key In keyColNames
                        If key.Trim.Length > 0 Then
                            ' Single quotes in the key, file path and sheet name are doubled so
                            ' each value stays one SQL string literal. bookId is numeric and is
                            ' concatenated as is.
                            transferConstructorString = transferConstructorString & "INSERT INTO dbCONF_TRANSFVIRTUAL(UCVE_BLOQ, UKEYCOL, UUSE_FILE,UFILE_NAME,UWORK_SHEET) VALUES(" & bookId & ",'" & key.Replace("'", "''") & "',1,'" & txtFileName.Text.Trim.Replace("'", "''") & "','" & lstSheet.Items(lstSheet.SelectedIndex).ToString.Replace("'", "''") & "');" & vbCrLf
                        End If
                    Next
                    Try
                        ' validateGrid requires at least one key column, so this batch has at
                        ' least one statement. A negative result from ExecuteNonQuery counts as
                        ' failure.
                        If LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(transferConstructorString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) < 0 Then
                            MessageBox.Show("Ocurrió un error al crear la tabla de configuración de transferencia, por lo que no es posible continuar. ", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                            Me.Cursor = Cursors.Default
                            Return -1
                        End If
                    Catch ex As Exception
                        ' Answering Yes continues despite the exception, and the success message
                        ' below is still shown.
                        If MessageBox.Show("Error al trata de crear la tabla de configuración de transferencia: " + ex.Message, "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Hand) = Windows.Forms.DialogResult.No Then
                            Me.Cursor = Cursors.Default
                            Return -1
                        End If
                    End Try
                    MessageBox.Show("Book Virtual '" & txtTemplate.Text.Trim & "' creado correctamente." & vbCrLf & "Su clave numerica es: " & bookId, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Return ret
            End With
        Catch ex As Exception
            MessageBox.Show("Error en generateVirtualBook: " + ex.Message)
            Return -1
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Checks DataGrid2 before anything is created. Included names have spaces replaced by
    ''' underscores, which is written back to the grid. Each included name must be non-empty and not
    ''' reserved, at least one column must be included and at least one included column must be a
    ''' key, and included names must be unique ignoring case. Empty names, reserved names and
    ''' missing selections throw, while a duplicate shows a message and returns False. The last step
    ''' fills keyColNames.
    ''' </summary>
    Private Function validateGrid() As Boolean
        Dim i, includedRows As Integer
        includedRows = 0
        Dim colName As String
        Dim stringList As String = ""
        Dim keyStringList As String = ""
        Dim colArray As String()
        Dim keyColumns As Integer = 0
        Dim sel As Boolean
        Try
            Me.Cursor = Cursors.WaitCursor
            ' DataSource is the DefaultView set by readWorkSheet, so count is the number of
            ' definition rows, accessed late-bound.
            For i = 1 To Me.DataGrid2.DataSource.count
                If CStr(Me.DataGrid2.Item(i - 1, 1)) = "Incluir" Then
                    includedRows = includedRows + 1
                    ' The name is trimmed before the space replacement, so a name of only spaces
                    ' becomes empty and is rejected below.
                    colName = DataGrid2.Item(i - 1, 2).ToString.Trim
                    ' Example: "Fecha Venta" becomes "Fecha_Venta". Later steps read this
                    ' underscored name back from the grid.
                    colName = colName.Replace(" ", "_")
                    DataGrid2.Item(i - 1, 2) = colName
                    If colName.Trim.Length = 0 Then
                        DataGrid2.CurrentRowIndex = i - 1
                        Throw New Exception("Los nombres de las columnas no pueden estar vacios")
                    End If
                    If ModFunciones.isReservedName(colName.Trim) Then
                        DataGrid2.CurrentRowIndex = i - 1
                        Throw New Exception("El nombre de la columna '" + colName.Trim + "' es reservado. Por favor cambielo")
                    End If
                    stringList = stringList + colName.Trim + ","
                    ' A key mark counts only on an included row; "SI" on an excluded row is
                    ' ignored.
                    If Me.DataGrid2.Item(i - 1, 4).ToString.Trim = "SI" Then
                        keyColumns = keyColumns + 1
                        keyStringList = keyStringList & colName.Trim & ","
                    End If
                End If
            Next
            If includedRows < 1 Then
                Throw New Exception("Debe incluir por lo menos una columna")
            End If
            If keyColumns < 1 Then
                Throw New Exception("Debe incluir por lo menos una columna llave")
            End If
            ' The list ends with a comma, so three names split into four elements, the last one
            ' empty.
            colArray = stringList.Split(",")
            keyColNames = keyStringList.Split(",")
            ' With three names the array length is 4, so i runs from 1 to 3 and z from i+1 to 3.
            ' This compares elements 0-1, 0-2 and 1-2, which is every pair of real names, and
            ' leaves out the empty last element.
            For i = 1 To colArray.Length - 1
                For z As Integer = i + 1 To colArray.Length - 1
                    If colArray(i - 1).ToUpper = colArray(z - 1).ToUpper Then
                        DataGrid2.CurrentRowIndex = i - 1
                        MessageBox.Show("El nombre de la columna '" + colArray(i - 1) + "' esta repetido. Por favor cambielo", "Aviso")
                        Return False
                    End If
                Next
            Next
            sel = False
            For i = 1 To Me.DataGrid1.DataSource.count
                If DataGrid1.IsSelected(i - 1) Then
                    sel = True
                    Exit For
                End If
            Next
            ' When no DataGrid1 row is selected, or row selection is not allowed, every row is
            ' selected.
            If Not sel Or allowRowSelection = 0 Then
                For i = 1 To Me.DataGrid1.DataSource.count
                    DataGrid1.Select(i - 1)
                Next
            End If
            Return True
        Catch ex As Exception
            ' The exception reaches the wizard handler, which shows its message and keeps the page
            ' from advancing.
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Copies DataGrid2's definitions into ConfObject and saves them. There is one array entry per
    ''' definition row, included or not, so positions line up with readWorkSheet's overlay. Errors
    ''' are shown with their stack trace and are not rethrown.
    ''' </summary>
    Private Sub saveConfObject(ByVal bookCode As Integer, ByVal templateCode As Integer, ByVal includedColumns() As Integer)
        Dim tcInclude(), tcTipos(), tcLlaves(), tcNombres(), tcDefault() As String
        Dim i As Integer
        Dim str As String
        Try
            'CREAR UN ARRAY PARA EL TAMAÑO DE LOS CAMPOS
            ReDim tcInclude(Me.DataGrid2.DataSource.Count - 1)
            ReDim tcNombres(Me.DataGrid2.DataSource.Count - 1)
            ReDim tcTipos(Me.DataGrid2.DataSource.Count - 1)
            ReDim tcDefault(Me.DataGrid2.DataSource.Count - 1)
            ReDim tcLlaves(Me.DataGrid2.DataSource.Count - 1)
            ConfObject.BookName = txtTemplate.Text.Trim
            ConfObject.bookCode = bookCode
            ConfObject.templateCode = templateCode
            ConfObject.lastFileImported = Me.txtFileName.Text.Trim
            ConfObject.lastImportDate = Now()
            ConfObject.WorkSheetName = lstSheet.Items(lstSheet.SelectedIndex).ToString
            ' ColumnCode holds the grid row indexes of the included columns, as built by
            ' CreateBookStructure.
            ConfObject.ColumnCode = includedColumns
            For i = 1 To Me.DataGrid2.DataSource.Count
                If DataGrid2.Item(i - 1, 1).ToString = "Incluir" Then
                    tcInclude(i - 1) = "I"
                Else
                    tcInclude(i - 1) = "N"
                End If

                tcNombres(i - 1) = DataGrid2.Item(i - 1, 2).ToString.Trim
                str = DataGrid2.Item(i - 1, 3).ToString
                ' Tipo text is stored as a one-letter code. "Clave" gives C, "Numero" gives N,
                ' "Texto" gives T, and anything else, including "Fecha", gives F.
                If str = "Clave" Then
                    tcTipos(i - 1) = "C"
                ElseIf str = "Numero" Then
                    tcTipos(i - 1) = "N"
                ElseIf str = "Texto" Then
                    tcTipos(i - 1) = "T"
                Else
                    tcTipos(i - 1) = "F"
                End If
                ' The key flag is stored as the grid text, "SI" or "NO", not as a code.
                tcLlaves(i - 1) = DataGrid2.Item(i - 1, 4).ToString
                ' OriginalName keeps column 0, the source column name such as the one
                ' getExcelColumnName produced.
                tcDefault(i - 1) = DataGrid2.Item(i - 1, 0).ToString.Trim
            Next
            'Informacion de Columnas para sql
            ConfObject.ColumnName = tcNombres
            ConfObject.ColumnType = tcTipos
            ConfObject.IncludeColumn = tcInclude
            ConfObject.KeyColumn = tcLlaves
            ConfObject.OriginalName = tcDefault
            ConfObject.saveConf()
        Catch ex As Exception
            MessageBox.Show("Error en SaveConfObject: " & ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Picks a batch length from a count. Examples: 50 gives 2, 500 gives 100, 5000 gives 500.
    ''' </summary>
    Private Function getBatchLength(ByVal count As Integer) As Integer
        If count < 100 Then
            Return 2
        ElseIf count < 1000 Then
            Return 100
        Else
            Return 500
        End If
    End Function

    ''' <summary>
    ''' Step 1 checks, in order: the book name is not blank and not already used, the file path is
    ''' not blank, the file exists, ValidaArchivoExista accepts it, and the format is Excel or DBF.
    ''' Only then are the sheets loaded. Each failure throws a message for the wizard handler,
    ''' except the ValidaArchivoExista case, which focuses the path box and returns.
    ''' </summary>
    Private Sub performStep1()
        Dim filesize As Long
        Try
            If Me.txtTemplate.Text.Trim.Length = 0 Then
                Throw New Exception("Por favor especifique el nombre del Book Virtual a crear")
            End If
            Dim oBlock As New MINETRA.CoreFoundation.eBook.CLS_BLOQUE
            Dim objbook As New CLS_Book
            ' A name is rejected when either check finds it: a book or a template with that name
            ' exists (the wizard makes both).
            If objbook.ChkifBookExists(Me.txtTemplate.Text.Trim) OrElse oBlock.GetPlantillabyNombre(Me.txtTemplate.Text.Trim) > 0 Then
                Throw New Exception("El nombre del Book ya esta siendo usado, favor de elegir otro nombre.")
            End If
            If Me.txtFileName.Text.Trim.Length = 0 Then
                Throw New Exception("Por favor especifique el nombre del archivo a utilizar")
            End If
            If Not File.Exists(Me.txtFileName.Text.Trim) Then
                Throw New Exception("El archivo '" & Me.txtFileName.Text.Trim & "' no existe. Favor de verificar.")
            End If
            If Not MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.ValidaArchivoExista(txtFileName, filesize) Then
                txtFileName.Focus()
                Exit Sub
            End If
            If Not MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(Me.txtFileName.Text.Trim) Then
                Throw New Exception("El archivo especificado no tiene un formato valido")
            End If
            ' Turning configuration off also makes readWorkSheet use the default definitions and
            ' enable GroupBox8.
            useConfObject = False
            Me.loadWorkSheets(ds, Me.txtFileName.Text.Trim) 'Como no se esta usando Confobject aqui, la primer hoja siempre se toma en cuenta
            Me.lstSheet.Focus()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Opens the xEBC140012 help dialog for one of the txtHelp boxes, which is passed late-bound as
    ''' sender. The box's Tag preselects the current entry, and confirming with OK writes the chosen
    ''' Id to Tag and its Description to Text. Using disposes the dialog.
    ''' </summary>
    Private Sub configureHelp(ByVal sender As Object)
        Try
            Using frmHelp As New xEBC140012
                With frmHelp
                    If sender.Tag IsNot Nothing Then .CurrentHelp = sender.Tag
                    If .ShowDialog() = Windows.Forms.DialogResult.OK _
                    AndAlso .SelectedHelp IsNot Nothing Then

                        sender.Tag = .SelectedHelp.Id
                        sender.Text = .SelectedHelp.Description

                    End If
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("configureHelp: {0}", ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Shows a lookup over getAllCommonTemplatesList, starting from the current text. A returned
    ''' row supplies the description for the text and the ID_DOC for the Tag.
    ''' </summary>
    Private Sub TemplateHelp()

        Dim dtCommonTemplates As New DataTable
        Dim dr As DataRow

        Try
            Me.Cursor = Cursors.WaitCursor

            dr = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(MINETRA.CoreFoundation.eBook.CLS_EXCEL_IMPORT_LIST.getAllCommonTemplatesList,
                                                      txtSourceCommon.Text, "Ayuda de Plantillas", "desc_doc", "Descripcion", "", "", "", "", "", "")
            If Not dr Is Nothing Then
                txtSourceCommon.Text = dr.Item("DESC_DOC").ToString.Trim()
                ' Tag must be set after Text, because setting Text raises TextChanged, which
                ' clears Tag.
                txtSourceCommon.Tag = dr.Item("ID_DOC").ToString.Trim()
            End If

        Catch ex As Exception
            MessageBox.Show("Error en funcion TemplateHelp: " + ex.Message, "Aviso")
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Builds a single SQL batch and runs it in one call. The batch creates table dbENCV&lt;id&gt;
    ''' with book.sqlCamposENC plus one nullable column per included row, creates dbDETV&lt;id&gt;
    ''' with book.sqlCamposDET, sets FOL_ACT to 1 for the book and adds a dbMAESTRA row linking the
    ''' book, the template and both table names. It returns 0, or -1 after showing the error.
    ''' </summary>
    Private Function CreateBookStructure(ByRef book As MINETRA.CoreFoundation.eBook.CLS_BLOQUE, ByVal templateCode As Integer,
                                         ByRef totalIncludedColumns As Integer, ByRef totalColumns As Integer,
                                         ByRef includedColumns() As Integer, ByRef insertFields As String,
                                         ByRef includedTypes() As String) As Integer
        Dim constructorString As String
        Dim i, j As Integer
        Dim fieldType As String = ""
        Try
            Dim bookId As Integer = book.CVE_BLOQ
            'Crear estructura de eBook
            constructorString = "CREATE TABLE dbENCV" & bookId & " (" & book.sqlCamposENC
            'COLUMNAS
            For i = 1 To DataGrid2.DataSource.count
                If Me.DataGrid2.Item(i - 1, 1).ToString.Trim = "Incluir" Then
                    ' The arrays grow by one per included row and j counts them. Example: rows
                    ' marked Incluir, No Incluir, Incluir give includedColumns {0,2} and j = 2.
                    ReDim Preserve includedColumns(j)
                    ReDim Preserve includedTypes(j)
                    includedColumns(j) = i - 1

                    Dim columnName As String = DataGrid2.Item(i - 1, 2).ToString.Trim
                    Dim columnDataType As String = DataGrid2.Item(i - 1, 3).ToString.Trim
                    includedTypes(j) = columnDataType
                    ' Tipo maps to SQL types as follows: Clave is char(50), Texto is
                    ' varchar(1000), Fecha is datetime and Numero is float.
                    If columnDataType = "Clave" Then
                        fieldType = "char(50)"
                    End If
                    If columnDataType = "Texto" Then
                        fieldType = "varchar(1000)"
                    End If
                    If columnDataType = "Fecha" Then
                        fieldType = "datetime"
                    End If
                    If columnDataType = "Numero" Then
                        fieldType = "float"
                    End If
                    ' The name is bracket-quoted with any ] doubled. Example: "A]B" is written as
                    ' [A]]B].
                    constructorString = constructorString & ",[" & columnName.Replace("]", "]]") & "] " & fieldType & " null"
                    ' Each included name is added with a leading comma, so a single column "Id"
                    ' gives ",Id".
                    insertFields = insertFields + "," + columnName
                    j = j + 1
                End If
            Next
            constructorString = constructorString + ");"
            totalIncludedColumns = j 'Columnas incluidas
            ' Counts every definition row, included or not.
            totalColumns = DataGrid2.DataSource.count  'Total de columnas dadas de alta
            constructorString = constructorString & "CREATE TABLE dbDETV" & bookId & " (" & book.sqlCamposDET & ");"

            'Actualizar los folios
            constructorString = constructorString & "UPDATE dbCONF_BLOQ set FOL_ACT=1 Where cve_bloq=" & bookId & ";"

            'Llenar tabla maestra 
            constructorString = constructorString & "insert into dbMAESTRA (cve_bloq,id_doc,tab_enc,tab_det) values (" & bookId & "," & templateCode & ",'dbENCV" & bookId & "','dbDETV" & bookId & "');"

            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(constructorString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            Return 0
        Catch ex As Exception
            MessageBox.Show("Error en CreateBookStructure: " & ex.Message)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Takes a path from the file dialog. An empty result means the dialog was cancelled. A path of
    ''' up to 50 characters has its format checked and is cleared if the format is invalid. A longer
    ''' path gets a warning instead, and no format check is done.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fileName As String = MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.getFileNameFromUser("", "")
        Dim len As Integer = fileName.Length
        If len = 0 Then
            txtFileName.Focus()
            Exit Sub
        End If
        Me.txtFileName.Text = fileName

        Me.txtFileName.Properties.MaxLength = 50

        If txtFileName.Properties.MaxLength >= len Then
            If Not MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(Me.txtFileName.Text.Trim) Then
                Me.txtFileName.Text = ""
                MessageBox.Show("El archivo especificado no tiene un formato valido")
            End If
        Else
            MessageBox.Show("La ruta del archivo se excedió el número máximo de caracteres perimitidos.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    Private Sub frmFileVirtualBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Me.Name
        txtTemplate.Tag = ""
        ' A book id of 0 or less means the import option is not configured, so the form is closed
        ' right away.
        If MINETRA.CoreFoundation.eBook.CLS_CONFIGIMPORTEXCEL.getBookId <= 0 Then
            MessageBox.Show("El sistema no esta configurado para usar esta opcion", "Aviso")
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The clicked item's caption becomes both the cell value and the edit TextBox text. Captions
    ''' must therefore match the strings compared elsewhere, such as "Clave" or "Incluir".
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click, MenuItem2.Click, MenuItem3.Click, MenuItem4.Click
        DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = sender.Text
        TextBoxColumn(DataGrid2.CurrentCell.ColumnNumber).TextBox.Text = sender.Text
    End Sub
    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem5.Click, MenuItem6.Click
        DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = sender.Text
        TextBoxColumn(DataGrid2.CurrentCell.ColumnNumber).TextBox.Text = sender.Text
    End Sub
    ''' <summary>
    ''' Letter shortcuts set the type: C gives Clave, F gives Fecha, N gives Numero and T gives
    ''' Texto. Space moves to the next value in the cycle. The result is written to the grid cell on
    ''' every key press; other keys write back the current text unchanged.
    ''' </summary>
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
            ' The cycle reads the grid cell, not the TextBox. The two agree because every key
            ' press writes the TextBox back to the cell.
            sender.text = getNextTypeValue(DataGrid2.CurrentCell)
        End If
        DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = sender.Text
    End Sub
    ''' <summary>
    ''' S sets "SI", N sets "NO" and Space toggles. The cell is updated on every key press.
    ''' </summary>
    Private Sub keyColumn_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.S Then
            sender.text = "SI"
        End If
        If e.KeyCode = Keys.N Then
            sender.text = "NO"
        End If
        If e.KeyCode = Keys.Space Then
            sender.text = getNextKeyValue(DataGrid2.CurrentCell)
        End If
        DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = sender.Text
    End Sub
    Private Sub IncColumn_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.I Then
            sender.text = "Incluir"
        End If
        If e.KeyCode = Keys.N Then
            sender.text = "No Incluir"
        End If
        If e.KeyCode = Keys.Space Then
            sender.text = getNextIncValue(DataGrid2.CurrentCell)
        End If
        DataGrid2.Item(DataGrid2.CurrentRowIndex, DataGrid2.CurrentCell.ColumnNumber) = sender.Text
    End Sub

    Private Sub IncColumn_LEAVE(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.hide()
    End Sub

    Private Sub DataGrid2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.GotFocus
        SetProgramMessage("Puede cambiar los valores de la columna 'Incluir' y 'Tipo' con Barra Espaciadora o Boton Derecho del Mouse")
    End Sub

    Private Sub DataGrid1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.GotFocus
        If allowRowSelection = 1 Then
            SetProgramMessage("Puede limitar el rango de renglones seleccionando solamente aquellos que desea incluir en la importacion")
        Else
            SetProgramMessage("")
        End If
    End Sub

    Private Sub DataGrid2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.LostFocus
        SetProgramMessage("")
    End Sub

    Private Sub DataGrid1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.LostFocus
        SetProgramMessage("")
    End Sub

    Private Sub txtFileName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFileName.KeyUp
        If e.KeyCode = Keys.F4 Then
            btnBrowse_Click(sender, e)
        End If
    End Sub

    Private Sub txtFileName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.GotFocus
        SetProgramMessage("Presione boton 'Examinar' o F4 para ayuda en seleccion de archivos")
    End Sub

    Private Sub txtFileName_lostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.LostFocus
        SetProgramMessage("")
    End Sub

    Private Sub btnBrowse_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.GotFocus
        SetProgramMessage("")
    End Sub

    Private Sub btnContinuar1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        SetProgramMessage("")
    End Sub

    Private Sub frmFileVirtualBook_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'Provoca overload de Excel la primera vez (Esto no funciona), causa el que se detenga la primer
        'llamada a la ventana de configuracion de Libros

        If inicio Then
            ' inicio is cleared before the check, so a failed load is not retried on later
            ' activations.
            inicio = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Creating an empty workbook confirms that the SpreadsheetGear library loads. If
                ' it fails, the user is told to install it and the form closes.
                Factory.GetWorkbook()
            Catch ex As Exception
                MessageBox.Show("Para utilizar esta opcion se requiere instalar un archivo DLL." & vbCrLf & "Por favor descarguelo de la pagina de internet de Minetra, en la seccion 'Descargas'", "Aviso")
                Me.Dispose()
            Finally
                Me.Cursor = Cursors.Default
            End Try
            Me.txtFileName.Text = ""
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub frmFileVirtualBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Dispose()
        End If
    End Sub

    Private Sub lstSheet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSheet.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Double-clicking a sheet rebuilds both grids, just like moving forward from step 2.
    ''' </summary>
    Private Sub lstSheet_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSheet.DoubleClick
        If Me.readWorkSheet(ds) Then
            DataGrid2.Focus()
        End If

    End Sub

    Private Sub txtFileName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.DoubleClick
        btnBrowse_Click(sender, e)
    End Sub

    Private Sub txtTemplate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTemplate.GotFocus
        SetProgramMessage("Capture Nombre de Book Virtual a crear")
    End Sub
    Private Sub txtTemplate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTemplate.LostFocus
        SetProgramMessage("")
    End Sub
    ''' <summary>
    ''' Checks that a path is given, that the file exists and that its format is valid, then opens
    ''' it in its external program so the user can edit it before continuing.
    ''' </summary>
    Private Sub btnViewFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnViewFile.Click
        If Me.txtFileName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor especifique el nombre del archivo Excel o DBF a visualizar")
            Me.txtFileName.Focus()
            Exit Sub
        End If
        Dim filesize As Long
        If MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.ValidaArchivoExista(txtFileName, filesize) Then
            If Not MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.isValidExcelOrDbfFile(Me.txtFileName.Text.Trim) Then
                MessageBox.Show("El archivo especificado no tiene un formato valido. Debe ser Excel 97-2003 o DBF")
            Else
                MessageBox.Show("A continuacion se abrira el archivo de Excel o DBF." + vbCrLf + "Si requiere hacer modificaciones no olvide salvarlas y cerrar Excel o el programa que este usando." + vbCrLf + "Al terminar presione el boton 'Continuar'", "Aviso")
                MINETRA.CoreFoundation.eBook.CLS_EXCEL_SUPPORT.showExcelFile(txtFileName.Text.Trim)

            End If
        End If
    End Sub

    ''' <summary>
    ''' The view button is enabled only while the path box holds non-blank text.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        If Me.txtFileName.Text.Trim.Length = 0 Then
            btnViewFile.Enabled = False
        Else
            btnViewFile.Enabled = True
        End If
    End Sub
    Private Sub txtHelpX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHelp5.GotFocus, txtHelp4.GotFocus, txtHelp3.GotFocus, txtHelp2.GotFocus, txtHelp1.GotFocus
        SetProgramMessage("Presione F4 para ayuda")
    End Sub
    Private Sub txtHelpX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHelp5.LostFocus, txtHelp4.LostFocus, txtHelp3.LostFocus, txtHelp2.LostFocus, txtHelp1.LostFocus
        SetProgramMessage("")
    End Sub

    Private Sub txtHelpX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHelp5.KeyDown, txtHelp4.KeyDown, txtHelp3.KeyDown, txtHelp2.KeyDown, txtHelp1.KeyDown
        If e.KeyCode = Keys.F4 Then
            configureHelp(sender)
        End If
    End Sub

    Private Sub txtHelpX_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHelp5.DoubleClick, txtHelp4.DoubleClick, txtHelp3.DoubleClick, txtHelp2.DoubleClick, txtHelp1.DoubleClick
        configureHelp(sender)
    End Sub

    ''' <summary>
    ''' Printable characters are discarded, so these boxes change only through configureHelp;
    ''' control keys still pass through.
    ''' </summary>
    Private Sub txtHelpX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHelp5.KeyPress, txtHelp4.KeyPress, txtHelp3.KeyPress, txtHelp2.KeyPress, txtHelp1.KeyPress
        If Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtSourceCommon_TextChanged(sender As Object, e As EventArgs) Handles txtSourceCommon.TextChanged
        ' Any text change clears the Tag, so the Tag keeps an id only while the text is still the
        ' one TemplateHelp set.
        sender.tag = ""
    End Sub
    Private Sub txtSourceCommon_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSourceCommon.KeyDown
        If e.KeyCode = Keys.F4 Then
            TemplateHelp()
        End If
    End Sub
    Private Sub txtSourceCommon_DoubleClick(sender As Object, e As EventArgs) Handles txtSourceCommon.DoubleClick
        TemplateHelp()
    End Sub
    ''' <summary>
    ''' Both printable characters and Backspace are discarded, so the template is chosen only
    ''' through TemplateHelp.
    ''' </summary>
    Private Sub txtSourceCommon_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSourceCommon.KeyPress
        If Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        ElseIf e.KeyChar = ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtSourceCommon_GotFocus(sender As Object, e As EventArgs) Handles txtSourceCommon.GotFocus
        SetProgramMessage("Presione F4 para obtener ayuda")
    End Sub
    Private Sub txtSourceCommon_LostFocus(sender As Object, e As EventArgs) Handles txtSourceCommon.LostFocus
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Validates step 1 only when moving forward. Any exception is shown and keeps the wizard on
    ''' this page.
    ''' </summary>
    Private Sub Paso1WizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles Paso1WizardPage.PageValidating
        Try
            If e.Direction = Direction.Forward Then
                Me.Cursor = Cursors.Default
                performStep1()
            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Moving forward builds the column grid for the selected sheet. A load error is shown and
    ''' keeps the wizard on this page.
    ''' </summary>
    Private Sub Paso2WizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles Paso2WizardPage.PageValidating
        Try
            If e.Direction = Direction.Forward Then
                If Me.readWorkSheet(ds) Then
                    DataGrid2.Focus()
                End If
            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Moving forward validates the grid and creates the book. On success, the book configuration
    ''' form xEBC100013 opens modally for the new id, and this form is disposed when that dialog
    ''' closes.
    ''' </summary>
    Private Sub Paso3WizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles Paso3WizardPage.PageValidating
        Dim virtualBookId As Integer
        Dim frm As xEBC100013
        Try
            If e.Direction = Direction.Forward Then
                If validateGrid() Then
                    'se genera el virtualBook y si termina satisfactoriamente se indexa y se cierra forma
                    If generateVirtualBook(virtualBookId) >= 0 Then
                        frm = New xEBC100013(virtualBookId)
                        frm.esVirtual = True
                        frm.ShowDialog()
                        frm.Dispose()
                        Me.Dispose()
                    Else
                        ' generateVirtualBook has told the user why.
                        e.Valid = False
                    End If
                Else
                    ' validateGrid has told the user why (a repeated column name).
                    e.Valid = False
                End If
            End If
        Catch ex As Exception
            e.Valid = False
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
End Namespace
