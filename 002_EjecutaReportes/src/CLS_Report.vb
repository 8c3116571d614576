Imports System.Data.SqlClient
Imports System.Text
Imports EjecutaReportes.WSxml

''' <summary>
''' Runs one report of dbREPORTES (System database, where CLS_Reportes.getAllReports lists them): its query
''' CONSULTA with the filter answers as @FILTRO01..@FILTRO10 and the document number as @NUM_DOC, the rows
''' written as XML on the report server, and the viewer FrmReporteWeb on the server's page of the report.
''' </summary>
Public Class CLS_Report
    Private Const FilterCount As Integer = 10

    ''' <summary>
    ''' Shows RP100010 with the record count while the rows are read, writes them through the report service
    ''' (EscribeXML, or GetTemp and EscribeXMLTemp when Main.XMLBase is False) and shows the viewer; returns
    ''' when the viewer is closed.
    ''' </summary>
    ''' <param name="reportId">ID in dbREPORTES.</param>
    ''' <param name="filters">The answers to filters 1..10 in order; Nothing or "" = not given.</param>
    ''' <param name="sessionId">The session Main took the values from (0 = none); Main has read all it needs.</param>
    Public Sub PerformReport(ByVal reportId As Integer, ByVal filters As ArrayList, ByVal sessionId As Integer)
        Dim progress As RP100010 = Nothing
        Try
            Dim definition As DataRow = GetDefinition(reportId)
            If definition Is Nothing Then
                MessageBox.Show("No existe el reporte " & reportId, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Dim nombre As String = definition("NOMBRE").ToString.Trim
            Dim numDoc As Integer = If(Main._Num_Doc > 0, Main._Num_Doc, Main.Num_doc)

            progress = New RP100010
            progress.Show()
            Dim ds As DataSet = ReadData(definition("CONSULTA").ToString, filters, numDoc, progress)

            Dim parametros As String = QueryText(definition, filters, numDoc)
            Dim ws As New ServicioEscribeXML
            Dim temp As String = Nothing
            Dim written As Boolean
            If Main.XMLBase Then
                written = ws.EscribeXML(ds, nombre)
            Else
                temp = ws.GetTemp(nombre)
                written = Not String.IsNullOrEmpty(temp) AndAlso ws.EscribeXMLTemp(ds, nombre, temp)
                parametros &= "&Temp=" & Uri.EscapeDataString(If(temp, ""))
            End If
            progress.Close()
            If Not written Then
                MessageBox.Show("El servidor de reportes no guardó los datos del reporte " & nombre, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Using viewer As New FrmReporteWeb
                viewer.NombreReporte = nombre
                viewer.NombreReporteB = nombre
                viewer.Temp = temp
                viewer.EstaVacio = ds.Tables(0).Rows.Count = 0
                viewer.Parametros = parametros
                viewer.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show("Error en la función PerformReport(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If progress IsNot Nothing Then progress.Dispose()
        End Try
    End Sub

    ''' <summary>The report's row of dbREPORTES, or Nothing.</summary>
    Private Function GetDefinition(ByVal reportId As Integer) As DataRow
        Dim dt As New DataTable()
        Using adapter As New SqlDataAdapter("SELECT * FROM dbREPORTES WHERE ID = @ID", LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            adapter.SelectCommand.Parameters.Add(New SqlParameter("@ID", SqlDbType.Int) With {.Value = reportId})
            adapter.Fill(dt)
        End Using
        If dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function

    ''' <summary>The answer to filter n (1-based), or "" when not given.</summary>
    Private Function FilterAnswer(ByVal filters As ArrayList, ByVal n As Integer) As String
        If filters Is Nothing OrElse filters.Count < n OrElse filters(n - 1) Is Nothing Then Return ""
        Return filters(n - 1).ToString
    End Function

    ''' <summary>Runs the report's query on the System database, counting the rows in RP100010 as they come.</summary>
    Private Function ReadData(ByVal query As String, ByVal filters As ArrayList, ByVal numDoc As Integer, ByVal progress As RP100010) As DataSet
        Dim ds As New DataSet("dsReporte")
        Dim table As DataTable = ds.Tables.Add("Reporte")
        Using cn As New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK), cmd As New SqlCommand(query, cn)
            For n As Integer = 1 To FilterCount
                Dim answer As String = FilterAnswer(filters, n)
                cmd.Parameters.Add(New SqlParameter("@FILTRO" & n.ToString("00"), SqlDbType.VarChar, 8000) With {.Value = If(answer = "", CObj(DBNull.Value), answer)})
            Next
            cmd.Parameters.Add(New SqlParameter("@NUM_DOC", SqlDbType.Int) With {.Value = If(numDoc > 0, CObj(numDoc), DBNull.Value)})
            cn.Open()
            Using reader As SqlDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To reader.FieldCount - 1
                    Dim name As String = reader.GetName(i)
                    If name = "" OrElse table.Columns.Contains(name) Then name = "Columna" & (i + 1)
                    table.Columns.Add(name, reader.GetFieldType(i))
                Next
                Dim values(reader.FieldCount - 1) As Object
                While reader.Read()
                    reader.GetValues(values)
                    table.Rows.Add(values)
                    If table.Rows.Count Mod 100 = 0 Then progress.lblRegistros.Text = "Registros: " & table.Rows.Count
                End While
            End Using
        End Using
        progress.lblRegistros.Text = "Registros: " & table.Rows.Count
        Return ds
    End Function

    ''' <summary>
    ''' The query text the report page receives after its name: "&amp;prompt=answer" for each filter given (the
    ''' prompt from FILTROnn, or FILTROnn when it has none) and "&amp;NUM_DOC=n" when a document was given.
    ''' </summary>
    Private Function QueryText(ByVal definition As DataRow, ByVal filters As ArrayList, ByVal numDoc As Integer) As String
        Dim text As New StringBuilder
        For n As Integer = 1 To FilterCount
            Dim answer As String = FilterAnswer(filters, n)
            If answer = "" Then Continue For
            Dim column As String = "FILTRO" & n.ToString("00")
            Dim prompt As String = definition(column).ToString.Trim
            If prompt = "" Then prompt = column
            text.Append("&").Append(Uri.EscapeDataString(prompt)).Append("=").Append(Uri.EscapeDataString(answer))
        Next
        If numDoc > 0 Then text.Append("&NUM_DOC=").Append(numDoc)
        Return text.ToString
    End Function
End Class
