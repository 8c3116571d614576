' SpreadsheetGear stand-in, not the real library: Factory.GetWorkbook, IWorkbook, ISheets and ISheet
' as the eBOOK import forms call them. Files are read through the ExcelDataReader package.
Imports System.Globalization
Imports System.IO
Imports ExcelDataReader
Imports SpreadsheetGear.Data

Namespace SpreadsheetGear
    ''' <summary>Creates workbooks: an empty one, or one read from an Excel file (.xls, .xlsx).</summary>
    Public NotInheritable Class Factory
        Private Sub New()
        End Sub

        ''' <summary>A new workbook with one empty sheet, "Sheet1".</summary>
        Public Shared Function GetWorkbook() As IWorkbook
            Dim book As New Workbook()
            book.AddSheet(New Sheet("Sheet1"))
            Return book
        End Function

        ''' <summary>The workbook stored in the file, every sheet with its cells and their number formats.</summary>
        Public Shared Function GetWorkbook(ByVal fileName As String) As IWorkbook
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("No se encontró el archivo " & fileName, fileName)
            Dim book As New Workbook()
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim sheet As New Sheet(reader.Name)
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As Object
                            Dim formats(reader.FieldCount - 1) As String
                            For i As Integer = 0 To reader.FieldCount - 1
                                ' Only each cell's stored value and its number format are kept.
                                ' Unlike SpreadsheetGear, which loads formulas, styles and the
                                ' rest of the workbook, this stub drops all of that, so a formula
                                ' cell holds only the result last saved in the file.
                                values(i) = reader.GetValue(i)
                                If values(i) IsNot Nothing Then formats(i) = reader.GetNumberFormatString(i)
                            Next
                            sheet.Rows.Add(New SheetRow(values, formats))
                        End While
                        book.AddSheet(sheet)
                    Loop While reader.NextResult()
                End Using
            End Using
            Return book
        End Function
    End Class

    ''' <summary>A workbook: its sheets and their data.</summary>
    Public Interface IWorkbook
        ''' <summary>
        ''' Unlike SpreadsheetGear's IWorkbook, which also offers worksheets, names, saving and
        ''' closing, this stub exposes only the sheet list and GetDataSet.
        ''' </summary>
        ReadOnly Property Sheets As ISheets
        ''' <summary>One DataTable per sheet, in sheet order, named after the sheet.</summary>
        Function GetDataSet(ByVal flags As GetDataFlags) As DataSet
    End Interface

    ''' <summary>The sheets of a workbook, by 0-based position.</summary>
    Public Interface ISheets
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As ISheet
    End Interface

    Public Interface ISheet
        ''' <summary>
        ''' SpreadsheetGear's ISheet has more members than its name, such as its index and ways to
        ''' select or delete the sheet; here a sheet exposes only its name.
        ''' </summary>
        ReadOnly Property Name As String
    End Interface

    Friend NotInheritable Class SheetRow
        Public ReadOnly Values As Object()
        Public ReadOnly Formats As String()

        Public Sub New(ByVal values As Object(), ByVal formats As String())
            Me.Values = values
            Me.Formats = formats
        End Sub
    End Class

    Friend NotInheritable Class Sheet
        Implements ISheet

        Private ReadOnly m_Name As String
        Public ReadOnly Rows As New List(Of SheetRow)

        Public Sub New(ByVal name As String)
            m_Name = If(name, "")
        End Sub

        Public ReadOnly Property Name As String Implements ISheet.Name
            Get
                Return m_Name
            End Get
        End Property

        ''' <summary>
        ''' The used range as a table: rows up to the last one holding a value, columns up to the last
        ''' one holding a value in any row.
        ''' </summary>
        Public Function ToDataTable(ByVal flags As GetDataFlags) As DataTable
            Dim formatted As Boolean = (flags And GetDataFlags.FormattedText) <> 0
            Dim headers As Boolean = (flags And GetDataFlags.NoColumnHeaders) = 0
            Dim typed As Boolean = (flags And GetDataFlags.NoColumnTypes) = 0

            Dim lastRow As Integer = -1
            Dim columnCount As Integer = 0
            For r As Integer = 0 To Rows.Count - 1
                For c As Integer = Rows(r).Values.Length - 1 To 0 Step -1
                    If Not IsEmpty(Rows(r).Values(c)) Then
                        lastRow = r
                        columnCount = Math.Max(columnCount, c + 1)
                        Exit For
                    End If
                Next
            Next

            Dim cells As New List(Of Object())
            For r As Integer = 0 To lastRow
                Dim row(columnCount - 1) As Object
                For c As Integer = 0 To columnCount - 1
                    If c < Rows(r).Values.Length AndAlso Not IsEmpty(Rows(r).Values(c)) Then
                        row(c) = If(formatted, FormatCell(Rows(r).Values(c), Rows(r).Formats(c)), Rows(r).Values(c))
                    End If
                Next
                cells.Add(row)
            Next

            Dim table As New DataTable(m_Name)
            Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For c As Integer = 0 To columnCount - 1
                Dim name As String = "Column" & (c + 1).ToString(CultureInfo.InvariantCulture)
                If headers AndAlso cells.Count > 0 AndAlso cells(0)(c) IsNot Nothing Then
                    Dim text As String = Convert.ToString(cells(0)(c), CultureInfo.CurrentCulture).Trim()
                    If text.Length > 0 Then name = text
                End If
                Dim unique As String = name
                Dim n As Integer = 1
                While names.Contains(unique)
                    n += 1
                    unique = name & n.ToString(CultureInfo.InvariantCulture)
                End While
                names.Add(unique)
                table.Columns.Add(unique, If(typed, ColumnType(cells, c, If(headers, 1, 0)), GetType(Object)))
            Next

            For r As Integer = If(headers, 1, 0) To cells.Count - 1
                Dim dataRow As DataRow = table.NewRow()
                For c As Integer = 0 To columnCount - 1
                    Dim value As Object = cells(r)(c)
                    If value IsNot Nothing Then
                        Dim target As Type = table.Columns(c).DataType
                        dataRow(c) = If(target Is GetType(Object) OrElse target Is value.GetType(), value,
                                        Convert.ChangeType(value, target, CultureInfo.CurrentCulture))
                    End If
                Next
                table.Rows.Add(dataRow)
            Next
            Return table
        End Function

        Private Shared Function IsEmpty(ByVal value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return True
            Dim text As String = TryCast(value, String)
            Return text IsNot Nothing AndAlso text.Length = 0
        End Function

        ''' <summary>The type all values of the column share; String when they differ, Object when there are none.</summary>
        Private Shared Function ColumnType(ByVal cells As List(Of Object()), ByVal column As Integer, ByVal firstRow As Integer) As Type
            Dim found As Type = Nothing
            For r As Integer = firstRow To cells.Count - 1
                Dim value As Object = cells(r)(column)
                If value Is Nothing Then Continue For
                If found Is Nothing Then
                    found = value.GetType()
                ElseIf found IsNot value.GetType() Then
                    Return GetType(String)
                End If
            Next
            Return If(found, GetType(Object))
        End Function

        ''' <summary>The text the cell shows: its value with its number format applied.</summary>
        Private Shared Function FormatCell(ByVal value As Object, ByVal format As String) As String
            Dim text As String = TryCast(value, String)
            If text IsNot Nothing Then Return text
            If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
            If Not String.IsNullOrEmpty(format) Then
                Dim numberFormat As New ExcelNumberFormat.NumberFormat(format)
                If numberFormat.IsValid Then
                    Try
                        Return numberFormat.Format(value, CultureInfo.CurrentCulture)
                    Catch ex As Exception
                        ' Falls back to the plain text of the value below.
                    End Try
                End If
            End If
            If TypeOf value Is DateTime Then Return CDate(value).ToString(CultureInfo.CurrentCulture)
            Return Convert.ToString(value, CultureInfo.CurrentCulture)
        End Function
    End Class

    Friend NotInheritable Class Workbook
        Implements IWorkbook, ISheets

        Private ReadOnly m_Sheets As New List(Of Sheet)

        Public Sub AddSheet(ByVal sheet As Sheet)
            m_Sheets.Add(sheet)
        End Sub

        Public ReadOnly Property Sheets As ISheets Implements IWorkbook.Sheets
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements ISheets.Count
            Get
                Return m_Sheets.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ISheet Implements ISheets.Item
            Get
                Return m_Sheets(index)
            End Get
        End Property

        Public Function GetDataSet(ByVal flags As GetDataFlags) As DataSet Implements IWorkbook.GetDataSet
            Dim ds As New DataSet()
            For Each sheet As Sheet In m_Sheets
                Dim table As DataTable = sheet.ToDataTable(flags)
                ' DataSet table names must be unique; sheet names already are (case-insensitively in Excel).
                ds.Tables.Add(table)
            Next
            Return ds
        End Function
    End Class
End Namespace
