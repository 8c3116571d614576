Imports System.Globalization
Imports System.IO
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>
    ''' Helpers of the Excel/DBF import forms: picking and checking the file, reading a DBF table,
    ''' column letters, control totals and SQL text escaping.
    ''' </summary>
    Public Class CLS_EXCEL_SUPPORT

        ''' <summary>
        ''' True when the file named in the control's Text exists; size receives its length. When it
        ''' does not, the user is told and the control gets the focus.
        ''' </summary>
        Public Shared Function ValidaArchivoExista(ByVal fileControl As Control, ByRef size As Long) As Boolean
            Dim fileName As String = If(fileControl Is Nothing, "", fileControl.Text.Trim())
            If fileName.Length > 0 AndAlso File.Exists(fileName) Then
                size = New FileInfo(fileName).Length
                Return True
            End If
            size = 0
            MessageBox.Show("El archivo '" & fileName & "' no existe. Favor de verificar.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            If fileControl IsNot Nothing AndAlso fileControl.CanFocus Then fileControl.Focus()
            Return False
        End Function

        ''' <summary>
        ''' True for an Excel 97-2003 workbook (.xls) or a DBF table (.dbf). When the file exists its
        ''' first bytes must match the format too.
        ''' </summary>
        Public Shared Function isValidExcelOrDbfFile(ByVal fileName As String) As Boolean
            fileName = If(fileName, "").Trim()
            Dim extension As String = Path.GetExtension(fileName).ToUpperInvariant()
            If extension <> ".XLS" AndAlso extension <> ".DBF" Then Return False
            If Not File.Exists(fileName) Then Return True
            Try
                Dim header(7) As Byte
                Dim read As Integer
                Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    read = stream.Read(header, 0, header.Length)
                End Using
                If extension = ".XLS" Then
                    ' A compound document (BIFF8), or an Open XML workbook (zip) saved under .xls.
                    Return (read >= 8 AndAlso header(0) = &HD0 AndAlso header(1) = &HCF AndAlso header(2) = &H11 AndAlso header(3) = &HE0) OrElse
                           (read >= 4 AndAlso header(0) = &H50 AndAlso header(1) = &H4B AndAlso header(2) = 3 AndAlso header(3) = 4)
                End If
                ' dBASE version byte: bits 0-2 hold the level (3 for dBASE III and later, 2 for FoxBase).
                Return read >= 8 AndAlso ((header(0) And 7) = 3 OrElse (header(0) And 7) = 2 OrElse header(0) = &H30 OrElse header(0) = &H31)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Asks the user for an Excel or DBF file; "" when the dialog is cancelled.</summary>
        Public Shared Function getFileNameFromUser(ByVal initialDirectory As String, ByVal title As String) As String
            Using dialog As New OpenFileDialog()
                dialog.Filter = "Excel 97-2003 o DBF (*.xls;*.dbf)|*.xls;*.dbf|Excel 97-2003 (*.xls)|*.xls|DBF (*.dbf)|*.dbf"
                dialog.Title = If(String.IsNullOrEmpty(title), "Seleccione el archivo a importar", title)
                If Not String.IsNullOrEmpty(initialDirectory) Then dialog.InitialDirectory = initialDirectory
                dialog.RestoreDirectory = True
                dialog.CheckFileExists = True
                If dialog.ShowDialog() <> DialogResult.OK Then Return ""
                Return dialog.FileName
            End Using
        End Function

        ''' <summary>Opens the file in the program the system associates with it.</summary>
        Public Shared Sub showExcelFile(ByVal fileName As String)
            Try
                Process.Start(New ProcessStartInfo(fileName) With {.UseShellExecute = True})
            Catch ex As Exception
                MessageBox.Show("No es posible abrir el archivo '" & fileName & "': " & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>The letters of a 1-based column number: 1 = A, 26 = Z, 27 = AA.</summary>
        Public Shared Function getExcelColumnName(ByVal columnNumber As Integer) As String
            Dim name As String = ""
            Dim n As Integer = columnNumber
            While n > 0
                Dim remainder As Integer = (n - 1) Mod 26
                name = ChrW(AscW("A"c) + remainder) & name
                n = (n - 1) \ 26
            End While
            Return name
        End Function

        ''' <summary>The calculation letter after prev in column-letter order: "" gives A, Z gives AA.</summary>
        Public Shared Function getNextLetter(ByVal prev As String) As String
            Dim letters As String = If(prev, "").Trim().ToUpperInvariant()
            Dim number As Integer = 0
            For Each ch As Char In letters
                If ch < "A"c OrElse ch > "Z"c Then Throw New ArgumentException("Letra no válida: " & prev, NameOf(prev))
                number = number * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return getExcelColumnName(number + 1)
        End Function

        ''' <summary>The text for a T-SQL string literal: each single quote doubled.</summary>
        Public Shared Function sqlEscape(ByVal value As String) As String
            Return If(value, "").Replace("'", "''")
        End Function

        ''' <summary>
        ''' Reads the DBF table tableAlias.dbf of folder catalogFolder (dBASE III and later, FoxPro):
        ''' one column per field (C as text, N/F as number, D as the date's text in the user's short date
        ''' format, as a sheet shows it to the imports; L as Boolean, others as text), without the records
        ''' marked deleted.
        ''' </summary>
        Public Shared Function QueryDBF(ByVal tableAlias As String, ByVal catalogFolder As String) As DataTable
            Dim fileName As String = FindDbf(tableAlias, catalogFolder)
            Dim textEncoding As Encoding = Encoding.GetEncoding(1252)
            Dim bytes As Byte() = File.ReadAllBytes(fileName)
            If bytes.Length < 32 Then Throw New InvalidDataException("El archivo '" & fileName & "' no es un DBF válido.")
            Dim recordCount As Integer = BitConverter.ToInt32(bytes, 4)
            Dim headerLength As Integer = BitConverter.ToUInt16(bytes, 8)
            Dim recordLength As Integer = BitConverter.ToUInt16(bytes, 10)

            Dim table As New DataTable(tableAlias)
            Dim fieldTypes As New List(Of Char)
            Dim fieldLengths As New List(Of Integer)
            Dim position As Integer = 32
            While position + 32 <= headerLength AndAlso bytes(position) <> &HD
                Dim name As String = textEncoding.GetString(bytes, position, 11).Split(ChrW(0))(0).Trim()
                Dim type As Char = ChrW(bytes(position + 11))
                Dim columnType As Type
                Select Case Char.ToUpperInvariant(type)
                    Case "N"c, "F"c, "B"c : columnType = GetType(Double)
                    Case "L"c : columnType = GetType(Boolean)
                    Case Else : columnType = GetType(String)
                End Select
                Dim unique As String = name
                Dim n As Integer = 1
                While table.Columns.Contains(unique)
                    n += 1
                    unique = name & n
                End While
                table.Columns.Add(unique, columnType)
                fieldTypes.Add(Char.ToUpperInvariant(type))
                fieldLengths.Add(bytes(position + 16))
                position += 32
            End While

            For record As Integer = 0 To recordCount - 1
                Dim start As Integer = headerLength + record * recordLength
                If start + recordLength > bytes.Length Then Exit For
                If bytes(start) = AscW("*"c) Then Continue For
                Dim row As DataRow = table.NewRow()
                Dim offset As Integer = start + 1
                For f As Integer = 0 To fieldTypes.Count - 1
                    Dim text As String = textEncoding.GetString(bytes, offset, fieldLengths(f)).TrimEnd(ChrW(0)).Trim()
                    offset += fieldLengths(f)
                    If text.Length = 0 Then Continue For
                    Select Case fieldTypes(f)
                        Case "N"c, "F"c
                            Dim number As Double
                            If Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then row(f) = number
                        Case "D"c
                            Dim day As Date
                            If Date.TryParseExact(text, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, day) Then row(f) = day.ToString("d", CultureInfo.CurrentCulture)
                        Case "L"c
                            If "TtYy".IndexOf(text(0)) >= 0 Then row(f) = True
                            If "FfNn".IndexOf(text(0)) >= 0 Then row(f) = False
                        Case "B"c
                            Dim number As Double
                            If Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then row(f) = number
                        Case Else
                            row(f) = text
                    End Select
                Next
                table.Rows.Add(row)
            Next
            Return table
        End Function

        ''' <summary>The path of alias.dbf in the folder, whatever the case of its name.</summary>
        Private Shared Function FindDbf(ByVal tableAlias As String, ByVal folder As String) As String
            Dim wanted As String = tableAlias & ".dbf"
            If Directory.Exists(folder) Then
                For Each candidate As String In Directory.GetFiles(folder)
                    If String.Equals(Path.GetFileName(candidate), wanted, StringComparison.OrdinalIgnoreCase) Then Return candidate
                Next
            End If
            Throw New FileNotFoundException("No se encontró el archivo " & Path.Combine(If(folder, ""), wanted))
        End Function

        ''' <summary>
        ''' Control totals of the included columns: for each row of the mappings grid marked
        ''' "Incluir", the data grid's column of the same position is checked by its "Tipo" and a
        ''' message goes into the mapping's "Cifra Control" cell (Numero: the sum; Fecha, Texto,
        ''' Clave: the count of values). Values that do not fit the type (not a number, not a date,
        ''' a Clave over 50 or a Texto over 1000 characters) are errors. Only the selected data rows
        ''' count, or all when none is selected. False when any column has errors.
        ''' </summary>
        Public Shared Function performCalcs(ByVal data As DataGrid, ByVal mappings As DataGrid) As Boolean
            Dim dataRows As IList = RowsOf(data)
            Dim mappingRows As IList = RowsOf(mappings)
            If dataRows Is Nothing OrElse mappingRows Is Nothing Then Return False

            Dim counted As New List(Of Integer)
            For r As Integer = 0 To dataRows.Count - 1
                If data.IsSelected(r) Then counted.Add(r)
            Next
            If counted.Count = 0 Then counted.AddRange(Enumerable.Range(0, dataRows.Count))

            Dim ok As Boolean = True
            For m As Integer = 0 To mappingRows.Count - 1
                Dim mapping As DataRowView = CType(mappingRows(m), DataRowView)
                If mapping.Row.Table.Columns.Count < 5 Then Exit For
                If mapping(1).ToString.Trim <> "Incluir" Then
                    mapping(4) = ""
                    Continue For
                End If
                Dim type As String = mapping(3).ToString.Trim
                Dim sum As Double = 0
                Dim values As Integer = 0
                Dim errors As Integer = 0
                Dim firstError As Integer = -1
                For Each r As Integer In counted
                    Dim item As DataRowView = CType(dataRows(r), DataRowView)
                    If m >= item.Row.Table.Columns.Count Then Exit For
                    Dim cell As Object = item(m)
                    Dim text As String = If(cell Is Nothing OrElse IsDBNull(cell), "", cell.ToString.Trim)
                    If text.Length = 0 Then Continue For
                    Dim bad As Boolean
                    Select Case type
                        Case "Numero"
                            bad = Not IsNumeric(text)
                            If Not bad Then sum += CDbl(text)
                        Case "Fecha"
                            bad = Not (TypeOf cell Is Date OrElse IsDate(text))
                        Case "Clave"
                            bad = text.Length > 50
                        Case Else
                            bad = text.Length > 1000
                    End Select
                    If bad Then
                        errors += 1
                        If firstError < 0 Then firstError = r + 1
                    Else
                        values += 1
                    End If
                Next
                If errors > 0 Then
                    ok = False
                    mapping(4) = "Error: " & errors & " valor(es) no válido(s) para " & type & ", el primero en el renglón " & firstError
                ElseIf type = "Numero" Then
                    mapping(4) = "Suma: " & sum.ToString("N2", CultureInfo.CurrentCulture)
                Else
                    mapping(4) = "Valores: " & values
                End If
                mapping.EndEdit()
            Next
            Return ok
        End Function

        ''' <summary>The rows (DataRowView) the grid shows, through its binding.</summary>
        Private Shared Function RowsOf(ByVal grid As DataGrid) As IList
            If grid Is Nothing OrElse grid.DataSource Is Nothing Then Return Nothing
            Dim manager As CurrencyManager = TryCast(grid.BindingContext(grid.DataSource, grid.DataMember), CurrencyManager)
            Return If(manager Is Nothing, Nothing, manager.List)
        End Function

        ''' <summary>
        ''' Undoes a book made halfway: its template fields, template, book, master row and import
        ''' configuration; with dropTables also its header and detail tables dbENC/dbDET.
        ''' </summary>
        Public Shared Sub deleteProgress(ByVal bookCode As Integer, ByVal templateCode As Integer, ByVal dropTables As Boolean)
            Dim cs As String = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            CLS_QUERY.Execute_("DELETE FROM dbDOC_NUM03 WHERE CVE_DOC = @Doc", cs, CLS_QUERY.Param_("@Doc", templateCode))
            CLS_QUERY.Execute_("DELETE FROM dbCONF_DOC WHERE CVE_DOC = @Doc", cs, CLS_QUERY.Param_("@Doc", templateCode))
            CLS_QUERY.Execute_("DELETE FROM dbMAESTRA WHERE CVE_BLOQ = @Book", cs, CLS_QUERY.Param_("@Book", bookCode))
            CLS_QUERY.Execute_("DELETE FROM dbCONF_IMPORT_COL WHERE BOOKCODE = @Book", cs, CLS_QUERY.Param_("@Book", bookCode))
            CLS_QUERY.Execute_("DELETE FROM dbCONF_IMPORT WHERE BOOKCODE = @Book", cs, CLS_QUERY.Param_("@Book", bookCode))
            CLS_QUERY.Execute_("DELETE FROM dbCONF_BLOQ WHERE CVE_BLOQ = @Book", cs, CLS_QUERY.Param_("@Book", bookCode))
            If dropTables Then
                For Each table As String In {"dbENC" & bookCode, "dbDET" & bookCode}
                    Dim exists As Object = CLS_QUERY.Scalar_("SELECT id FROM sysobjects WHERE name = @Name", cs, CLS_QUERY.Param_("@Name", table))
                    If exists IsNot Nothing AndAlso Not IsDBNull(exists) Then CLS_QUERY.Execute_("DROP TABLE " & table, cs)
                Next
            End If
        End Sub
    End Class
End Namespace
