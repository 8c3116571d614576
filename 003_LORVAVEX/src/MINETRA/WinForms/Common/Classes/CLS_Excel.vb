Imports System.IO
Imports System.Security
Imports System.Text

Namespace MINETRA.WinForms.Common.Classes
    ''' <summary>Excel export of the program's grids.</summary>
    Public Class CLS_Excel

        ''' <summary>
        ''' Writes the grid's visible columns and rows, as it shows them, to an Excel workbook
        ''' (SpreadsheetML, .xml) in the temporary folder and opens it with the program the system has
        ''' for it.
        ''' </summary>
        Public Shared Sub ExportAndOpenExcelFile(ByVal grid As DevExpress.XtraGrid.GridControl)
            ' Only visible columns are written, in the order the user sees them (DisplayIndex),
            ' not in the order they were created.
            Dim columns As List(Of DataGridViewColumn) = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList
            Dim xml As New StringBuilder
            xml.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            ' This processing instruction marks the XML as an Excel workbook, so the system opens
            ' it with a spreadsheet program.
            xml.AppendLine("<?mso-application progid=""Excel.Sheet""?>")
            xml.AppendLine("<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet"">")
            ' A single style, "Fecha", is declared here; date cells refer to it to show
            ' day/month/year hours:minutes.
            xml.AppendLine("<Styles><Style ss:ID=""Fecha""><NumberFormat ss:Format=""dd/mm/yyyy hh:mm""/></Style></Styles>")
            ' The sheet takes the form's title, escaped for XML, or "Hoja1" when the grid is on no
            ' form.
            xml.AppendLine($"<Worksheet ss:Name=""{SecurityElement.Escape(If(grid.FindForm()?.Text, "Hoja1"))}""><Table>")
            xml.Append("<Row>")
            For Each c As DataGridViewColumn In columns
                ' The header row uses each column's header text as a string cell.
                xml.Append($"<Cell><Data ss:Type=""String"">{SecurityElement.Escape(c.HeaderText)}</Data></Cell>")
            Next
            xml.AppendLine("</Row>")
            For Each r As DataGridViewRow In grid.Rows
                xml.Append("<Row>")
                For Each c As DataGridViewColumn In columns
                    Dim value As Object = r.Cells(c.Index).Value
                    If value Is Nothing OrElse IsDBNull(value) Then
                        ' Null and DBNull values become empty cells, so the later cells of the row
                        ' stay under their own columns.
                        xml.Append("<Cell/>")
                    ElseIf TypeOf value Is Date Then
                        ' SpreadsheetML needs dates written as yyyy-MM-ddTHH:mm:ss whatever the
                        ' current culture is; the Fecha style decides how Excel displays them.
                        xml.Append($"<Cell ss:StyleID=""Fecha""><Data ss:Type=""DateTime"">{CDate(value):yyyy-MM-ddTHH:mm:ss}</Data></Cell>")
                    ElseIf TypeOf value Is Boolean OrElse Not IsNumeric(value) OrElse TypeOf value Is String Then
                        xml.Append($"<Cell><Data ss:Type=""String"">{SecurityElement.Escape(r.Cells(c.Index).FormattedValue?.ToString)}</Data></Cell>")
                    Else
                        ' Numbers are written in the invariant culture, so a value shown as 1234,5
                        ' in a comma culture is written as 1234.5.
                        xml.Append($"<Cell><Data ss:Type=""Number"">{Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)}</Data></Cell>")
                    End If
                Next
                xml.AppendLine("</Row>")
            Next
            xml.AppendLine("</Table></Worksheet></Workbook>")
            ' The file goes in the temporary folder, named after the form (or the grid) with a
            ' timestamp, so each export gets its own file.
            Dim fileName As String = Path.Combine(Path.GetTempPath(), $"{If(grid.FindForm()?.Name, grid.Name)}_{Now:yyyyMMdd_HHmmss}.xml")
            ' The text is written as UTF-8 without a byte-order mark, matching the encoding
            ' declared in the first line.
            File.WriteAllText(fileName, xml.ToString, New UTF8Encoding(False))
            ' UseShellExecute lets the system open the file with the program it has for .xml
            ' files.
            Process.Start(New ProcessStartInfo(fileName) With {.UseShellExecute = True})
        End Sub
    End Class
End Namespace
