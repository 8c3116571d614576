Imports System.Reflection
Imports System.Text
Imports LORVAVEX.eBOOK
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

''' <summary>
''' The eBOOK processes through their own windows on books made here: update a book
''' from an Excel sheet or from another book, formula recalculation, chart-of-accounts consolidation, the
''' template header pages editor and the common template prompts control. The F4 lookups, the name dialog and
''' the message boxes the windows open are answered by <see cref="Modals"/>.
''' </summary>
<Collection("SqlServer")>
Public Class EbookProcessTests
    Private ReadOnly cs As String

    Public Sub New(fixture As SqlServerFixture)
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
        PROCNASA.[GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "PRUEBA10", .Iniciales = "P10"}
        cs = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
    End Sub

#Region "Books, sheets and the windows' modal dialogs"
    ''' <summary>A template field: name, TIPOCAMPO (CLAVE, TEXTO, NUMERO, FECHA), section, letter, formula, totalizable.</summary>
    Private Shared Function Fld(nombre As String, tipo As String, Optional sec As String = "E", Optional letra As String = "",
                                Optional formula As String = "", Optional total As Integer = 0) As Object()
        ' MakeBook reads the array by position: 0 name, 1 type, 2 section, 3 letter, 4 formula, 5
        ' totalizable flag. This order must not change.
        Return {nombre, tipo, sec, letra, formula, total}
    End Function

    ''' <summary>
    ''' A template with those fields (calculation order = position) and a book of it with its tables: the header
    ''' holds the "E" fields and a TOT_ column per totalizable detail field, the detail the "D" fields.
    ''' </summary>
    Private Function MakeBook(name As String, fields As Object()(), Optional templateId As Integer = 0) As CLS_BookInfo
        ' When a templateId is given, that template and its field rows are reused as they are, and
        ' only the book and its tables are made. The fields passed must then match the template's,
        ' because the table columns below are still built from them.
        If templateId = 0 Then
            templateId = New CLS_PLANTILLA With {.DESC_DOC = name}.insert()
            For i As Integer = 0 To fields.Length - 1
                Dim f As Object() = fields(i)
                ' A field's position i is both its calculation order and its tab index, and its
                ' name also serves as its description. In InvoiceBook, for example, IMPORTE
                ' (position 5) is calculated before IMPORTEMN (6), which reads it.
                CLS_QUERY.Execute_("INSERT INTO dbDOC_NUM03 (CVE_DOC, NOMBRE, DESCRIPCION, TIPOCAMPO, TIPO_SEC, LETRA, ORDENCALCULO, FORMULA, TOTALIZABLE, TABINDEX) " &
                                   "VALUES (@Doc, @Nombre, @Nombre, @Tipo, @Sec, @Letra, @Orden, @Formula, @Total, @Orden)", cs,
                                   CLS_QUERY.Param_("@Doc", templateId), CLS_QUERY.Param_("@Nombre", f(0)), CLS_QUERY.Param_("@Tipo", f(1)),
                                   CLS_QUERY.Param_("@Sec", f(2)), CLS_QUERY.Param_("@Letra", f(3)), CLS_QUERY.Param_("@Orden", i),
                                   CLS_QUERY.Param_("@Formula", f(4)), CLS_QUERY.Param_("@Total", f(5)))
            Next
        End If
        Dim id As Integer = New CLS_BLOQUE With {.DES_BLOQ = name, .CVE_DOC = templateId}.insert()
        ' The fixed columns of each table come from CamposENC and CamposDET, and each field column
        ' is appended after them with a leading comma.
        Dim enc As New StringBuilder("CREATE TABLE dbENC" & id & " (" & CLS_BLOQUE.CamposENC)
        Dim det As New StringBuilder("CREATE TABLE dbDET" & id & " (" & CLS_BLOQUE.CamposDET)
        For Each f As Object() In fields
            ' NUMERO maps to float and FECHA to datetime. Every other type, CLAVE and TEXTO among
            ' them, becomes varchar(100).
            Dim type As String = If(f(1) = "NUMERO", "float", If(f(1) = "FECHA", "datetime", "varchar(100)"))
            ' Section "E" puts the field in the header table; any other section value puts it in
            ' the detail table.
            If f(2) = "E" Then enc.Append("," & f(0) & " " & type & " NULL") Else det.Append("," & f(0) & " " & type & " NULL")
            ' A totalizable detail field also gets a float TOT_ column in the header. For example,
            ' CANTIDAD in section D with total 1 adds TOT_CANTIDAD to dbENC. A totalizable header
            ' field gets no such column.
            If f(2) <> "E" AndAlso f(5) = 1 Then enc.Append(",TOT_" & f(0) & " float NULL")
        Next
        ' Both tables and the dbMAESTRA row that links the book id, template and table names are
        ' sent in one batch, so GetBook rereads the book only after its tables exist.
        Exec(enc.ToString & ");" & det.ToString & ");INSERT INTO dbMAESTRA (CVE_BLOQ, ID_DOC, TAB_ENC, TAB_DET) VALUES (" &
             id & "," & templateId & ",'dbENC" & id & "','dbDET" & id & "')")
        Return New CLS_Book().GetBook(id)
    End Function

    ''' <summary>Runs SQL on the System database; {0} stands for the book's header table, {1} for its detail table.</summary>
    Private Sub Exec(sql As String, Optional book As CLS_BookInfo = Nothing)
        ' When a book is given, the SQL is a composite format string, so any literal brace in it
        ' would have to be doubled. Without a book it is sent unchanged.
        If book IsNot Nothing Then sql = String.Format(sql, book.HeaderTableName, book.DetailTableName)
        ' The test stops here unless the helper returns 0 for the batch.
        Assert.Equal(0, SqlHelper.ExecuteNonQuery(sql, cs))
    End Sub

    ''' <summary>
    ''' Uses the same placeholder substitution as Exec, but returns the rows instead of checking a
    ''' count.
    ''' </summary>
    Private Function Table(sql As String, Optional book As CLS_BookInfo = Nothing) As DataTable
        If book IsNot Nothing Then sql = String.Format(sql, book.HeaderTableName, book.DetailTableName)
        Return SqlHelper.ExecuteDatatable(sql, cs)
    End Function

    ''' <summary>The values of a column of a query's rows, as text ("" for NULL).</summary>
    Private Function Column(sql As String, book As CLS_BookInfo) As String()
        ' Only the first column of each row is read. InvariantCulture keeps a value such as 30.5
        ' written with a dot on any machine, and the expected strings in the tests depend on that.
        Return Table(sql, book).Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), "", Convert.ToString(r(0), Globalization.CultureInfo.InvariantCulture))).ToArray()
    End Function

    ''' <summary>An Excel 97-2003 workbook with one sheet; Nothing leaves a cell blank.</summary>
    Private Shared Function WriteXls(ParamArray rows As Object()()) As String
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim sheet = book.CreateSheet("Hoja1")
        For r As Integer = 0 To rows.Length - 1
            Dim row = sheet.CreateRow(r)
            For c As Integer = 0 To rows(r).Length - 1
                ' Strings become text cells. Any other non-Nothing value goes through CDbl into a
                ' numeric cell, so 10 is stored as the number 10.
                If TypeOf rows(r)(c) Is String Then
                    row.CreateCell(c).SetCellValue(CStr(rows(r)(c)))
                ElseIf rows(r)(c) IsNot Nothing Then
                    row.CreateCell(c).SetCellValue(CDbl(rows(r)(c)))
                End If
            Next
        Next
        ' A new GUID per file keeps the workbooks of separate tests apart in the temp folder; the
        ' caller deletes the file.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "lorvavex-" & Guid.NewGuid().ToString("N") & ".xls")
        Using f As FileStream = File.Create(path)
            book.Write(f)
        End Using
        Return path
    End Function

    ''' <summary>
    ''' Answers, through a <see cref="ModalAnswerer"/>, the windows the forms open, modal or not: the F4 lookup
    ''' takes the queued row (or is cancelled when none is queued), the name dialog the queued name, and a message
    ''' box (its text noted in Messages) is answered OK, or Yes for a question. Any other window is left alone.
    ''' </summary>
    Private NotInheritable Class Modals
        Implements IDisposable
        ''' <summary>
        ''' The answerer drives the windows, while the two queues hold the answers in the order the
        ''' test expects its lookups and name dialogs to open.
        ''' </summary>
        Private ReadOnly m_Answerer As ModalAnswerer
        Private ReadOnly m_Picks As New Queue(Of String())
        Private ReadOnly m_Names As New Queue(Of String)

        Public Sub New()
            ' includeNonModal also lets the answerer see windows shown without ShowDialog.
            m_Answerer = New ModalAnswerer(AddressOf Answer, includeNonModal:=True)
        End Sub

        Public ReadOnly Property Messages As List(Of String)
            Get
                ' The answerer collects the message texts, so an assertion sees every box answered
                ' while this instance lived.
                Return m_Answerer.Messages
            End Get
        End Property

        ''' <summary>The next F4 lookup takes the row whose column holds value.</summary>
        Public Sub Pick(columnName As String, value As String)
            ' The first queued pick answers the first lookup that opens, so a test must queue its
            ' picks in the same order as its F4 presses.
            m_Picks.Enqueue({columnName, value})
        End Sub

        ''' <summary>The next name dialog (xSaveAs) accepts this name.</summary>
        Public Sub Name(value As String)
            m_Names.Enqueue(value)
        End Sub

        Private Function Answer(f As Form) As Boolean
            If TypeOf f Is Forms.Generic.FRM_AyudaF4 Then
                ' With nothing queued, the pair is two Nothing values. The tests use this as a
                ' cancelled lookup, as in the second F4 that leaves the chosen book in place.
                Dim wanted As String() = If(m_Picks.Count > 0, m_Picks.Dequeue(), {Nothing, Nothing})
                ModalAnswerer.Pick(DirectCast(f, Forms.Generic.FRM_AyudaF4), wanted(0), wanted(1))
            ElseIf TypeOf f Is MINETRA.WinForms.Common.Forms.xSaveAs Then
                Dim dialog = DirectCast(f, MINETRA.WinForms.Common.Forms.xSaveAs)
                ' A missing or empty queued name clicks Cancel; a non-empty one fills the box and
                ' clicks Accept.
                dialog.txtNombre.Text = If(m_Names.Count > 0, m_Names.Dequeue(), "")
                If dialog.txtNombre.Text.Length > 0 Then dialog.btnAceptar.PerformClick() Else dialog.btnCancelar.PerformClick()
            Else
                ' A message box; any other window (the form under test among them) is left open.
                ModalAnswerer.AnswerOkOrYes(f)
            End If
            ' Returns True for every window, including those left open.
            Return True
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Answerer.Dispose()
        End Sub
    End Class
#End Region

#Region "frmUpdateExcel"
    <Fact>
    Public Sub UpdateExcelWritesTheSheetColumnIntoTheBookByKey()
        ' The book has key CLAVE and numeric PRECIO (letter A), with rows A 1, B 2 and C 3 under
        ' NUM_DOC 1 to 3.
        Dim book As CLS_BookInfo = MakeBook("PRECIOS DESDE EXCEL", {Fld("CLAVE", "CLAVE"), Fld("PRECIO", "NUMERO", letra:="A")})
        Exec("INSERT INTO {0} (NUM_DOC, CLAVE, PRECIO) VALUES (1, 'A', 1);INSERT INTO {0} (NUM_DOC, CLAVE, PRECIO) VALUES (2, 'B', 2);" &
             "INSERT INTO {0} (NUM_DOC, CLAVE, PRECIO) VALUES (3, 'C', 3)", book)
        ' The first row is a header. C gets 30.5 and A gets 10; Z matches no book key, and B is
        ' not on the sheet.
        Dim file As String = WriteXls({"CLAVE", "PRECIO"}, {"C", 30.5}, {"A", 10}, {"Z", 99})
        Using form As New frmUpdateExcel, ui As New Modals
            form.Show()
            form.txtFileNameOld.Text = file
            ' Each Continuar moves one step: the file's sheet list is read (only Hoja1, as
            ' WriteXls makes it), the sheet is accepted, and then the key and update columns are
            ' given as sheet letters.
            form.btnContinuar1.PerformClick()
            Assert.Equal({"Hoja1"}, form.lstSheet.Items.Cast(Of String).ToArray())
            form.btnContinuar2.PerformClick()
            form.txtKeyColumn.Text = "A"
            form.txtUpdateColumn.Text = "B"
            form.btnContinuar3.PerformClick()
            ' The fourth panel is enabled only once the columns pass their checks; the
            ' repeated-key test checks the opposite case.
            Assert.True(form.pnlAreaTrabajo4.Enabled)

            ' Choosing the book loads its three header rows into DataGrid3 before the field
            ' lookups run.
            ui.Pick("des_bloq", book.Name)
            MainWindowData.PressKey(form.txtBookName, Keys.F4)
            Assert.Equal(3, CType(form.DataGrid3.DataSource, DataTable).Rows.Count)
            ' The field to update first, then the key (whose lookup starts from its own box).
            ui.Pick("nombre", "PRECIO")
            MainWindowData.PressKey(form.txtFieldName, Keys.F4)
            ui.Pick("nombre", "CLAVE")
            MainWindowData.PressKey(form.txtKeyFieldName, Keys.F4)
            form.btnContinuar4.PerformClick()
            Assert.Equal({"Proceso terminado correctamente"}, ui.Messages)
        End Using
        IO.File.Delete(file)
        ' Traced: A becomes 10, B stays 2, C becomes 30.5, and Z adds no row, so the column reads
        ' 10, 2, 30.5 by NUM_DOC.
        Assert.Equal({"10", "2", "30.5"}, Column("SELECT PRECIO FROM {0} ORDER BY NUM_DOC", book))
        ' Only the two changed rows get the user; B's NULL reads as an empty string, matching the
        ' two change dates counted below.
        Assert.Equal({"PRUEBA10", "", "PRUEBA10"}, Column("SELECT ULTIMOUSR FROM {0} ORDER BY NUM_DOC", book))
        Assert.Equal(2, Table("SELECT NUM_DOC FROM {0} WHERE FHA_CAMBIO IS NOT NULL", book).Rows.Count)
    End Sub

    <Fact>
    Public Sub UpdateExcelRefusesASheetWithARepeatedKey()
        ' There is no header row, and column A holds A, B, A, so key A appears twice.
        Dim file As String = WriteXls({"A", 1}, {"B", 2}, {"A", 3})
        Using form As New frmUpdateExcel, ui As New Modals
            form.Show()
            form.txtFileNameOld.Text = file
            form.btnContinuar1.PerformClick()
            form.btnContinuar2.PerformClick()
            ' The column menu opened from the keyboard, before any click on the sheet.
            GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form.ContextMenu1, {EventArgs.Empty})
            form.txtKeyColumn.Text = "A"
            form.txtUpdateColumn.Text = "B"
            form.btnContinuar3.PerformClick()
            ' The check stops step three: the message is shown, the fourth panel stays disabled,
            ' and nothing is written.
            Assert.Equal({"Existen dos registros con la misma 'Llave'. Favor de revisar la informacion"}, ui.Messages)
            Assert.False(form.pnlAreaTrabajo4.Enabled)
        End Using
        IO.File.Delete(file)
    End Sub
#End Region

#Region "frmUpdateBookFromBook"
    ''' <summary>Source book CLAVE/PRECIO (A 10, B 20, C 30 plus repeated) and target book CODIGO/COSTO (B 2, C 3, D 4).</summary>
    Private Function SourceAndTarget(repeatKey As Boolean, targetCostType As String) As CLS_BookInfo()
        ' A six-character GUID suffix gives each call unique book names, so the des_bloq lookups
        ' find this call's books and not those of an earlier call.
        Dim source As CLS_BookInfo = MakeBook("ORIGEN " & Guid.NewGuid().ToString("N").Substring(0, 6), {Fld("CLAVE", "CLAVE"), Fld("PRECIO", "NUMERO", letra:="A")})
        Dim target As CLS_BookInfo = MakeBook("DESTINO " & Guid.NewGuid().ToString("N").Substring(0, 6), {Fld("CODIGO", "CLAVE"), Fld("COSTO", targetCostType)})
        ' With repeatKey set, the fourth key is A, so the source keys are not unique. Otherwise it
        ' is E, a key the target lacks.
        For Each r In {(1, "A", 10), (2, "B", 20), (3, "C", 30), (4, If(repeatKey, "A", "E"), 40)}
            Exec("INSERT INTO {0} (NUM_DOC, CLAVE, PRECIO) VALUES (" & r.Item1 & ",'" & r.Item2 & "'," & r.Item3 & ")", source)
        Next
        ' Target keys are B, C and D. B and C match the source and D does not, so an update by key
        ' turns COSTO into 20, 30 and leaves 4.
        For Each r In {(1, "B", 2), (2, "C", 3), (3, "D", 4)}
            Exec("INSERT INTO {0} (NUM_DOC, CODIGO, COSTO) VALUES (" & r.Item1 & ",'" & r.Item2 & "'," & r.Item3 & ")", target)
        Next
        Return {source, target}
    End Function

    ''' <summary>Step 1 of the window: source book, key CLAVE and field PRECIO by F4, then Continuar.</summary>
    Private Shared Sub PickSource(form As frmUpdateBookFromBook, ui As Modals, source As CLS_BookInfo)
        ' Each pick is queued just before its F4, which keeps queue order equal to lookup order.
        ' Here the key comes before the field, unlike the Excel window, where the field is picked
        ' first.
        ui.Pick("des_bloq", source.Name)
        MainWindowData.PressKey(form.txtBookName, Keys.F4)
        ui.Pick("nombre", "CLAVE")
        MainWindowData.PressKey(form.txtKeyFieldName, Keys.F4)
        ui.Pick("nombre", "PRECIO")
        MainWindowData.PressKey(form.txtFieldName, Keys.F4)
        ' After this step the target panel is enabled only if the source passed its checks.
        form.btnContinuar1.PerformClick()
    End Sub

    Private Shared Sub PickTarget(form As frmUpdateBookFromBook, ui As Modals, target As CLS_BookInfo)
        ui.Pick("des_bloq", target.Name)
        MainWindowData.PressKey(form.txtTargetBookName, Keys.F4)
        ui.Pick("nombre", "CODIGO")
        MainWindowData.PressKey(form.txtTargetKeyFieldName, Keys.F4)
        ui.Pick("nombre", "COSTO")
        MainWindowData.PressKey(form.txtTargetFieldName, Keys.F4)
        ' Continuar runs the copy, or shows the type-mismatch message when the source and target
        ' fields differ in type.
        form.btnContinuar2.PerformClick()
    End Sub

    <Fact>
    Public Sub BookUpdatesOpenedFromTheEbookMenuGiveTheMenuBackWhenTheyEndThemselves()
        Dim books As CLS_BookInfo() = SourceAndTarget(False, "NUMERO")
        ' The menu opens the process windows itself, so the test holds no reference to them. A
        ' second ModalAnswerer drives them while ui answers the lookups and message boxes.
        Using ui As New Modals, menu As New xEBM100012
            menu.Show()
            ' DF copies the source field into the target by key; DD is left with Escape. Other windows are left to ui.
            Using drive As New ModalAnswerer(Function(f)
                                                 If TypeOf f Is frmUpdateBookFromBook Then
                                                     PickSource(f, ui, books(0))
                                                     Assert.True(DirectCast(f, frmUpdateBookFromBook).pnlAreaTrabajo2.Enabled)
                                                     PickTarget(f, ui, books(1))
                                                 ElseIf TypeOf f Is frmUpdateExcel Then
                                                     MainWindowData.PressKey(f, Keys.Escape)
                                                 End If
                                                 Return True
                                             End Function)
                ' The DF item opens the book-to-book window. PickSource and PickTarget run it to
                ' the end, and it ends itself; the menu being enabled afterwards shows it was
                ' handed back.
                menu.mnuDF_BookUpdateFromBookBarButtonItem.PerformClick()
                Assert.Equal({"Proceso terminado correctamente"}, ui.Messages)
                Assert.True(menu.Enabled)
                ' DD opens the Excel window, which Escape leaves without running anything; the
                ' menu must be enabled again afterwards.
                menu.mnuDD_BookUpdateFromExcelBarButtonItem.PerformClick()
                Assert.True(menu.Enabled)
            End Using
        End Using
        ' B goes from 2 to 20 and C from 3 to 30, taken from the source; D keeps 4.
        Assert.Equal({"20", "30", "4"}, Column("SELECT COSTO FROM {0} ORDER BY NUM_DOC", books(1)))
    End Sub

    <Fact>
    Public Sub UpdateBookFromBookRefusesRepeatedSourceKeysAndMismatchedTypes()
        Dim repeated As CLS_BookInfo() = SourceAndTarget(True, "NUMERO")
        Using form As New frmUpdateBookFromBook, ui As New Modals
            form.Show()
            PickSource(form, ui, repeated(0))
            ' The repeated source key is caught in step one, before any target is chosen, so
            ' pnlAreaTrabajo2 stays disabled.
            Assert.Equal({"Los valores del campo 'Llave' en el book Origen no son unicos. Favor de revisar"}, ui.Messages)
            Assert.False(form.pnlAreaTrabajo2.Enabled)
        End Using

        ' This target's COSTO is TEXTO, against the source's NUMERO PRECIO.
        Dim mismatched As CLS_BookInfo() = SourceAndTarget(False, "TEXTO")
        Using form As New frmUpdateBookFromBook, ui As New Modals
            form.Show()
            PickSource(form, ui, mismatched(0))
            PickTarget(form, ui, mismatched(1))
            Assert.Equal({"Los tipos de datos del campo a actualizar no coinciden. Favor de revisar"}, ui.Messages)
            ' The window stays open after the mismatch message, and the target column below keeps
            ' 2, 3, 4.
            Assert.False(form.IsDisposed)
        End Using
        Assert.Equal({"2", "3", "4"}, Column("SELECT COSTO FROM {0} ORDER BY NUM_DOC", mismatched(1)))

        ' A source book whose sample can't be read (its table is gone) counts as empty.
        Dim lost As CLS_BookInfo() = SourceAndTarget(False, "NUMERO")
        ' Dropping the header table makes the source sample unreadable; the window reports this as
        ' a book with no records.
        Exec("DROP TABLE {0}", lost(0))
        Using form As New frmUpdateBookFromBook, ui As New Modals
            form.Show()
            PickSource(form, ui, lost(0))
            Assert.Equal("El Book Origen no tiene registros. Favor de revisar", ui.Messages.Last)
            Assert.False(form.pnlAreaTrabajo2.Enabled)
        End Using
    End Sub
#End Region

#Region "EP150010"
    ''' <summary>
    ''' An invoice book: header TIPOCAMBIO (A), DESCUENTO (B), NETO = ABS(B-A*100)+A/4 (a function whose name holds
    ''' the letters, variables past the 9th character); detail CANTIDAD (C) and PESO (H) totalizable, PRECIO (D),
    ''' IMPORTE = C*D, IMPORTEMN = E*A (a detail and a header variable); TASA = 16 (no variable). Documents 1 and 2
    ''' with two and one detail rows.
    ''' </summary>
    Private Function InvoiceBook(name As String) As CLS_BookInfo
        ' Position sets the calculation order. IMPORTE (5) comes before IMPORTEMN (6), which reads
        ' it as E, and NETO (7) comes after its inputs A and B.
        Dim book As CLS_BookInfo = MakeBook(name, {
            Fld("FOLIO", "CLAVE"), Fld("TIPOCAMBIO", "NUMERO", "E", "A"), Fld("DESCUENTO", "NUMERO", "E", "B"),
            Fld("CANTIDAD", "NUMERO", "D", "C", total:=1), Fld("PRECIO", "NUMERO", "D", "D"),
            Fld("IMPORTE", "NUMERO", "D", "E", "C*D"), Fld("IMPORTEMN", "NUMERO", "D", "F", "E*A"),
            Fld("NETO", "NUMERO", "E", "G", "ABS(B-A*100)+A/4"), Fld("PESO", "NUMERO", "D", "H", total:=1),
            Fld("TASA", "NUMERO", "E", "I", "16")})
        ' Document 1 has rate 20, discount 7 and detail rows (2, 1.5, 1) and (3, 10, 2). Document
        ' 2 has rate 18, discount 0 and one row (4, 5, 3).
        Exec("INSERT INTO {0} (NUM_DOC, FOLIO, TIPOCAMBIO, DESCUENTO) VALUES (1, 'F1', 20, 7);" &
             "INSERT INTO {0} (NUM_DOC, FOLIO, TIPOCAMBIO, DESCUENTO) VALUES (2, 'F2', 18, 0);" &
             "INSERT INTO {1} (NUM_DOC, CANTIDAD, PRECIO, PESO) VALUES (1, 2, 1.5, 1);" &
             "INSERT INTO {1} (NUM_DOC, CANTIDAD, PRECIO, PESO) VALUES (1, 3, 10, 2);" &
             "INSERT INTO {1} (NUM_DOC, CANTIDAD, PRECIO, PESO) VALUES (2, 4, 5, 3)", book)
        Return book
    End Function

    <Fact>
    Public Sub FormulaRecalculationWritesTotalsAndFormulasOfHeaderAndDetail()
        Dim book As CLS_BookInfo = InvoiceBook("FACTURAS RECALCULO")
        Using form As New EP150010, ui As New Modals
            form.Show()
            ui.Pick("des_bloq", book.Name)
            MainWindowData.PressKey(form.txtMasterName, Keys.F4)
            ' F4 again, cancelled: the chosen book stays.
            MainWindowData.PressKey(form.txtMasterName, Keys.F4)
            Assert.Equal(book.Name, form.txtMasterName.Text)
            ' Button1 recalculates every document of the chosen book.
            form.Button1.PerformClick()
            Assert.Equal({"Formulas calculadas correctamente."}, ui.Messages)
        End Using
        ' The totals are per document: CANTIDAD 2+3=5 and 4, PESO 1+2=3 and 3.
        Assert.Equal({"5", "4"}, Column("SELECT TOT_CANTIDAD FROM {0} ORDER BY NUM_DOC", book))
        Assert.Equal({"3", "3"}, Column("SELECT TOT_PESO FROM {0} ORDER BY NUM_DOC", book))
        ' NETO, traced: document 1 gives ABS(7-20*100)+20/4 = 1993+5 = 1998; document 2 gives
        ' ABS(0-1800)+18/4 = 1800+4.5 = 1804.5.
        Assert.Equal({"1998", "1804.5"}, Column("SELECT NETO FROM {0} ORDER BY NUM_DOC", book))
        ' A constant formula with no variable is still written into every header row.
        Assert.Equal({"16", "16"}, Column("SELECT TASA FROM {0} ORDER BY NUM_DOC", book))
        ' IMPORTE = C*D for each detail row: 2*1.5=3, 3*10=30, 4*5=20.
        Assert.Equal({"3", "30", "20"}, Column("SELECT IMPORTE FROM {1} ORDER BY CVE_DET", book))
        ' IMPORTEMN = E*A, using the row's IMPORTE and its own document's TIPOCAMBIO: 3*20=60,
        ' 30*20=600, 20*18=360.
        Assert.Equal({"60", "600", "360"}, Column("SELECT IMPORTEMN FROM {1} ORDER BY CVE_DET", book))
    End Sub

    <Fact>
    Public Sub FormulaRecalculationRunsUnattendedFromTheSessionVariables()
        Dim book As CLS_BookInfo = InvoiceBook("FACTURAS SESION")
        ' The session variables live in the Estuder database, not in the System database the other
        ' helpers use.
        Dim estuder As String = PROCNASA.[GLOBAL].CONFIG.EstuderConnectionString
        ' BOOK_ID names the book to recalculate, and FORMULA1 and FORMULA2 are extra header
        ' assignments whose effect the assertions below check.
        For Each v In {("CALCS.BOOK_ID", book.Id.ToString), ("CALCS.FORMULA1", "DESCUENTO=DESCUENTO+1"), ("CALCS.FORMULA2", "FOLIO='RECALCULADO'")}
            CLS_QUERY.Execute_("INSERT INTO dbSESS_VARS (SESSION_ID, VAR_NAME, VAR_VALUE) VALUES (1026, @Name, @Value)", estuder,
                               CLS_QUERY.Param_("@Name", v.Item1), CLS_QUERY.Param_("@Value", v.Item2))
        Next
        ' With a SessionId, the form takes its input from the session variables. It runs and
        ' closes itself during Show, with no message box.
        Using form As New EP150010 With {.SessionId = "1026"}, ui As New Modals
            form.Show()
            Assert.True(form.IsDisposed)
            Assert.Empty(ui.Messages)
        End Using
        Assert.Equal({"RECALCULADO", "RECALCULADO"}, Column("SELECT FOLIO FROM {0} ORDER BY NUM_DOC", book))
        ' NETO is computed from the discount already raised by one: ABS(8-2000)+5 = 1997 and
        ' ABS(1-1800)+4.5 = 1803.5.
        Assert.Equal({"1997", "1803.5"}, Column("SELECT NETO FROM {0} ORDER BY NUM_DOC", book))
        Assert.Equal({"5", "4"}, Column("SELECT TOT_CANTIDAD FROM {0} ORDER BY NUM_DOC", book))
        Assert.Equal({"60", "600", "360"}, Column("SELECT IMPORTEMN FROM {1} ORDER BY CVE_DET", book))
    End Sub
#End Region

#Region "frmConsolidation"
    ''' <summary>
    ''' Fifteen TEXTO fields, all in the header section by Fld's default, so a chart-of-accounts
    ''' book fills only its header table.
    ''' </summary>
    Private Shared ReadOnly ChartFields As Object()() =
        {"cuenta", "descuenta", "tipoinf", "nivel", "depto", "desdepto", "cuentadepto", "cta1", "cta2", "cta3", "cta4", "cta5", "cta6", "cta7", "cta8"}.
        Select(Function(n) Fld(n, "TEXTO")).ToArray()

    ''' <summary>Adds accounts (cuenta, descripcion, tipoinf, nivel) to a chart-of-accounts book.</summary>
    Private Sub AddAccounts(book As CLS_BookInfo, ParamArray accounts As String()())
        For Each a As String() In accounts
            ' Every account row gets NUM_DOC 1, and all four values, tipoinf and nivel included,
            ' are inserted as quoted text.
            Exec("INSERT INTO {0} (NUM_DOC, cuenta, descuenta, tipoinf, nivel) VALUES (1,'" & String.Join("','", a) & "')", book)
        Next
    End Sub

    ''' <summary>A master catalogue and a new one sharing the levels 1-7 of accounts 1... (tipoinf 1) and 5... (tipoinf 5).</summary>
    Private Function Charts(tag As String) As CLS_BookInfo()
        Dim master As CLS_BookInfo = MakeBook("CATALOGO MAESTRO " & tag, ChartFields)
        ' The new catalogue is made on the master's template, so both books have the same fields.
        Dim other As CLS_BookInfo = MakeBook("CATALOGO NUEVO " & tag, ChartFields, master.TemplateId)
        For Each book As CLS_BookInfo In {master, other}
            For level As Integer = 1 To 7
                ' Level n gives n ones padded to eight digits (level 3 is 11100000) and a 5
                ' followed by n-1 ones (level 3 is 51100000). Both books therefore hold the same
                ' ancestors at levels 1 to 7.
                AddAccounts(book, {New String("1"c, level).PadRight(8, "0"c), "ACTIVO " & level, "1", level.ToString},
                                  {("5" & New String("1"c, level - 1)).PadRight(8, "0"c), "GASTOS " & level, "5", level.ToString})
            Next
            ' Both books also hold CAJA 11111111 at level 8, so only the accounts added later
            ' differ.
            AddAccounts(book, {"11111111", "CAJA", "1", "8"})
        Next
        Return {master, other}
    End Function

    <Fact>
    Public Sub ConsolidationAddsTheNewAccountsPerDepartmentWithTheirAncestors()
        Dim books As CLS_BookInfo() = Charts("A")
        Dim master As CLS_BookInfo = books(0)
        ' Two level-8 accounts exist in the new book only: BANCOS under the 1 accounts and SUELDOS
        ' under the 5 accounts.
        AddAccounts(books(1), {"11111112", "BANCOS", "1", "8"}, {"51111112", "SUELDOS", "5", "8"})
        ' The master's folio is read before the run so the test can check that it advances by the
        ' number of rows inserted.
        Dim folio As Integer = CInt(Table("SELECT FOL_ACT FROM dbCONF_BLOQ WHERE CVE_BLOQ=" & master.Id).Rows(0)(0))
        Using form As New frmConsolidation, ui As New Modals
            form.Show()
            ui.Pick("des_bloq", master.Name)
            MainWindowData.PressKey(form.txtMasterName, Keys.F4)
            ui.Pick("des_bloq", books(1).Name)
            MainWindowData.PressKey(form.txtSlaveName, Keys.F4)
            ' F4 again, cancelled: the chosen book stays.
            MainWindowData.PressKey(form.txtSlaveName, Keys.F4)
            form.Button1.PerformClick()
            Assert.Equal({"Catalogo actualizado correctamente. A continuacion se muestran las cuentas insertadas"}, ui.Messages)
            Assert.Equal("Cuentas insertadas", form.DataGrid1.CaptionText)
        End Using
        Dim added As DataTable = Table("SELECT * FROM {0} WHERE cuenta IN ('11111112','51111112') ORDER BY cve_enc", master)
        ' The two new accounts produce 33 rows in all: one for BANCOS and the 32 SUELDOS rows
        ' asserted below.
        Assert.Equal(33, added.Rows.Count)
        Dim bank As DataRow = added.Rows(0)
        ' The BANCOS row is department 50. Its cuentadepto is the account followed by the
        ' department, cta8 adds the description, and usuario holds the test user's initials.
        Assert.Equal({"11111112", "50", "BALANCE GENERAL", "1111111250", "1111111250 BANCOS", "P10"},
                     {"cuenta", "depto", "desdepto", "cuentadepto", "cta8", "usuario"}.Select(Function(c) bank(c).ToString).ToArray())
        ' cta1 to cta7 carry the descriptions of the account's ancestors at levels 1 to 7, ACTIVO
        ' 1 to ACTIVO 7.
        Assert.Equal(Enumerable.Range(1, 7).Select(Function(l) "ACTIVO " & l).ToArray(), Enumerable.Range(1, 7).Select(Function(l) bank("cta" & l).ToString).ToArray())
        Dim wages As DataRow() = added.Select("cuenta='51111112'")
        Assert.Equal(32, wages.Length)
        ' The first SUELDOS row is department 1, so its cuentadepto ends in 01, and cta7 is its
        ' level-7 ancestor GASTOS 7.
        Assert.Equal({"1", "PNO SLWZO", "5111111201", "GASTOS 7"}, {"depto", "desdepto", "cuentadepto", "cta7"}.Select(Function(c) wages(0)(c).ToString).ToArray())
        ' Every row of the master, the inserted ones included, has num_doc equal to cve_enc.
        Assert.Equal(0, Table("SELECT cve_enc FROM {0} WHERE num_doc <> cve_enc", master).Rows.Count)
        ' FOL_ACT grows by 33, one for each inserted row.
        Assert.Equal(folio + 33, CInt(Table("SELECT FOL_ACT FROM dbCONF_BLOQ WHERE CVE_BLOQ=" & master.Id).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub UnattendedConsolidationStopsAtAnAccountOfAnotherLevelAndFlagsTheCompany()
        Dim books As CLS_BookInfo() = Charts("B")
        ' 52000000 is a level-2 account missing from the master, and it stops the unattended run.
        AddAccounts(books(1), {"11111112", "BANCOS", "1", "8"}, {"52000000", "GASTOS DE VENTA", "5", "2"})
        ' The company catalogue's ConsolidaCtas and FhaConsolCtas columns receive the outcome of
        ' the run for the chosen company.
        Dim companies As CLS_BookInfo = MakeBook("EMPRESAS CONSOLIDACION", {Fld("CLAVEHOTEL", "CLAVE"), Fld("ConsolidaCtas", "TEXTO"), Fld("FhaConsolCtas", "FECHA")})
        Exec("INSERT INTO {0} (NUM_DOC, CLAVEHOTEL) VALUES (1, 'H01');INSERT INTO {0} (NUM_DOC, CLAVEHOTEL) VALUES (2, 'H02')", companies)
        Dim before As Integer = Table("SELECT cve_enc FROM {0}", books(0)).Rows.Count
        ' With the book ids and company set, the form runs during Show without input and closes
        ' itself.
        Using form As New frmConsolidation With {.sMasterBook = books(0).Id.ToString, .sNewBook = books(1).Id.ToString,
                                                 .catEmpresa = companies.Id.ToString, .cveEmpresa = "H01"}, ui As New Modals
            form.Show()
            Assert.True(form.IsDisposed)
            Assert.Equal({"Se encontró por lo menos una cuenta de nivel diferente a 8"}, ui.Messages)
        End Using
        ' The master keeps its row count: nothing is inserted when the run stops.
        Assert.Equal(before, Table("SELECT cve_enc FROM {0}", books(0)).Rows.Count)
        ' Only company H01 is marked ERROR; H02 stays NULL, which reads as an empty string.
        Assert.Equal({"ERROR", ""}, Column("SELECT ConsolidaCtas FROM {0} ORDER BY NUM_DOC", companies))
        ' A consolidation date is written on that company's row alone.
        Assert.Equal(1, Table("SELECT NUM_DOC FROM {0} WHERE FhaConsolCtas IS NOT NULL", companies).Rows.Count)
    End Sub
#End Region

#Region "frmPages, CTRL_COMMONTEMPLATEPROMPTS"
    ''' <summary>Pages GENERAL (1), DATOS (2) and NOTAS (3) of a template header with their tabs, in frmPages.</summary>
    Private Shared Function PagesForm(tabs As TabControl) As frmPages
        ' Ids are 1, 2, 3 and Order is 0, 1, 2. Each page has a tab of the same name at the same
        ' index, and the form's moves and deletes act on both together.
        Dim pages As New List(Of CLS_TemplateHeaderPageInfo)
        For Each name As String In {"GENERAL", "DATOS", "NOTAS"}
            pages.Add(New CLS_TemplateHeaderPageInfo With {.Id = pages.Count + 1, .Name = name, .Order = pages.Count})
            tabs.TabPages.Add(New TabPage(name))
        Next
        Return New frmPages With {.PageCollection = pages, .TAB_CONTROL = tabs}
    End Function

    Private Shared Function TabNames(tabs As TabControl) As String()
        Return tabs.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray()
    End Function

    Private Shared Sub ShowPages(form As frmPages)
        form.Show()
        ' The first activation loads the grid (Xvfb without a window manager raises none).
        GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {EventArgs.Empty})
        ' DoEvents runs the posted messages before the test reads the grid.
        Application.DoEvents()
    End Sub

    Private Shared Sub SelectRow(form As frmPages, row As Integer)
        ' Rows are zero-based. After DoEvents, the PropertyGrid shows the page of the selected
        ' row.
        form.dgObjects.CurrentCell = New DataGridCell(row, 0)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub PagesAddsRenamesMovesAndDeletesTabs()
        Using host As New Form, tabs As New TabControl, ui As New Modals
            host.Controls.Add(tabs)
            host.Show()
            Using form As frmPages = PagesForm(tabs)
                Dim pages As List(Of CLS_TemplateHeaderPageInfo) = form.PageCollection
                ShowPages(form)

                ' Nueva's name dialog receives TOTALES, and the new page is added last with Order
                ' 3.
                ui.Name("TOTALES")
                form.btnNueva.PerformClick()
                Assert.Equal({"GENERAL", "DATOS", "NOTAS", "TOTALES"}, TabNames(tabs))
                Assert.Equal(3, pages.Single(Function(p) p.Name = "TOTALES").Order)

                SelectRow(form, 1)
                Dim datos = DirectCast(form.PropertyGrid1.SelectedObject, CLS_TemplateHeaderPageInfo)
                Assert.Equal("DATOS", datos.Name)
                datos.Name = "CLIENTE"
                datos.Description = "Datos del cliente"
                ' Setting the properties from code raises no change event, so the protected
                ' handler is invoked to make the form copy the name and description onto the tab's
                ' Text and ToolTipText.
                GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.Instance Or BindingFlags.NonPublic).
                    Invoke(form.PropertyGrid1, {New PropertyValueChangedEventArgs(Nothing, "DATOS")})
                Assert.Equal("CLIENTE", tabs.TabPages(1).Text)
                Assert.Equal("Datos del cliente", tabs.TabPages(1).ToolTipText)

                SelectRow(form, 3)
                ' Row 3 is TOTALES; moving it up swaps it with NOTAS in both the tabs and Order.
                form.btnUp.PerformClick()
                Assert.Equal({"GENERAL", "CLIENTE", "TOTALES", "NOTAS"}, TabNames(tabs))
                SelectRow(form, 1)
                ' Row 1 is CLIENTE; moving it down swaps it with TOTALES, which leaves Orders 0 to
                ' 3 matching the new tab order.
                form.btnDown.PerformClick()
                Assert.Equal({"GENERAL", "TOTALES", "CLIENTE", "NOTAS"}, TabNames(tabs))
                Assert.Equal({0, 1, 2, 3}, {"GENERAL", "TOTALES", "CLIENTE", "NOTAS"}.Select(Function(n) pages.Single(Function(p) p.Name = n).Order).ToArray())

                SelectRow(form, 3)
                ' Row 3 is now NOTAS. The delete is confirmed with Yes, its tab is removed, and
                ' the page stays in the list with its Id negated from 3 to -3.
                form.btnBorrar.PerformClick()
                Assert.Equal({"¿Desea eliminar esta pestaña?", "Pestaña borrada correctamente."}, ui.Messages)
                Assert.Equal({"GENERAL", "TOTALES", "CLIENTE"}, TabNames(tabs))
                Assert.Equal(-3, pages.Single(Function(p) p.Name = "NOTAS").Id)

                form.btnAceptar.PerformClick()
                ' After Accept, the collection is still in the order the pages were added. Moves
                ' show only in Order, and the deleted NOTAS remains, marked by its negative Id.
                Assert.Equal({"GENERAL", "CLIENTE", "NOTAS", "TOTALES"}, form.PageCollection.Select(Function(p) p.Name).ToArray())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PagesDeletedInTurnAtTheSameRowStayMarkedAndHidden()
        Using host As New Form, tabs As New TabControl, ui As New Modals
            host.Controls.Add(tabs)
            host.Show()
            Using form As frmPages = PagesForm(tabs)
                ShowPages(form)
                SelectRow(form, 2)
                ' Row 2 (NOTAS) moves up, so the rows read GENERAL, NOTAS, DATOS.
                form.btnUp.PerformClick()
                ' NOTAS (row 1) is deleted and DATOS moves up into its row: the grid row shows DATOS.
                SelectRow(form, 1)
                form.btnBorrar.PerformClick()
                ' Selecting another row and coming back refreshes the PropertyGrid, which now
                ' shows DATOS in the row NOTAS left.
                SelectRow(form, 0)
                SelectRow(form, 1)
                Assert.Equal("DATOS", DirectCast(form.PropertyGrid1.SelectedObject, CLS_TemplateHeaderPageInfo).Name)
                ' The second delete at the same row removes DATOS, so only GENERAL is left.
                form.btnBorrar.PerformClick()
                Assert.Equal({"GENERAL"}, TabNames(tabs))
                form.btnAceptar.PerformClick()
                ' Both deleted pages stay in the collection with negated Ids, 2 becoming -2 and 3
                ' becoming -3, while GENERAL keeps Id 1.
                Assert.Equal({"GENERAL 1", "DATOS -2", "NOTAS -3"}, form.PageCollection.Select(Function(p) p.Name & " " & p.Id).ToArray())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PagesKeepsTheMainPageAndPagesWithFields()
        Using host As New Form, tabs As New TabControl, ui As New Modals
            host.Controls.Add(tabs)
            host.Show()
            Using form As frmPages = PagesForm(tabs)
                ' A control placed on the DATOS tab counts as a field on that page.
                tabs.TabPages(1).Controls.Add(New TextBox())
                ShowPages(form)
                SelectRow(form, 0)
                ' Row 0 is the main page, and row 1 holds a field. Each delete only shows a
                ' refusal, so no confirmation question appears in Messages and the tabs stay as
                ' they were.
                form.btnBorrar.PerformClick()
                SelectRow(form, 1)
                form.btnBorrar.PerformClick()
                Assert.Equal({"No es posible borrar la página principal.", "No es posible eliminar esta pestaña debido a que tiene campos dentro de ella."}, ui.Messages)
                Assert.Equal({"GENERAL", "DATOS", "NOTAS"}, TabNames(tabs))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CommonTemplatePromptsShowBooksAndPromptsInTheHostPanel()
        Dim sales As CLS_BookInfo = MakeBook("VENTAS COMUNES", {Fld("CLAVE", "CLAVE")})
        ' Both books share one template, so the control made for that template lists both.
        Dim costs As CLS_BookInfo = MakeBook("COSTOS COMUNES", {Fld("CLAVE", "CLAVE")}, sales.TemplateId)
        ' This common template has no rows in dbCONF_PROMPT.
        Dim other As Integer = New CLS_PLANTILLA With {.DESC_DOC = "SIN ETIQUETAS", .CommonTemplate = 1}.insert()
        ' The prompts with NUM_DOC 1 and 2 become grid columns, in that order, after Book and
        ' Etiqueta.
        Exec("INSERT INTO dbCONF_PROMPT (CVE_DOC, NUM_DOC, PROMPT) VALUES (" & sales.TemplateId & ", 1, 'Importe');" &
             "INSERT INTO dbCONF_PROMPT (CVE_DOC, NUM_DOC, PROMPT) VALUES (" & sales.TemplateId & ", 2, 'Cantidad')")
        Using host As New Form, panel As New Panel With {.Width = 600, .Height = 300}
            host.Controls.Add(panel)
            host.Show()
            ' Each control is given the host panel, and addControl places it there; the second
            ' control goes below the first.
            Dim first As New CTRL_COMMONTEMPLATEPROMPTS(sales.TemplateId, panel)
            first.addControl()
            first.addBook(sales)
            first.addBook(costs)
            Dim second As New CTRL_COMMONTEMPLATEPROMPTS(other, panel)
            second.addControl()
            Application.DoEvents()

            Assert.Equal({first, second}, panel.Controls.Cast(Of Control).ToArray())
            ' The second control sits at x 0, directly under the first, at the first control's
            ' height.
            Assert.Equal(New Drawing.Point(0, first.Height), second.Location)
            ' Each control takes the panel's full width of 600.
            Assert.Equal(600, first.Width)
            Assert.Equal({"Book", "Etiqueta", "Importe", "Cantidad"}, first.DataGridTableStyle1.GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.HeaderText).ToArray())
            Assert.Equal({"Book", "Etiqueta"}, second.DataGridTableStyle1.GridColumnStyles.Cast(Of DataGridColumnStyle).Select(Function(c) c.HeaderText).ToArray())
            ' Each added book gets a row with des_bloq and one column per prompt, PROMPT1 and
            ' PROMPT2, both starting as False.
            Assert.Equal({"VENTAS COMUNES|False|False", "COSTOS COMUNES|False|False"},
                         first.dtBooks.Rows.Cast(Of DataRow).Select(Function(r) r("des_bloq") & "|" & r("PROMPT1") & "|" & r("PROMPT2")).ToArray())
            ' The row keeps the book's cve_bloq along with its name.
            Assert.Equal(sales.Id, first.dtBooks.Rows(0)("cve_bloq"))
        End Using
    End Sub
#End Region
End Class
