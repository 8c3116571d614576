Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports DevExpress.XtraBars
Imports LORVAVEX.PROCNASA
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' The eBOOK administration menu xEBM100012 and the two imports it opens: a book from an Excel or
''' DBF file (frmExcelImportTrad) and a virtual book from a file (frmFileVirtualBook). The menu
''' is opened behind the licence as the main window's F6 does, the entries are clicked, and the wizards
''' are paged with their Next button on small files each test writes. Message boxes and the F4 lookup
''' are answered from a timer (Modals).
''' </summary>
<Collection("SqlServer")>
Public Class EbookMenuAndImportTests
    Implements IDisposable

    Private ReadOnly db As SqlServerFixture
    ''' <summary>
    ''' Captured by the field initializer, which runs before the constructor body switches the
    ''' thread to es-MX, so Dispose can put back the culture the runner had.
    ''' </summary>
    Private ReadOnly m_Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' Every temporary folder NewPath creates is recorded here so Dispose can delete it with its
    ''' files once the test ends.
    ''' </summary>
    Private ReadOnly m_Folders As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this setup runs before every test. The shared
    ''' fixture is pointed at the program's global configuration, and the global user is loaded
    ''' before any form opens.
    ''' </summary>
    Public Sub New(fixture As SqlServerFixture)
        db = fixture
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
        [GLOBAL].gUsuario = Classes.CLS_USUARIO.GetUsuarioByLogin_("LORVAVEX")
        ' The start sets the culture of the Estuder configuration; sheets show dates and numbers in it.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
    End Sub

    ''' <summary>
    ''' Restores the thread culture, then deletes each folder the test created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = m_Culture
        For Each folder As String In m_Folders
            Try
                ' Each deletion is tried on its own and any failure is swallowed, so one folder
                ' that cannot be removed does not keep the later ones from being cleaned up.
                Directory.Delete(folder, True)
            Catch
            End Try
        Next
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' Queries the system database through the configuration's system connection string. Bitacora,
    ''' by contrast, uses the fixture's default connection.
    ''' </summary>
    Private Function Sys(sql As String) As DataTable
        Return db.Query(sql, [GLOBAL].CONFIG.SystemConnectionString)
    End Function

    ''' <summary>
    ''' Each call makes a fresh folder with a GUID in its name, so files from different calls never
    ''' collide even though every file is named "datos" plus the extension. The full path is what
    ''' the import later stores as the kept file's name.
    ''' </summary>
    Private Function NewPath(extension As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "lorvavex-import-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        m_Folders.Add(folder)
        Return Path.Combine(folder, "datos" & extension)
    End Function

    ''' <summary>An Excel 97-2003 workbook (.xls) with one sheet per name, the rows in the sheet named Ventas; cells: String, Double or Date (shown dd/mm/yyyy).</summary>
    Private Function WriteXls(sheets As String(), ParamArray rows As Object()()) As String
        ' Only the sheet named Ventas receives rows; every other name becomes an empty sheet. So
        ' {"Otra", "Ventas"} puts the data on the second sheet, and {"Vacia"} gives a workbook
        ' with no data at all.
        Dim file As String = NewPath(".xls")
        Dim book As New HSSFWorkbook()
        Dim dateStyle As ICellStyle = book.CreateCellStyle()
        ' One shared date style is created once per workbook and reused for every date cell.
        ' Without it the cell would hold only Excel's serial number and read as a plain number.
        dateStyle.DataFormat = book.CreateDataFormat().GetFormat("dd/mm/yyyy")
        For s As Integer = 0 To sheets.Length - 1
            Dim sheet As ISheet = book.CreateSheet(sheets(s))
            If sheets(s) <> "Ventas" Then Continue For
            For r As Integer = 0 To rows.Length - 1
                Dim row As IRow = sheet.CreateRow(r)
                For c As Integer = 0 To rows(r).Length - 1
                    Dim value As Object = rows(r)(c)
                    ' A Nothing entry leaves that cell missing, not empty, so a row can have gaps.
                    If value Is Nothing Then Continue For
                    Dim cell As ICell = row.CreateCell(c)
                    If TypeOf value Is String Then
                        cell.SetCellValue(CStr(value))
                    ElseIf TypeOf value Is Date Then
                        cell.SetCellValue(CDate(value))
                        cell.CellStyle = dateStyle
                    Else
                        ' Anything that is neither String nor Date is stored as a Double, so an
                        ' Integer 20 is written as 20.0. The import later reads it back as 10.5 or
                        ' 20 through the Numero type.
                        cell.SetCellValue(CDbl(value))
                    End If
                Next
            Next
        Next
        ' The workbook lives only in memory until it is written out here; FileMode.Create
        ' overwrites a file already at the path.
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
        Return file
    End Function

    ''' <summary>A dBASE III table: fields (name, type C/N/D, length, decimals) and its records as text.</summary>
    Private Function WriteDbf(fields As (Name As String, Type As Char, Length As Integer, Decimals As Integer)(), ParamArray records As String()()) As String
        ' The record length counts one leading deletion-flag byte plus every field's width. The
        ' header length is the 32-byte file header, 32 bytes per field descriptor and one
        ' terminator byte. For the three fields of 10, 10 and 8 characters used below, that gives
        ' a record length of 29 and a header length of 129.
        Dim file As String = NewPath(".dbf")
        Dim recordLength As Integer = 1 + fields.Sum(Function(f) f.Length)
        Using w As New BinaryWriter(IO.File.Create(file))
            ' The version byte and the three update bytes open the fixed header. They are followed
            ' by the record count as a 4-byte Integer, the two Short lengths, and 20 reserved zero
            ' bytes, which brings the header to 32 bytes.
            w.Write(CByte(3)) : w.Write(CByte(124)) : w.Write(CByte(1)) : w.Write(CByte(1))
            w.Write(records.Length) : w.Write(CShort(32 + 32 * fields.Length + 1)) : w.Write(CShort(recordLength))
            w.Write(New Byte(19) {})
            For Each f In fields
                Dim name As Byte() = Text.Encoding.ASCII.GetBytes(f.Name)
                ' The name slot is 11 bytes, zero-padded after the name. A name longer than 11
                ' ASCII characters does not fit this slot.
                w.Write(name) : w.Write(New Byte(10 - name.Length) {})
                ' Each descriptor is 32 bytes: name (11), type (1), a 4-byte zero Integer written
                ' by Write(0), length (1), decimals (1) and 14 reserved bytes.
                w.Write(CByte(AscW(f.Type))) : w.Write(0) : w.Write(CByte(f.Length)) : w.Write(CByte(f.Decimals)) : w.Write(New Byte(13) {})
            Next
            ' This byte ends the field descriptors; the header-length field written above counts
            ' it as the final +1.
            w.Write(CByte(&HD))
            For Each record In records
                ' Each record starts with a space, which marks it as not deleted.
                w.Write(CByte(AscW(" "c)))
                For i As Integer = 0 To fields.Length - 1
                    Dim value As String = record(i)
                    ' Character fields are left-aligned by padding on the right; numeric and date
                    ' fields are right-aligned by padding on the left. A value longer than its
                    ' field is not cut, so callers must keep values within the declared length,
                    ' for example "20240325" for an 8-wide date.
                    value = If(fields(i).Type = "C"c, value.PadRight(fields(i).Length), value.PadLeft(fields(i).Length))
                    w.Write(Text.Encoding.ASCII.GetBytes(value))
                Next
            Next
            ' The end-of-file marker follows the last record.
            w.Write(CByte(&H1A))
        End Using
        Return file
    End Function

    ''' <summary>The eBOOK administration menu, open behind the licence as F6 opens it.</summary>
    Private Shared Function OpenMenu() As xEBM100012
        ' Show runs the form's Load, and DoEvents lets the queued window messages run before a
        ' test starts clicking entries.
        Dim menu As New xEBM100012
        menu.Show()
        Application.DoEvents()
        Return menu
    End Function

    Private Shared Function Child(Of T As Form)(menu As Form) As T
        ' SingleOrDefault returns Nothing when the menu has no child of that type and throws when
        ' it has more than one. Tests that open a form expect exactly one.
        Return menu.MdiChildren.OfType(Of T)().SingleOrDefault()
    End Function

    ''' <summary>Presses the wizard's Next (or Finish) button.</summary>
    Private Shared Sub NextPage(wizard As DevExpress.XtraWizard.WizardControl)
        ' The button is found by its caption, whichever of Next or Finish the wizard currently
        ' shows. Single throws if no button, or more than one, has that text. Skipping page
        ' contents in Descendants keeps buttons on the pages themselves from matching.
        Dim button As Button = Descendants(wizard).OfType(Of Button)().Single(
            Function(b) b.Text = wizard.NextText OrElse b.Text = wizard.FinishText)
        button.PerformClick()
        ' DoEvents lets the page change, or the form's closing after Finish, take effect before
        ' the test inspects the wizard.
        Application.DoEvents()
    End Sub

    Private Shared Iterator Function Descendants(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            ' A wizard page and everything inside it are skipped together, because Continue For
            ' also skips the recursion into that page.
            If TypeOf c Is DevExpress.XtraWizard.BaseWizardPage Then Continue For
            Yield c
            For Each d As Control In Descendants(c)
                Yield d
            Next
        Next
    End Function

    ''' <summary>Sets a column's name, type and (for a virtual book) key flag in the wizard's column grid (DataGrid2).</summary>
    Private Shared Sub MapColumn(grid As DataGrid, index As Integer, name As String, type As String, Optional include As String = "Incluir", Optional key As String = Nothing)
        ' The grid's DataSource must be a DataView; the index is the row of the source column in
        ' file order, so 0 is the first column of the sheet or table.
        Dim row As DataRowView = CType(grid.DataSource, DataView)(index)
        row("Incluir") = include
        row("Nombre Campo") = name
        row("Tipo") = type
        ' When key is Nothing, the key flag keeps whatever the grid already holds; only the
        ' virtual-book wizard's grid is given one.
        If key IsNot Nothing Then row("Es Llave") = key
        ' EndEdit commits the changes to the row, so the wizard's checks on Next see the new
        ' values.
        row.EndEdit()
    End Sub

    ''' <summary>
    ''' Answers, through a <see cref="ModalAnswerer"/>, the windows the forms open, modal or not: a message box
    ''' is noted and answered OK (Yes for a question), the F4 lookup takes the queued row, the book
    ''' configuration (xEBC100013) is noted and closed; another modal dialog is noted and closed, another
    ''' window that is not modal (the menu and its forms) left alone.
    ''' </summary>
    Private NotInheritable Class Modals
        Implements IDisposable
        Private ReadOnly m_Answerer As ModalAnswerer
        ''' <summary>
        ''' Each F4 lookup takes the next queued pair, a column and the value to pick in it, so a
        ''' pick must be enqueued before the key that opens the lookup is pressed.
        ''' </summary>
        Public ReadOnly Picks As New Queue(Of (Column As String, Value As String))
        ''' <summary>
        ''' Entries have the form "book text: checked keys", with the keys joined by commas, one
        ''' entry per configuration window shown.
        ''' </summary>
        Public BookConfigurations As New List(Of String)

        Public Sub New()
            ' includeNonModal makes the answerer also pass windows that are not modal to Answer,
            ' so the book configuration and other forms are seen too.
            m_Answerer = New ModalAnswerer(AddressOf Answer, includeNonModal:=True)
        End Sub

        ''' <summary>The texts of the message boxes and the type names of the other dialogs, in order.</summary>
        Public ReadOnly Property Messages As List(Of String)
            Get
                Return m_Answerer.Messages
            End Get
        End Property

        Private Function Answer(f As Form) As Boolean
            If TypeOf f Is Forms.Generic.FRM_AyudaF4 Then
                ' When nothing is queued, an empty column and value are passed instead.
                Dim wanted = If(Picks.Count > 0, Picks.Dequeue(), (Column:="", Value:=""))
                ModalAnswerer.Pick(DirectCast(f, Forms.Generic.FRM_AyudaF4), wanted.Column, wanted.Value)
            ElseIf TypeOf f Is MINETRA.WinForms.eBOOK.Forms.xEBC100013 Then
                Dim configuration = DirectCast(f, MINETRA.WinForms.eBOOK.Forms.xEBC100013)
                ' The book text and the checked key columns are read before Aceptar is pressed, so
                ' the test can check which keys the wizard set for the new book.
                BookConfigurations.Add(configuration.txtBook.Text & ": " & String.Join(",", configuration.lstKeys.CheckedItems.Cast(Of String)))
                configuration.btnAceptar.PerformClick()
            ElseIf ModalAnswerer.AnswerOkOrYes(f) Then
                ' A message box: its text is in Messages already.
            ElseIf f.Modal Then
                ' Another dialog (the forms of the main window's keys): noted and closed.
                Messages.Add(f.GetType().Name)
                ' This is the only branch that returns False; the Salir test's own answer function
                ' likewise returns False for a window it does not handle.
                Return False
            End If
            Return True
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing the answerer stops it from answering windows once the test's Using block
            ' ends.
            m_Answerer.Dispose()
        End Sub
    End Class
#End Region

#Region "xEBM100012"
    <Fact>
    Public Sub MenuEntriesOpenTheFormsOfTheirCodesAndLogTheEntry()
        ' The bitácora is shared by every test in the collection, so only the entries logged after
        ' this count are examined.
        Dim logged As Integer = Bitacora().Count
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            Dim entries As New Dictionary(Of BarItem, Type) From {
                {menu.mnuDC_ExcelImportBarButtonItem, GetType(eBOOK.frmExcelImportTrad)},
                {menu.NewVirtualBookExcelBarButtonItem, GetType(eBOOK.frmFileVirtualBook)},
                {menu.mnuDG_FormulaRecalculationBarButtonItem, GetType(eBOOK.EP150010)},
                {menu.AccountConsolidationBarButtonItem, GetType(eBOOK.frmConsolidation)},
                {menu.mnuABG_TaskListsBarButtonItem, GetType(ESTUDER.xESC270010)}}
            For Each entry In entries
                entry.Key.PerformClick()
                Application.DoEvents()
                ' Single requires each entry to open exactly one MDI child; closing and disposing
                ' it below keeps the next iteration's Single from seeing it.
                Dim opened As Form = menu.MdiChildren.Single()
                Assert.IsType(entry.Value, opened)
                opened.Close()
                opened.Dispose()
            Next
            ' These five entries open their forms without any message box or dialog.
            Assert.Empty(modals.Messages)
            ' The codes are sorted before the comparison, so the order of the clicks does not
            ' matter; each of the five entries logs one code.
            Assert.Equal({"ABAB", "ABG", "DC", "DG", "EA"}, Codes(logged).OrderBy(Function(c) c))

            ' The book updates (DD, DF) and the forms of the main window's keys open as its dialogs.
            menu.mnuDF_BookUpdateFromBookBarButtonItem.PerformClick()
            menu.GeneralConfigBarButtonItem.PerformClick()
            menu.UserConfigurationBarButtonItem.PerformClick()
            menu.MenuConfigurationBarButtonItem.PerformClick()
            menu.MenuPermisionsBarButtonItem.PerformClick()
            ' These entries open modal dialogs that Modals closes, so only their type names
            ' appear, in the order of the clicks.
            Assert.Equal({"frmUpdateBookFromBook", "xGeneralConfiguration", "xUsers", "xESC100013", "xESC100015"}, modals.Messages)
            ' Cleared so that the next assertion sees only the message of the next click.
            modals.Messages.Clear()

            ' An entry whose form is not part of this program says so.
            menu.TemplateConfigurationBarButtonItem.PerformClick()
            Assert.Empty(menu.MdiChildren)
            Assert.Equal({"La opción AAA no se encuentra en esta versión del programa."}, modals.Messages)
            ' The entry is still logged with its code and handler name even though no form opens.
            Assert.Contains("Entra a Opcion eBOOK: AAA (TemplateConfigurationBarButtonItem_ItemClick)", Bitacora())

            menu.ExitBarButtonItem.PerformClick()
            Application.DoEvents()
            ' Salir hides the menu rather than leaving it visible; the Using block then disposes
            ' it.
            Assert.False(menu.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub EveryMenuEntryWithAHandlerRunsItsOwnCode()
        Dim logged As Integer = Bitacora().Count
        Dim clicked As Integer = 0
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            ' Every button the menus link, but Salir and the four unnamed buttons that have no handler.
            Dim unjoined As String() = {"ExitBarButtonItem", "BarButtonItem1", "BarButtonItem2", "BarButtonItem4", "BarButtonItem5"}
            ' ToList takes a snapshot of the matching buttons before any handler runs. The five
            ' names excluded here are Salir and the buttons without a handler.
            For Each item As BarButtonItem In menu.RibbonControl.Items.OfType(Of BarButtonItem)().Where(Function(i) Not unjoined.Contains(i.Name)).ToList()
                item.PerformClick()
                Application.DoEvents()
                clicked += 1
                ' Any MDI child the click opened is closed before the next click; dialog entries
                ' are closed by Modals instead.
                For Each opened As Form In menu.MdiChildren
                    opened.Close()
                    opened.Dispose()
                Next
            Next
            Assert.Equal(68, clicked)
        End Using
        Dim logCodes As List(Of String) = Codes(logged)
        ' Each of the 68 clicks logs a code no other click logs, so the number of distinct codes
        ' equals the number of clicks. A handler that logged another entry's code would make the
        ' count smaller.
        Assert.Equal(clicked, logCodes.Distinct().Count())
        Assert.Contains("ABQ", logCodes)
        Assert.Contains("GAL", logCodes)
    End Sub

    <Fact>
    Public Sub SalirClosesTheBookUpdateFromExcelOpenedFromTheMenu()
        Dim shown As Integer = 0
        ' Salir is pressed the first time the update is seen; seen again, it is closed and the test fails.
        Using salir As New ModalAnswerer(Function(f)
                                             ' Only the Excel book update is handled; every other
                                             ' window gets False.
                                             If TypeOf f IsNot eBOOK.frmUpdateExcel Then Return False
                                             shown += 1
                                             ' Salir is pressed only the first time the form is
                                             ' seen. If it appeared a second time, the function
                                             ' would return False and shown would reach 2, failing
                                             ' the assertion after the block.
                                             If shown = 1 Then DirectCast(f, eBOOK.frmUpdateExcel).btnSalir1.PerformClick()
                                             Return shown = 1
                                         End Function), menu As xEBM100012 = OpenMenu()
            menu.mnuDD_BookUpdateFromExcelBarButtonItem.PerformClick()
            ' The update opens as a dialog, not as an MDI child, so the menu has no children after
            ' it is closed.
            Assert.Empty(menu.MdiChildren)
        End Using
        Assert.Equal(1, shown)
    End Sub

    ''' <summary>The descriptions of the eBOOK menu's bitácora entries.</summary>
    Private Function Bitacora() As List(Of String)
        ' Uses the fixture's default connection, not the system connection that Sys uses.
        Return db.Query("SELECT DESCRIPCION FROM dbBITACORA WHERE DESCRIPCION LIKE 'Entra a Opcion eBOOK:%'").Rows.
            Cast(Of DataRow).Select(Function(r) r(0).ToString).ToList()
    End Function

    ''' <summary>The option codes of the entries logged after the first skip ones.</summary>
    Private Function Codes(skip As Integer) As List(Of String)
        ' The prefix "Entra a Opcion eBOOK: " is 22 characters, so the code runs from index 22 up
        ' to " (". For "Entra a Opcion eBOOK: AAA (TemplateConfigurationBarButtonItem_ItemClick)",
        ' " (" is at 25, and the substring of length 3 is "AAA".
        Return Bitacora().Skip(skip).Select(Function(d) d.Substring(22, d.IndexOf(" (") - 22)).ToList()
    End Function
#End Region

#Region "frmExcelImportTrad"
    <Fact>
    Public Sub ExcelImportCreatesABookThenAddsAndReplacesItsRows()
        ' The data goes to Ventas, the first of the two sheets; 20 is written as a Double and the
        ' dates with the dd/mm/yyyy style.
        Dim file As String = WriteXls({"Ventas", "Otra"},
                                      {"A-01", 10.5, New Date(2024, 3, 25), "Norte"},
                                      {"B-02", 20, New Date(2024, 12, 1), "Sur"})
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            menu.mnuDC_ExcelImportBarButtonItem.PerformClick()
            Dim import = Child(Of eBOOK.frmExcelImportTrad)(menu)
            Assert.NotNull(import)
            ' The first Next leaves the opening page; the file name is set on the page reached
            ' next.
            NextPage(import.WizardControl1)
            import.txtFileName.Text = file
            NextPage(import.WizardControl1)
            ' Both sheet names are listed, in workbook order, including the empty one.
            Assert.Equal({"Ventas", "Otra"}, import.lstSheet.Items.Cast(Of String))
            NextPage(import.WizardControl1)
            MapColumn(import.DataGrid2, 0, "CLAVE", "Clave")
            MapColumn(import.DataGrid2, 1, "IMPORTE", "Numero")
            MapColumn(import.DataGrid2, 2, "FECHA", "Fecha")
            MapColumn(import.DataGrid2, 3, "ZONA", "Texto")
            NextPage(import.WizardControl1)
            import.txtBookName.Text = "VENTAS DESDE EXCEL"
            ' Asks the import to keep the original file with the book; it is checked in
            ' dbFILEATTACH below.
            import.chkKeepOriginal.Checked = True
            NextPage(import.WizardControl1)
            ' Finishing successfully closes and disposes the wizard. The collected messages are
            ' shown if it stayed open, so a failure explains itself.
            Assert.True(import.IsDisposed, String.Join(" | ", modals.Messages))
        End Using
        Dim book As DataRow = Sys("SELECT CVE_BLOQ, EXCEL, FOL_ACT, CVE_DOC FROM dbCONF_BLOQ WHERE DES_BLOQ = 'VENTAS DESDE EXCEL'").Rows(0)
        Dim id As Integer = CInt(book("CVE_BLOQ"))
        ' The header table's name is dbENC followed by the book's id, as dbMAESTRA confirms below.
        Dim rows As DataTable = Sys("SELECT CLAVE, IMPORTE, FECHA, ZONA, NUM_DOC, USUARIO FROM dbENC" & id & " ORDER BY CVE_ENC")
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal("A-01", rows.Rows(0)("CLAVE").ToString.Trim)
        Assert.Equal(10.5, CDbl(rows.Rows(0)("IMPORTE")))
        Assert.Equal(New Date(2024, 3, 25), CDate(rows.Rows(0)("FECHA")))
        Assert.Equal(New Date(2024, 12, 1), CDate(rows.Rows(1)("FECHA")))
        Assert.Equal("Sur", rows.Rows(1)("ZONA").ToString)
        ' NUM_DOC of the first row equals the lowest CVE_ENC of the table.
        Assert.Equal(rows.Rows(0)("NUM_DOC"), Sys("SELECT MIN(CVE_ENC) FROM dbENC" & id).Rows(0)(0))
        Assert.Equal("LORVAVEX", rows.Rows(0)("USUARIO").ToString.Trim)
        ' The header table's columns carry the types chosen; the template has one field per column.
        Assert.Equal({GetType(String), GetType(Double), GetType(Date), GetType(String)},
                     rows.Columns.Cast(Of DataColumn).Take(4).Select(Function(c) c.DataType))
        Assert.Equal({"CLAVE", "NUMERO", "FECHA", "TEXTO"}, Sys("SELECT TIPOCAMPO FROM dbDOC_NUM03 WHERE CVE_DOC = " & CInt(book("CVE_DOC")) & " ORDER BY TABINDEX").
                     Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString.Trim))
        Assert.True(CBool(book("EXCEL")))
        ' FOL_ACT is 2 after the two imported rows.
        Assert.Equal(2, CInt(book("FOL_ACT")))
        Assert.Equal("dbENC" & id, Sys("SELECT TAB_ENC FROM dbMAESTRA WHERE CVE_BLOQ = " & id).Rows(0)(0).ToString.Trim)
        Assert.Equal("Ventas", Sys("SELECT WORKSHEETNAME FROM dbCONF_IMPORT WHERE BOOKCODE = " & id).Rows(0)(0).ToString)
        ' The original file is kept with the book.
        Dim kept As DataRow = Sys("SELECT FILENAME, CONTENTTYPE, FILEDATA FROM dbFILEATTACH WHERE PROGRAMSEC = 'dbCONF_BLOQ' AND IDSEC = " & id).Rows(0)
        ' FILENAME holds the full path written by NewPath, and CONTENTTYPE holds the extension.
        Assert.Equal({file, ".xls"}, {kept(0).ToString, kept(1).ToString})
        Assert.Equal(IO.File.ReadAllBytes(file), CType(kept(2), Byte()))

        ' Again into the same book with its saved configuration: the rows are added; with the erase option they replace the old ones.
        Dim more As String = WriteXls({"Otra", "Ventas"}, {"C-03", 5, New Date(2025, 1, 31), "Este"})
        Assert.Contains("Book 'VENTAS DESDE EXCEL' actualizado correctamente", UpdateBook("VENTAS DESDE EXCEL", more, zap:=False).Last())
        ' Without the erase option, the new row follows the two existing ones.
        Assert.Equal({"A-01", "B-02", "C-03"}, Sys("SELECT CLAVE FROM dbENC" & id & " ORDER BY CVE_ENC").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString.Trim))
        Assert.Contains("Book 'VENTAS DESDE EXCEL' actualizado correctamente", UpdateBook("VENTAS DESDE EXCEL", more, zap:=True).Last())
        rows = Sys("SELECT CLAVE, IMPORTE, FECHA FROM dbENC" & id)
        ' With the erase option, only the row of the second file remains.
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(New Object() {"C-03", 5.0, New Date(2025, 1, 31)}, {rows.Rows(0)(0).ToString.Trim, rows.Rows(0)(1), rows.Rows(0)(2)})
        ' FOL_ACT keeps counting across the imports even when rows are erased: 2 after the first
        ' import, 3 after the added row, 4 after the replacing import.
        Assert.Equal(4, CInt(Sys("SELECT FOL_ACT FROM dbCONF_BLOQ WHERE CVE_BLOQ = " & id).Rows(0)(0)))
    End Sub

    ''' <summary>Runs the import in "Actualizar book existente" mode: the book is picked with F4, its saved sheet and columns are used.</summary>
    Private Function UpdateBook(name As String, file As String, zap As Boolean) As List(Of String)
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            menu.mnuDC_ExcelImportBarButtonItem.PerformClick()
            Dim import = Child(Of eBOOK.frmExcelImportTrad)(menu)
            NextPage(import.WizardControl1)
            import.rdoUpdateBook.Checked = True
            ' Enqueued before F4 is pressed, so the lookup that opens picks the row whose DES_BLOQ
            ' is the book's name.
            modals.Picks.Enqueue(("DES_BLOQ", name))
            MainWindowData.PressKey(import.txtBook, Keys.F4)
            ' The lookup fills txtBook with the chosen book; if it did not, the messages collected
            ' so far are shown.
            Assert.True(name = import.txtBook.Text, String.Join(" | ", modals.Messages))
            import.chkApplyZap.Checked = zap
            import.txtFileName.Text = file
            NextPage(import.WizardControl1)
            ' The sheet saved with the book is selected in the new file.
            Assert.Equal("Ventas", import.lstSheet.SelectedItem)
            NextPage(import.WizardControl1)
            Assert.False(import.GroupBox8.Enabled)
            NextPage(import.WizardControl1)
            Assert.True(name = import.txtBookName.Text, String.Join(" | ", modals.Messages))
            NextPage(import.WizardControl1)
            ' A failed import keeps the wizard on its last step.
            If Not import.IsDisposed Then Assert.Same(import.Paso4WizardPage, import.WizardControl1.SelectedPage)
            ' The caller looks at the last message for the import's result.
            Return modals.Messages
        End Using
    End Function

    ''' <summary>Opens the Excel import from the menu and pages it to the column grid of the file's first sheet.</summary>
    Private Shared Function ImportToColumns(menu As xEBM100012, file As String) As eBOOK.frmExcelImportTrad
        menu.mnuDC_ExcelImportBarButtonItem.PerformClick()
        Dim import = Child(Of eBOOK.frmExcelImportTrad)(menu)
        ' Three Next presses lead from the opening page, through the file and sheet pages, to the
        ' column grid with the default sheet selection.
        NextPage(import.WizardControl1)
        import.txtFileName.Text = file
        NextPage(import.WizardControl1)
        NextPage(import.WizardControl1)
        Return import
    End Function

    <Fact>
    Public Sub ExcelImportMakesABookFromADbfTable()
        Dim file As String = WriteDbf({("CLIENTE", "C"c, 10, 0), ("SALDO", "N"c, 10, 2), ("ALTA", "D"c, 8, 0)},
                                      {"C1", "100.50", "20240325"}, {"C2", "-7.25", "20241201"})
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            Dim import = ImportToColumns(menu, file)
            ' A DBF table has no sheets, so the list offers the single entry "Default".
            Assert.Equal({"Default"}, import.lstSheet.Items.Cast(Of String))
            MapColumn(import.DataGrid2, 0, "CLIENTE", "Clave")
            MapColumn(import.DataGrid2, 1, "SALDO", "Numero")
            MapColumn(import.DataGrid2, 2, "ALTA", "Fecha")
            NextPage(import.WizardControl1)
            import.txtBookName.Text = "CLIENTES DBF"
            NextPage(import.WizardControl1)
            Assert.True(import.IsDisposed, String.Join(" | ", modals.Messages))
        End Using
        Dim id As Integer = MINETRA.CoreFoundation.eBook.CLS_BLOQUE.getBookIdFromName("CLIENTES DBF")
        Assert.Equal({"C1 100.5 25/03/2024", "C2 -7.25 01/12/2024"}, Sys("SELECT CLIENTE, SALDO, ALTA FROM dbENC" & id & " ORDER BY CVE_ENC").Rows.Cast(Of DataRow).
                     Select(Function(r) r(0).ToString.Trim & " " & CDbl(r(1)).ToString(CultureInfo.InvariantCulture) & " " & CDate(r(2)).ToString("dd/MM/yyyy")))
    End Sub

    <Fact>
    Public Sub ExcelImportRefusesDuplicateAndReservedColumnNamesAndABookNameInUse()
        Dim file As String = WriteXls({"Ventas"}, {"A", 1, "x"})
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            Dim import = ImportToColumns(menu, file)
            MapColumn(import.DataGrid2, 0, "Total", "Texto")
            ' "Total" and "TOTAL" differ only in case and are still refused as a repeated name, so
            ' the wizard stays on the column page.
            MapColumn(import.DataGrid2, 1, "TOTAL", "Numero")
            NextPage(import.WizardControl1)
            Assert.Same(import.Paso3WizardPage, import.WizardControl1.SelectedPage)
            Assert.Contains("El nombre de la columna 'Total' esta repetido", modals.Messages.Last())

            ' NUM_DOC is a column every book's header table already has, as the first import
            ' showed.
            MapColumn(import.DataGrid2, 1, "NUM_DOC", "Numero")
            NextPage(import.WizardControl1)
            Assert.Same(import.Paso3WizardPage, import.WizardControl1.SelectedPage)
            Assert.Contains("'NUM_DOC' es reservado", modals.Messages.Last())

            ' A name with spaces becomes one with underscores; a book name in use stops the wizard on its last page.
            MapColumn(import.DataGrid2, 1, "Importe neto", "Numero")
            NextPage(import.WizardControl1)
            ' The wizard replaced the space with an underscore in the grid itself before moving
            ' on.
            Assert.Equal("Importe_neto", CType(import.DataGrid2.DataSource, DataView)(1)("Nombre Campo"))
            Dim existing As New MINETRA.CoreFoundation.eBook.CLS_BLOQUE With {.DES_BLOQ = "BOOK EN USO"}
            ' insert returns the new book's id, so a value above zero means the name is now taken.
            Assert.True(existing.insert() > 0)
            import.txtBookName.Text = "BOOK EN USO"
            NextPage(import.WizardControl1)
            Assert.Same(import.Paso4WizardPage, import.WizardControl1.SelectedPage)
            Assert.Contains("Ya existe un book con ese mismo nombre", modals.Messages.Last())
            ' The refused wizard created no second book of that name.
            Assert.Equal(1, CInt(Sys("SELECT COUNT(*) FROM dbCONF_BLOQ WHERE DES_BLOQ = 'BOOK EN USO'").Rows(0)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub ExcelImportStopsAtAMissingFileAndAnEmptySheet()
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            menu.mnuDC_ExcelImportBarButtonItem.PerformClick()
            Dim import = Child(Of eBOOK.frmExcelImportTrad)(menu)
            NextPage(import.WizardControl1)
            ' A GUID in the name makes sure no file has that path.
            import.txtFileName.Text = Path.Combine(Path.GetTempPath(), "no-existe-" & Guid.NewGuid().ToString("N") & ".xls")
            NextPage(import.WizardControl1)
            ' A missing file keeps the wizard on its first page.
            Assert.Same(import.Paso1WizardPage, import.WizardControl1.SelectedPage)
            Assert.Contains(modals.Messages, Function(m) m.Contains("no existe"))

            ' A workbook whose sheet holds nothing: its grid has no column to include.
            import.txtFileName.Text = WriteXls({"Vacia"})
            NextPage(import.WizardControl1)
            NextPage(import.WizardControl1)
            ' The file and sheet pages are passed; leaving the column page fails because the empty
            ' sheet gives no column to include.
            NextPage(import.WizardControl1)
            Assert.Same(import.Paso3WizardPage, import.WizardControl1.SelectedPage)
            Assert.Contains("Debe incluir por lo menos una columna", modals.Messages.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ExcelImportIntoABookWhoseSheetGainedAColumnAddsTheConfiguredColumns()
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            Dim import = ImportToColumns(menu, WriteXls({"Ventas"}, {"K1", 3}))
            MapColumn(import.DataGrid2, 0, "CLAVE", "Clave")
            MapColumn(import.DataGrid2, 1, "CANTIDAD", "Numero")
            NextPage(import.WizardControl1)
            import.txtBookName.Text = "BOOK CON COLUMNA NUEVA"
            NextPage(import.WizardControl1)
            Assert.True(import.IsDisposed, String.Join(" | ", modals.Messages))
        End Using
        ' The second file has a third column the book was not configured with; the update keeps
        ' only the saved CLAVE and CANTIDAD.
        Dim more As String = WriteXls({"Ventas"}, {"K2", 4, "columna agregada"})
        Assert.Contains("actualizado correctamente", UpdateBook("BOOK CON COLUMNA NUEVA", more, zap:=False).Last())
        Dim id As Integer = MINETRA.CoreFoundation.eBook.CLS_BLOQUE.getBookIdFromName("BOOK CON COLUMNA NUEVA")
        ' The added column's text appears nowhere; both rows have just their two configured
        ' columns.
        Assert.Equal({"K1 3", "K2 4"}, Sys("SELECT CLAVE, CANTIDAD FROM dbENC" & id & " ORDER BY CVE_ENC").Rows.Cast(Of DataRow).
                     Select(Function(r) r(0).ToString.Trim & " " & r(1).ToString))
        ' Rows the server refuses are an error, not a book updated: here its header table is gone.
        Sys("DROP TABLE dbENC" & id)
        Dim messages As List(Of String) = UpdateBook("BOOK CON COLUMNA NUEVA", more, zap:=False)
        Assert.Contains(messages, Function(m) m.Contains("No fue posible grabar los renglones"))
        Assert.DoesNotContain(messages, Function(m) m.Contains("actualizado correctamente"))
    End Sub
    <Fact>
    Public Sub ExcelImportOffersNoVirtualBookToUpdate()
        For Each book In {(Name:="LIBRO CON IMPORTACION", Virtual:=0), (Name:="LIBRO VIRTUAL CON IMPORTACION", Virtual:=1)}
            ' The two books differ only in BOOKVIRTUAL, and each has a dbCONF_IMPORT row, so only
            ' the virtual flag can decide whether the lookup offers it.
            Sys($"INSERT INTO dbCONF_BLOQ (DES_BLOQ, BOOKVIRTUAL, CVE_DOC) VALUES ('{book.Name}', {book.Virtual}, 1)")
            Sys($"INSERT INTO dbCONF_IMPORT (BOOKCODE) SELECT CVE_BLOQ FROM dbCONF_BLOQ WHERE DES_BLOQ = '{book.Name}'")
        Next
        Dim offered As New List(Of String)
        Using lookup As New ModalAnswerer(Function(f)
                                              ' The lookup's grid rows are bound to DataRowViews,
                                              ' so each book name is read from its DES_BLOQ field.
                                              If TypeOf f Is Forms.Generic.FRM_AyudaF4 Then offered.AddRange(DirectCast(f, Forms.Generic.FRM_AyudaF4).grdLista.Rows.
                                                  Cast(Of DataGridViewRow).Select(Function(r) DirectCast(r.DataBoundItem, DataRowView)("DES_BLOQ").ToString))
                                              ' Returning False for every window means no row is
                                              ' picked; only the offered names are noted.
                                              Return False
                                          End Function), menu As xEBM100012 = OpenMenu()
            menu.mnuDC_ExcelImportBarButtonItem.PerformClick()
            Dim import = Child(Of eBOOK.frmExcelImportTrad)(menu)
            NextPage(import.WizardControl1)
            import.rdoUpdateBook.Checked = True
            MainWindowData.PressKey(import.txtBook, Keys.F4)
        End Using
        Assert.Contains("LIBRO CON IMPORTACION", offered)
        Assert.DoesNotContain("LIBRO VIRTUAL CON IMPORTACION", offered)
    End Sub
#End Region

#Region "frmFileVirtualBook"
    <Fact>
    Public Sub VirtualBookFromADbfFileHasItsTablesKeyColumnsAndConfiguration()
        ' A template made on its own (as the template configuration does) keeps template and book keys apart.
        Assert.True(New MINETRA.CoreFoundation.eBook.CLS_PLANTILLA With {.DESC_DOC = "PLANTILLA SUELTA"}.insert() > 0)
        Dim file As String = WriteDbf({("CLIENTE", "C"c, 10, 0), ("NOMBRE", "C"c, 30, 0), ("SALDO", "N"c, 10, 2), ("ALTA", "D"c, 8, 0)},
                                      {"C1", "Ana", "100.50", "20240325"}, {"C2", "Luis", "7.00", "20241201"})
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            menu.NewVirtualBookExcelBarButtonItem.PerformClick()
            Dim wizard = Child(Of eBOOK.frmFileVirtualBook)(menu)
            Assert.NotNull(wizard)
            NextPage(wizard.WizardControl1)
            wizard.txtTemplate.Text = "CLIENTES VIRTUAL"
            wizard.txtFileName.Text = file
            ' The book name goes in txtTemplate; the next page is reached only if the name is free
            ' and the file exists.
            NextPage(wizard.WizardControl1)
            Assert.Equal({"Default"}, wizard.lstSheet.Items.Cast(Of String))
            NextPage(wizard.WizardControl1)
            ' The grid starts with the DBF field names as column names, in table order.
            Assert.Equal({"CLIENTE", "NOMBRE", "SALDO", "ALTA"}, CType(wizard.DataGrid2.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("Nombre Campo").ToString))
            ' CLIENTE is marked as the key with "SI"; NOMBRE is left as the grid set it and is
            ' stored as text with no key.
            MapColumn(wizard.DataGrid2, 0, "CLIENTE", "Clave", key:="SI")
            MapColumn(wizard.DataGrid2, 2, "SALDO", "Numero")
            MapColumn(wizard.DataGrid2, 3, "ALTA", "Fecha")
            NextPage(wizard.WizardControl1)
            Assert.True(wizard.IsDisposed, String.Join(" | ", modals.Messages))
            Dim id As Integer = CInt(Sys("SELECT CVE_BLOQ FROM dbCONF_BLOQ WHERE DES_BLOQ = 'CLIENTES VIRTUAL'").Rows(0)(0))
            ' The success message reports the new book's numeric id.
            Assert.Contains(modals.Messages, Function(m) m.Contains("Su clave numerica es: " & id))
            ' The book configuration opened for the new book, with its key column, and indexed it.
            Assert.Equal({id & " - CLIENTES VIRTUAL (book virtual): CLIENTE"}, modals.BookConfigurations)
        End Using

        Dim book As DataRow = Sys("SELECT CVE_BLOQ, BOOKVIRTUAL, FOL_ACT, CVE_DOC FROM dbCONF_BLOQ WHERE DES_BLOQ = 'CLIENTES VIRTUAL'").Rows(0)
        Dim bookId As Integer = CInt(book("CVE_BLOQ")), templateId As Integer = CInt(book("CVE_DOC"))
        Assert.True(CBool(book("BOOKVIRTUAL")))
        ' FOL_ACT is 1 even though the header table has no rows: the virtual wizard creates the
        ' tables but copies no records.
        Assert.Equal(1, CInt(book("FOL_ACT")))
        Assert.Equal(1, CInt(Sys("SELECT PLANTILLACOMUN FROM dbCONF_DOC WHERE CVE_DOC = " & templateId).Rows(0)(0)))
        Dim master As DataRow = Sys("SELECT ID_DOC, TAB_ENC, TAB_DET FROM dbMAESTRA WHERE CVE_BLOQ = " & bookId).Rows(0)
        ' A virtual book's tables are named dbENCV and dbDETV followed by the book's id, and
        ' ID_DOC points to its template.
        Assert.Equal(New Object() {templateId, "dbENCV" & bookId, "dbDETV" & bookId}, {CInt(master(0)), master(1).ToString.Trim, master(2).ToString.Trim})
        Dim header As DataTable = Sys("SELECT CLIENTE, NOMBRE, SALDO, ALTA FROM dbENCV" & bookId)
        Assert.Equal({GetType(String), GetType(String), GetType(Double), GetType(Date)}, header.Columns.Cast(Of DataColumn).Select(Function(c) c.DataType))
        Assert.Equal(0, header.Rows.Count)
        Assert.Equal(0, Sys("SELECT * FROM dbDETV" & bookId).Rows.Count)
        Dim keys As DataTable = Sys("SELECT UKEYCOL, UUSE_FILE, UFILE_NAME, UWORK_SHEET FROM dbCONF_TRANSFVIRTUAL WHERE UCVE_BLOQ = " & bookId)
        Assert.Equal(1, keys.Rows.Count)
        ' The key configuration keeps the key column, the use-file flag, the full file path and
        ' the sheet name "Default".
        Assert.Equal(New Object() {"CLIENTE", True, file, "Default"}, keys.Rows(0).ItemArray.Select(Function(v) If(TypeOf v Is String, CStr(v).Trim, v)))
        Dim columns As DataTable = Sys("SELECT COLUMNNAME, ORIGINALNAME, COLUMNTYPE, INCLUDECOLUMN, KEYCOLUMN FROM dbCONF_IMPORT_COL WHERE BOOKCODE = " & bookId & " ORDER BY COLUMNINDEX")
        Assert.Equal({"CLIENTE CLIENTE C I SI", "NOMBRE NOMBRE T I NO", "SALDO SALDO N I NO", "ALTA ALTA F I NO"},
                     columns.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) v.ToString.Trim))))
        Assert.Equal(templateId, CInt(Sys("SELECT TEMPLATECODE FROM dbCONF_IMPORT WHERE BOOKCODE = " & bookId).Rows(0)(0)))
        ' The key index refuses a second row with the same key.
        Sys("INSERT INTO dbENCV" & bookId & " (CLIENTE, NOMBRE) VALUES ('C1', 'Ana')")
        ' The second row repeats the key C1 and must be refused by the index on the key column.
        Assert.ThrowsAny(Of Exception)(Sub() Sys("INSERT INTO dbENCV" & bookId & " (CLIENTE, NOMBRE) VALUES ('C1', 'Otra')"))
    End Sub

    <Fact>
    Public Sub VirtualBookRefusesABookNameInUseAMissingFileAnEmptySheetAndBadColumns()
        ' A book of that name made from a template of another name.
        Dim existing As New MINETRA.CoreFoundation.eBook.CLS_BLOQUE With {.DES_BLOQ = "VIRTUAL EN USO", .CVE_DOC = 1}
        Assert.True(existing.insert() > 0)
        Dim file As String = WriteXls({"Ventas"}, {"A", 1})
        Using modals As New Modals, menu As xEBM100012 = OpenMenu()
            menu.NewVirtualBookExcelBarButtonItem.PerformClick()
            Dim wizard = Child(Of eBOOK.frmFileVirtualBook)(menu)
            Dim pages = wizard.WizardControl1
            NextPage(pages)
            wizard.txtTemplate.Text = "VIRTUAL EN USO"
            wizard.txtFileName.Text = file
            NextPage(pages)
            Assert.Same(wizard.Paso1WizardPage, pages.SelectedPage)
            Assert.Contains("El nombre del Book ya esta siendo usado", modals.Messages.Last())

            wizard.txtTemplate.Text = "VIRTUAL NUEVO"
            wizard.txtFileName.Text = Path.Combine(Path.GetTempPath(), "no-existe-" & Guid.NewGuid().ToString("N") & ".dbf")
            NextPage(pages)
            Assert.Same(wizard.Paso1WizardPage, pages.SelectedPage)
            Assert.Contains("no existe", modals.Messages.Last())

            ' A workbook that can't be read: its header and nothing else.
            Dim broken As String = Path.Combine(Path.GetTempPath(), "rota-" & Guid.NewGuid().ToString("N") & ".xls")
            ' The file holds the eight bytes shown followed by 100 zero bytes; the wizard cannot
            ' list its sheets.
            IO.File.WriteAllBytes(broken, New Byte() {&HD0, &HCF, &H11, &HE0, &HA1, &HB1, &H1A, &HE1}.Concat(New Byte(99) {}).ToArray())
            wizard.txtFileName.Text = broken
            NextPage(pages)
            Assert.Same(wizard.Paso1WizardPage, pages.SelectedPage)
            Assert.Contains("No es posible obtener la lista de Hojas de Trabajo", modals.Messages.Last())
            IO.File.Delete(broken)

            ' A workbook with no data gets past the file and sheet pages but has no column to
            ' include on the column page.
            wizard.txtFileName.Text = WriteXls({"Vacia"})
            NextPage(pages)
            NextPage(pages)
            NextPage(pages)
            Assert.Same(wizard.Paso3WizardPage, pages.SelectedPage)
            Assert.Contains("Debe incluir por lo menos una columna", modals.Messages.Last())

            ' Setting SelectedPage goes back to the first page, so the valid file can be loaded
            ' again.
            pages.SelectedPage = wizard.Paso1WizardPage
            wizard.txtFileName.Text = file
            NextPage(pages)
            NextPage(pages)
            ' The key flag "NO" leaves the grid with no key column, so the checks that follow can
            ' be told apart.
            MapColumn(wizard.DataGrid2, 0, "Clave", "Clave", key:="NO")
            MapColumn(wizard.DataGrid2, 1, "select", "Numero")
            NextPage(pages)
            Assert.Same(wizard.Paso3WizardPage, pages.SelectedPage)
            ' The reserved name is reported first, even though there is also no key column.
            Assert.Contains("'select' es reservado", modals.Messages.Last())
            MapColumn(wizard.DataGrid2, 1, "CLAVE", "Numero")
            NextPage(pages)
            Assert.Same(wizard.Paso3WizardPage, pages.SelectedPage)
            ' With the reserved name gone, the missing key is reported before the repeated name
            ' "Clave"/"CLAVE".
            Assert.Contains("Debe incluir por lo menos una columna llave", modals.Messages.Last())
            MapColumn(wizard.DataGrid2, 0, "Clave", "Clave", key:="SI")
            NextPage(pages)
            Assert.Same(wizard.Paso3WizardPage, pages.SelectedPage)
            ' Once the key is set, the names differing only in case are refused as repeated.
            Assert.Contains("El nombre de la columna 'Clave' esta repetido", modals.Messages.Last())
        End Using
        ' None of the refused attempts left a book named VIRTUAL NUEVO.
        Assert.Equal(0, Sys("SELECT * FROM dbCONF_BLOQ WHERE DES_BLOQ = 'VIRTUAL NUEVO'").Rows.Count)
    End Sub
#End Region

End Class
