' Report web server stand-in (not the real server): the report page /rpt/Default.aspx, which shows a report's
' stored XML as HTML tables (no report layouts here), and the empty-report page /eReportesWeb/void.htm.
Imports System.Collections.Specialized
Imports System.Data
Imports System.Globalization
Imports System.Net
Imports System.Text

Public Module ReportPage
    Public Const VoidPage As String = "<html><head><meta charset=""utf-8""><title>Reporte sin datos</title></head>" &
        "<body><p>El reporte no tiene datos.</p></body></html>"

    ''' <summary>
    ''' The page of report Nombre (its temporary XML when Temp is given): the name, the other query values as
    ''' "name: value" lines, each table with its column names and rows, and the record count.
    ''' </summary>
    Public Function Render(store As ReportStore, query As NameValueCollection, ByRef status As Integer) As String
        Dim nombre = query("Nombre")
        Dim page As New StringBuilder
        page.Append("<html><head><meta charset=""utf-8""><title>").Append(H(nombre)).Append("</title></head><body>")
        Dim ds As DataSet = Nothing
        Try
            If Not String.IsNullOrEmpty(nombre) Then ds = store.Load(nombre, query("Temp"))
        Catch ex As Exception
            status = 500
            Return page.Append("<p>No se pudo leer el reporte ").Append(H(nombre)).Append(": ").Append(H(ex.Message)).Append("</p></body></html>").ToString()
        End Try
        If ds Is Nothing Then
            status = 404
            Return page.Append("<p>No existe el reporte ").Append(H(nombre)).Append("</p></body></html>").ToString()
        End If
        status = 200
        page.Append("<h1>").Append(H(nombre)).Append("</h1>")
        For Each key As String In query.AllKeys
            If key Is Nothing OrElse key.Equals("Nombre", StringComparison.OrdinalIgnoreCase) OrElse key.Equals("Temp", StringComparison.OrdinalIgnoreCase) Then Continue For
            page.Append("<p>").Append(H(key)).Append(": ").Append(H(query(key))).Append("</p>")
        Next
        For Each table As DataTable In ds.Tables
            page.Append("<table border=""1""><tr>")
            For Each column As DataColumn In table.Columns
                page.Append("<th>").Append(H(column.ColumnName)).Append("</th>")
            Next
            page.Append("</tr>")
            For Each row As DataRow In table.Rows
                page.Append("<tr>")
                For Each value In row.ItemArray
                    page.Append("<td>").Append(H(Convert.ToString(value, CultureInfo.InvariantCulture))).Append("</td>")
                Next
                page.Append("</tr>")
            Next
            page.Append("</table><p>").Append(table.Rows.Count).Append(" registros</p>")
        Next
        Return page.Append("</body></html>").ToString()
    End Function

    Private Function H(text As String) As String
        Return WebUtility.HtmlEncode(If(text, ""))
    End Function
End Module
