Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.WinForms.eBook

Namespace ESTUDER
Public Class CLS_MENU_CONF_COMMON
    ''' <summary>
    ''' Opens the list or dialog that matches elementType and writes the choice into the sender's
    ''' Text and Tag.
    ''' </summary>
    Public Shared Sub getHelp(ByVal sender As Object, ByVal elementType As String, ByRef taskListId As Integer, ByVal ofdFile As System.Windows.Forms.OpenFileDialog)
        ' This cast runs before the dispatch, so sender must be a TextBox for every element type.
        ' That includes LISTA, SUBSET and OLAPCUBE, which pass sender on without a cast.
        Dim txtControl As TextBox = CType(sender, TextBox) 'Control que mandó llamar a la ayuda (TextBox)

        If elementType = "BOOK" Then
            'Con F4 se invoca a la ayuda adecuada
            ayudaBOOKs_(txtControl)
        ElseIf elementType = "TABLA" Then
            'Con F4 se invoca a la ayuda adecuada
            BooksPlusViewsHelp(txtControl)
        ElseIf elementType = "REPORTE" Then
            'Con F4 se invoca a la ayuda adecuada
            ayudaREPORTES_(txtControl)
        ElseIf elementType = "VISTA" Then
            'Con F4 se invoca a la ayuda adecuada
            ayudaVISTAs_(txtControl)
        ElseIf elementType = "TABLERO" Then
            'Con F4 se invoca a la ayuda adecuada
            ayudaTABLEROS_(txtControl)
        ElseIf elementType = "TAB_EX" Then
            'Con F4 se invoca a la ayuda adecuada
            DashboardHelp_(txtControl)
        ElseIf elementType = "WEB" Then

        ElseIf elementType = "IMPORTAR" Then
            TemplateHelp(txtControl)
        ElseIf elementType = "REF_WS" Then
            ' REF_WS and MOD_WS open the same list of work-area books.
            ayudaWS_(txtControl)
        ElseIf elementType = "MOD_WS" Then 'Copia de la ayuda de referencias WS
            ayudaWS_(txtControl)
        ElseIf elementType = "LISTA" Then
            TaskListHelp(sender)
        ElseIf elementType = "CALCS" Then
            'Con F4 se invoca a la ayuda adecuada
            ayudaBOOKs_(txtControl)
        ElseIf elementType = "DELREC" Then
            'Con F4 se invoca a la ayuda adecuada
            ayudaBOOKs_(txtControl)
        ElseIf elementType = "ACT_BV" Then
            'Con F4 se invoca a la ayuda adecuada
            ayudaVIRTUALBOOKs_(txtControl)
        ElseIf elementType = "SUBSET" Then
            'Con F4 se invoca a la ayuda adecuada
            CLS_BasicHelps.SubSetHelp(sender)
        ElseIf elementType = "OLAPCUBE" Then
            'Con F4 se invoca a la ayuda adecuada
            CLS_BasicHelps.OLAPCubeHelp(sender)
        ElseIf elementType = "CAPTURA" Then
            'Con F4 se invoca a la ayuda adecuada
            ayudaCAPTURAS_(txtControl)
        Else
            'Si no es tipo book ni tipo campo se procede a mandar a llamar a la ayuda de selección de archivos
            If ofdFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' File elements keep the full path in Text and leave Tag untouched. A cancelled
                ' dialog changes nothing.
                txtControl.Text = ofdFile.FileName
            End If
        End If
    End Sub

    Private Shared Sub ayudaBOOKs_(ByRef txtArchivo0 As TextBox) 'Ayuda para seleccionar los BOOKs de campos de tipo libro
        Dim cadena As String
        Dim miConexion As SqlConnection = Nothing
        Dim miComando As SqlDataAdapter = Nothing
        Try
            miConexion = New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            ' Only active, non-internal books with FOL_INIT above zero are offered.
            cadena = "SELECT * FROM dbCONF_BLOQ WHERE ESTATUS = 'A' AND FOL_INIT > 0 and INTERNO=0;"
            miComando = New SqlDataAdapter(cadena, miConexion)
            Dim tabla As New DataTable
            Dim fila As DataRow
            miComando.Fill(tabla)

            ' The search starts from the current text. A Nothing row means nothing was chosen and
            ' leaves Text and Tag as they were. On a selection, Text gets the trimmed description
            ' and Tag the CVE_BLOQ key as read.
            fila = ayudaF4x_(tabla, txtArchivo0.Text, "Ayuda de Books", "DES_BLOQ", "Descripción", "", "", "", "", "", "") 'Llamada a la ayuda de F4
            If fila IsNot Nothing Then 'Si se encontró el valor buscado o el usuario pulsó f4
                'Se llenan los controles con información de la tabla
                txtArchivo0.Text = fila("DES_BLOQ").trim
                txtArchivo0.Tag = fila("CVE_BLOQ")
            End If

        Catch ex As Exception
            MessageBox.Show("Error en la función ayudaBOOKs_(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            miConexion.Dispose()
            miComando.Dispose()
        End Try
    End Sub

    Private Shared Sub ayudaVIRTUALBOOKs_(ByRef txtArchivo0 As TextBox) 'Ayuda para seleccionar los BOOKs de campos de tipo libro
        Dim cadena As String
        Dim miConexion As SqlConnection = Nothing
        Dim miComando As SqlDataAdapter = Nothing

        Try

            miConexion = New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            ' This uses the same filter as ayudaBOOKs_, restricted to virtual books. Only the two
            ' columns read below are fetched.
            cadena = "SELECT CVE_BLOQ, DES_BLOQ FROM dbCONF_BLOQ WHERE ESTATUS = 'A' AND FOL_INIT > 0 and INTERNO=0 AND BOOKVIRTUAL = 1;"
            miComando = New SqlDataAdapter(cadena, miConexion)
            Dim tabla As New DataTable
            Dim fila As DataRow


            miComando.Fill(tabla)

            fila = ayudaF4x_(tabla, txtArchivo0.Text, "Ayuda de Books Virtuales", "DES_BLOQ", "Descripción", "", "", "", "", "", "") 'Llamada a la ayuda de F4
            If fila IsNot Nothing Then 'Si se encontró el valor buscado o el usuario pulsó f4
                'Se llenan los controles con información de la tabla
                txtArchivo0.Text = fila("DES_BLOQ").trim
                txtArchivo0.Tag = fila("CVE_BLOQ")
            End If

        Catch ex As Exception
            MessageBox.Show("Error en la función ayudaVIRTUALBOOKs_(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            miConexion.Dispose()
            miComando.Dispose()
        End Try
    End Sub

    Private Shared Sub ayudaWS_(ByRef txtArchivo0 As TextBox) 'Ayuda para seleccionar los BOOKs de campos de tipo libro
        Dim cadena As String
        Dim miConexion As SqlConnection = Nothing
        Dim miComando As SqlDataAdapter = Nothing
        Try
            miConexion = New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            ' This uses the same filter as ayudaBOOKs_, plus AREATRABAJO = 1.
            cadena = "SELECT * FROM dbCONF_BLOQ WHERE ESTATUS = 'A' AND FOL_INIT > 0 and AREATRABAJO=1 and INTERNO=0;"
            miComando = New SqlDataAdapter(cadena, miConexion)
            Dim tabla As New DataTable
            Dim fila As DataRow
            miComando.Fill(tabla)

            fila = ayudaF4x_(tabla, txtArchivo0.Text, "Ayuda de Books", "DES_BLOQ", "Descripción", "", "", "", "", "", "") 'Llamada a la ayuda de F4
            If fila IsNot Nothing Then 'Si se encontró el valor buscado o el usuario pulsó f4
                'Se llenan los controles con información de la tabla
                txtArchivo0.Text = fila("DES_BLOQ").trim
                txtArchivo0.Tag = fila("CVE_BLOQ")
            End If

        Catch ex As Exception
            MessageBox.Show("Error en la función ayudaWS_(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            miConexion.Dispose()
            miComando.Dispose()
        End Try
    End Sub

    Private Shared Sub TemplateHelp(ByRef txtarchivo0 As TextBox)
        'Llamada a la ayuda de F4
        Try
            ' The list is searched by "desc_doc" but read back as "DESC_DOC". DataRow column
            ' lookup falls back to a case-insensitive match, so both names reach the same column.
            ' Unlike the book helps, Tag gets a trimmed string here.
            Dim dwFila As DataRow = ayudaF4x_(CLS_EXCEL_IMPORT_LIST.getAllCommonTemplatesList(), txtarchivo0.Text, "Ayuda de Plantillas", "desc_doc", "Descripcion", "", "", "", "", "", "")

            'Se levanto la ayuda se selecciono algo?
            If dwFila IsNot Nothing Then
                txtarchivo0.Text = dwFila("DESC_DOC").ToString().Trim
                txtarchivo0.Tag = dwFila("ID_DOC").ToString().Trim
            End If

        Catch ex As Exception
            MessageBox.Show("Error en SC210030.TemplateHelp: " & ex.Message, "Aviso")
        End Try
    End Sub

    Private Shared Sub BooksPlusViewsHelp(ByRef txtarchivo0 As TextBox) 'Ayuda para seleccionar Books o Vistas (plantillas) en campos de tipo Tabla
        Dim cadena As String
        Dim miConexion As SqlConnection = Nothing
        Dim miComando As SqlDataAdapter = Nothing
        Try
            Dim dtTablaDatos As DataTable
            'Para las ayudas es necesario usar un datatable
            Dim dtAyuda As New DataTable
            'Columnas para la ayuda
            Dim dcColumnaTipo As New DataColumn("Tipo")
            ' DataColumns created without a type hold strings. Keys from both queries therefore
            ' become text, and the "Vista" test below is a string comparison.
            dtAyuda.Columns.Add(dcColumnaTipo)
            dcColumnaTipo = New DataColumn("ObjectId")
            dtAyuda.Columns.Add(dcColumnaTipo)
            dcColumnaTipo = New DataColumn("Description")
            dtAyuda.Columns.Add(dcColumnaTipo)
            dcColumnaTipo = New DataColumn("BookId")
            dtAyuda.Columns.Add(dcColumnaTipo)

            'Buscamos Books
            miConexion = New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            cadena = "SELECT * FROM dbCONF_BLOQ WHERE ESTATUS = 'A' AND FOL_INIT > 0 and INTERNO=0;"
            miComando = New SqlDataAdapter(cadena, miConexion)
            dtTablaDatos = New DataTable
            miComando.Fill(dtTablaDatos)

            ' The loop runs from 1 to Count and reads index i - 1. An empty result adds no rows.
            For i As Integer = 1 To dtTablaDatos.Rows.Count
                Dim drFila As DataRow = dtAyuda.NewRow()
                drFila.Item("Tipo") = "Book"
                drFila.Item("ObjectId") = dtTablaDatos.Rows(i - 1).Item("CVE_BLOQ")
                drFila.Item("Description") = dtTablaDatos.Rows(i - 1).Item("DES_BLOQ")
                ' A book has no owning book. 0 fills the column so that every row has the same
                ' shape.
                drFila.Item("BookId") = 0
                dtAyuda.Rows.Add(drFila)
            Next

            'Buscamos Vistas
            cadena = "SELECT * FROM dbCONF_DOC WHERE PLANTILLAPADRE > 0 AND ESTATUS = 'A';"
            miComando = New SqlDataAdapter(cadena, miConexion)
            dtTablaDatos = New DataTable
            miComando.Fill(dtTablaDatos)

            For i As Integer = 1 To dtTablaDatos.Rows.Count
                Dim drFila As DataRow = dtAyuda.NewRow()
                drFila.Item("Tipo") = "Vista"
                drFila.Item("ObjectId") = dtTablaDatos.Rows(i - 1).Item("CVE_DOC")
                drFila.Item("Description") = dtTablaDatos.Rows(i - 1).Item("DESC_DOC")
                drFila.Item("BookId") = dtTablaDatos.Rows(i - 1).Item("CVE_BLOQ")
                dtAyuda.Rows.Add(drFila)
            Next

            Dim dwFila As DataRow = ayudaF4x_(dtAyuda, txtarchivo0.Text, "Ayuda de Books o Vistas", "Description", "Descripción", "Tipo", "Tipo", "", "", "", "") 'Llamada a la ayuda de F4
            If dwFila IsNot Nothing Then 'Si se encontró el valor buscado o el usuario pulsó f4
                txtarchivo0.Text = dwFila("Description").trim
                txtarchivo0.Tag = dwFila("ObjectId")

                If dwFila("Tipo") = "Vista" Then
                    ' Views get the same "BookId ObjectId" Tag as in ayudaVISTAs_ (e.g. "7 52").
                    ' Books keep only their CVE_BLOQ, so only a view's Tag contains a space.
                    txtarchivo0.Tag = dwFila("BookId") & " " & txtarchivo0.Tag
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Error en BooksPlusViewsHelp: " & ex.Message)
        Finally
            miConexion.Dispose()
            miComando.Dispose()
        End Try
    End Sub

    Private Shared Sub ayudaREPORTES_(ByRef txtarchivo0 As TextBox) 'Ayuda para seleccionar los Reportes
        Try

            'Conectarme a la base de datos de reportes
            Dim dtReportes As New DataTable

            dtReportes = LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_Reportes.getAllReports


            'leer la tabla de reportes
            If dtReportes IsNot Nothing AndAlso dtReportes.Rows.Count > 0 Then
                Dim dwFila As DataRow = ayudaF4x_(dtReportes, txtarchivo0.Text, "Ayuda de Reportes", "NOMBRE", "Reporte", "", "", "", "", "", "") 'Llamada a la ayuda de F4
                If dwFila IsNot Nothing Then 'Si se encontró el valor buscado o el usuario pulsó f4
                    'Se llenan los controles con información de la tabla
                    txtarchivo0.Text = dwFila("NOMBRE").trim
                    txtarchivo0.Tag = dwFila("ID")
                End If
            Else
                MsgBox("No existen datos para ser desplegados.")
            End If


        Catch ex As Exception
            MessageBox.Show("Error en la función ayudaREPORTES_(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Shared Sub ayudaVISTAs_(ByRef txtarchivo0 As TextBox)
        Dim cadena As String
        Dim miConexion As SqlConnection = Nothing
        Dim miComando As SqlDataAdapter = Nothing
        Try

            miConexion = New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            ' Only active views that have a parent template are listed.
            cadena = "SELECT * FROM dbCONF_DOC WHERE PLANTILLAPADRE > 0 AND ESTATUS = 'A';"
            miComando = New SqlDataAdapter(cadena, miConexion)
            Dim tabla As New DataTable
            Dim fila As DataRow
            miComando.Fill(tabla)

            fila = ayudaF4x_(tabla, txtarchivo0.Text, "Ayuda de Vistas", "DESC_DOC", "Descripción", "", "", "", "", "", "") 'Llamada a la ayuda de F4
            If fila IsNot Nothing Then 'Si se encontró el valor buscado o el usuario pulsó f4
                'Se llenan los controles con información de la tabla
                txtarchivo0.Text = fila("DESC_DOC").trim
                txtarchivo0.Tag = "" & fila("CVE_DOC")

                ' The Tag ends as the book key, a space and the view key. For example, CVE_BLOQ 7
                ' and CVE_DOC 52 give "7 52". The view key is stored first so that each branch
                ' below only has to prepend the book.
                If Not IsDBNull(fila("CVE_BLOQ")) AndAlso IsNumeric(fila("CVE_BLOQ")) AndAlso fila("CVE_BLOQ") > 0 Then
                    txtarchivo0.Tag = fila("CVE_BLOQ") & " " & txtarchivo0.Tag
                Else

                    ' This view has no positive book of its own, so its books are looked up
                    ' through its parent template (PLANTILLAPADRE), passed as a parameter. The
                    ' same connection is reused, and Fill opens and closes it as needed.
                    cadena = "SELECT CVE_BLOQ, DES_BLOQ FROM dbCONF_BLOQ WHERE CVE_DOC = @CVE_DOC"
                    Dim miComando2 As SqlDataAdapter = New SqlDataAdapter(cadena, miConexion)
                    miComando2.SelectCommand.Parameters.AddWithValue("@CVE_DOC", fila("PLANTILLAPADRE"))

                    Dim dtBooks As New DataTable
                    miComando2.Fill(dtBooks)

                    ' With several books the user must pick one from an unfiltered list.
                    ' Cancelling clears both Text and Tag, so no view key is left without its
                    ' book.
                    If dtBooks.Rows.Count > 1 Then

                        'Mostrar ayuda de books
                        Dim dwBookSel As DataRow = ayudaF4x_(dtBooks, "", "Ayuda de Books", "DES_BLOQ", "Descripción", "", "", "", "", "", "")

                        If dwBookSel IsNot Nothing Then
                            txtarchivo0.Tag = dwBookSel("CVE_BLOQ") & " " & txtarchivo0.Tag
                        Else
                            MessageBox.Show("Es necesario elegir un book", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtarchivo0.Text = ""
                            txtarchivo0.Tag = ""
                        End If
                    ElseIf dtBooks.Rows.Count = 1 Then
                        ' With exactly one book, that book is taken without asking.
                        txtarchivo0.Tag = dtBooks.Rows(0)("CVE_BLOQ") & " " & txtarchivo0.Tag
                    Else
                        ' With no book the view cannot be used, and the selection is discarded.
                        MessageBox.Show("Esta vista no puede ser utilizada debido a que no tiene un book", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtarchivo0.Text = ""
                        txtarchivo0.Tag = ""
                    End If


                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Error en la función ayudaVISTAs_(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            miConexion.Dispose()
            miComando.Dispose()
        End Try
    End Sub
    Private Shared Sub ayudaTABLEROS_(ByRef txtarchivo0 As TextBox)
        Dim cadena As String
        Dim miConexion As SqlConnection = Nothing
        Dim miComando As SqlDataAdapter = Nothing
        Try

            miConexion = New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            cadena = "SELECT ID, NOMBRE20, FORREP20 FROM dbEFCONF20 WHERE ESTATUS = 'A' ORDER BY FORREP20, NOMBRE20;"
            miComando = New SqlDataAdapter(cadena, miConexion)
            Dim tabla As New DataTable
            Dim fila As DataRow

            miComando.Fill(tabla)

            ' The initial search text is empty, so the list opens unfiltered whatever the box
            ' holds. Rows are ordered by FORREP20, then by name, and the ID is what gets searched.
            fila = ayudaF4x_(tabla, "", "Ayuda de Tableros", "ID", "ID", "NOMBRE20", "TABLERO", "FORREP20", "TIPO", "", "") 'Llamada a la ayuda de F4, para Concentrado
            If fila IsNot Nothing Then 'Si se encontró el valor buscado o el usuario pulsó f4
                'Se llenan los controles con información de la tabla
                txtarchivo0.Text = fila("NOMBRE20").trim
                ' Prefixing "" makes the Tag a string rather than the raw ID value.
                txtarchivo0.Tag = "" & fila("ID")
            End If

        Catch ex As Exception
            MessageBox.Show("Error en la función AyudaTABLEROS_(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            miConexion.Dispose()
            miComando.Dispose()
        End Try
    End Sub

    Private Shared Sub DashboardHelp_(ByRef txtarchivo0 As TextBox)
        Dim cadena As String
        Dim miConexion As SqlConnection = Nothing
        Dim miComando As SqlDataAdapter = Nothing
        Try

            miConexion = New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            ' Only FORREP20 = 'R' entries are listed, ordered by name. Otherwise this matches
            ' ayudaTABLEROS_.
            cadena = "SELECT ID, NOMBRE20, FORREP20 FROM dbEFCONF20 WHERE ESTATUS = 'A' and forrep20='R' ORDER BY NOMBRE20;"
            miComando = New SqlDataAdapter(cadena, miConexion)
            Dim tabla As New DataTable
            Dim fila As DataRow

            miComando.Fill(tabla)

            fila = ayudaF4x_(tabla, "", "Ayuda de Tableros", "ID", "ID", "NOMBRE20", "TABLERO", "FORREP20", "TIPO", "", "") 'Llamada a la ayuda de F4, para Concentrado
            If fila IsNot Nothing Then 'Si se encontró el valor buscado o el usuario pulsó f4
                'Se llenan los controles con información de la tabla
                txtarchivo0.Text = fila("NOMBRE20").trim
                txtarchivo0.Tag = "" & fila("ID")
            End If

        Catch ex As Exception
            MessageBox.Show("Error en la función DashboardHelp_(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            miConexion.Dispose()
            miComando.Dispose()
        End Try
    End Sub

    Public Shared Sub TaskListHelp(sender As Object)
        Try
            Dim oTaskListBAL = New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_TaskList
            'Para las ayudas es necesario usar un datatable
            Dim dt As DataTable = oTaskListBAL.GetSimpleHelpTable

            'sacar los datos
            Dim fila As DataRow = ayudaF4x_(dt, sender.Text, "Ayuda de Listas de Tareas", dt.Columns(0).ColumnName, "ID", dt.Columns(2).ColumnName, "Nombre", "", "", "", "")

            'se levanto la ayuda se selecciono algo
            If Not fila Is Nothing Then
                ' This relies on column positions. Column 0 holds the key, which is searched and
                ' written to Tag. Column 2 holds the name, which is shown and written to Text.
                ' sender is late-bound here, so the object only needs Text and Tag members.
                sender.Text = fila(dt.Columns(2).ColumnName).ToString.Trim
                sender.Tag = "" & fila(dt.Columns(0).ColumnName)
            End If

        Catch ex As Exception
            MessageBox.Show($"TaskListHelp: {ex.Message}")
        End Try
    End Sub

    Private Shared Sub ayudaCAPTURAS_(ByRef txtarchivo0 As TextBox)
        'Llamada a la ayuda de F4
        Try
            Dim oPolicyBAL = New MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL
            'Para las ayudas es necesario usar un datatable
            Dim dt As DataTable = oPolicyBAL.GetSimpleHelpTable()

            Dim dwFila As DataRow = ayudaF4x_(dt, txtarchivo0.Text, "Ayuda de Capturas Enc/Detalle", "NOMBRE", "Descripción", "ID", "Id", "", "", "", "")

            'Se levanto la ayuda se selecciono algo?
            If dwFila IsNot Nothing Then
                txtarchivo0.Text = dwFila("NOMBRE").ToString().Trim
                ' The ID is stored as trimmed text, as in TemplateHelp.
                txtarchivo0.Tag = dwFila("ID").ToString().Trim
            End If

        Catch ex As Exception
            MessageBox.Show("Error en SC210030.TemplateHelp: " & ex.Message, "Aviso")
        End Try
    End Sub



End Class
End Namespace
