' A two-panel wizard copies the values of one header field in a source book into a header field of
' a target book, matching rows on a key field chosen in each book. Panel one collects the source
' book and its key and value fields through lookup dialogs, shows a sample in DataGrid3 and checks
' in the database that the source key is unique; only then does panel two open. Panel two collects
' the target book and fields the same way, shows a sample in DataGrid4, checks that the field
' types match the source choices, and runs one UPDATE joining the two header tables. Each field
' box keeps the display name in Text and the column name in Tag, and only the Tag values go into
' the SQL.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL].CONFIG
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer


Namespace eBOOK
Public Class frmUpdateBookFromBook


    Dim HitInfo As DataGrid.HitTestInfo
    ''' <summary>
    ''' Header table of the source book, set by BookNameHelp. It is the source side of both
    ''' verifyUniqueness and performUpdate, and it stays empty until a source book has been picked.
    ''' </summary>
    Dim headerTableName As String = ""
    Private ds As DataSet
    Dim selectable() As Integer
    Private TextBoxColumn As DataGridTextBoxColumn()
    Private inicio As Boolean = True
    Private useConfObject As Boolean = True
    Private filesArray() As String
    ''' <summary>
    ''' These four hold the "tipocampo" codes of the chosen key and value fields. The lookups fill
    ''' them, and validateTargetBookField requires each source code to equal its target counterpart.
    ''' </summary>
    Private SourceKeyType As String
    Private SourceFieldType As String
    Private TargetKeyType As String
    Private TargetFieldType As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The form opens on panel one with panel two disabled, so no target field can be edited before
    ''' the source passes validation.
    ''' </summary>
    Private Sub frmUpdateBookFromBook_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.pnlAreaTrabajo1.Enabled = True
        Me.pnlAreaTrabajo1.BringToFront()
        Me.pnlAreaTrabajo2.Enabled = False
    End Sub

    Private Sub btnContinuar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinuar1.Click
        validateSourceBook()
    End Sub

    ''' <summary>
    ''' An empty book name empties and disables both field boxes, so no field text stays on screen
    ''' without a book.
    ''' </summary>
    Private Sub txtBookName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBookName.TextChanged

        If txtBookName.Text.Trim.Length = 0 Then
            txtFieldName.Text = ""
            txtFieldName.Enabled = False
            txtKeyFieldName.Text = ""
            txtKeyFieldName.Enabled = False
        Else
            txtFieldName.Enabled = True
            txtKeyFieldName.Enabled = True
        End If
    End Sub

    Private Sub txtBookName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBookName.KeyDown
        If e.KeyCode = Keys.F4 Then BookNameHelp()
    End Sub

    ''' <summary>
    ''' Opens a lookup over all books, filtered by the current text. On a pick, the description goes
    ''' into Text and the book key into Tag, which also fires TextChanged and enables the field
    ''' boxes. The header table is loaded and the sample grid filled, and the earlier key and value
    ''' choices are cleared because they belonged to the previous book.
    ''' </summary>
    Private Sub BookNameHelp()
        Dim Book As DataRow
        Try
            Book = ayudaF4x_(CLS_BLOQUE.GetAllDescBloques(), txtBookName.Text, "Ayuda de Books", "des_bloq", "Descripcion", "cve_bloq", "Clave", "", "", "", "")
            If Not Book Is Nothing Then
                Me.Cursor = Cursors.WaitCursor
                txtBookName.Text = Book("DES_BLOQ").ToString.Trim
                txtBookName.Tag = Book("CVE_BLOQ").ToString.Trim
                ' Tag holds the key as a string; a value that can't be converted to Integer throws
                ' and is handled by the Catch below.
                Dim bookInfo As CLS_BookInfo = New CLS_Book().GetBook(CType(txtBookName.Tag, Integer))
                headerTableName = bookInfo.HeaderTableName
                showBookSample(txtBookName.Tag, DataGrid3)

                txtKeyFieldName.Text = ""
                txtKeyFieldName.Tag = ""
                txtFieldName.Text = ""
                txtFieldName.Tag = ""
                txtKeyFieldName.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show("Error al obtener informacion de Book: " & ex.Message, "Error")
            ' Without its header table the book can't be used; the empty name clears the fields too.
            txtBookName.Text = ""
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds "select top 10 &lt;columna&gt; as [&lt;nombre&gt;],... from &lt;TAB_ENC&gt;;" from
    ''' the book's template fields and binds the result to the given grid. For example, fields
    ''' C1/Fecha and C2/Monto give "select top 10 C1 as [Fecha],C2 as [Monto] from" the header
    ''' table. Both validators read the grid's row count, so a sample of zero rows blocks the
    ''' wizard.
    ''' </summary>
    Private Sub showBookSample(ByVal bookId As String, ByVal datagrid3 As DataGrid)
        Dim Fields As New DataTable
        Dim dt1 As New DataTable
        Dim Template As New CLS_BLOQUE(CInt(bookId))
        Dim TemplateHeader As String = Template.TAB_ENC
        Fields = Template.GetAllTemplateFields()
        Dim sSql As String
        sSql = "select top 10 "
        Dim i As Integer
        ' The loop counts from 1 so that the i = Count test leaves out the comma after the last
        ' column; with no fields the select list is empty and the query falls into the Catch.
        For i = 1 To Fields.Rows.Count
            sSql = sSql & Fields.Rows(i - 1).Item("columna") & " as [" & Fields.Rows(i - 1).Item("nombre") & "]"
            If Not (i = Fields.Rows.Count) Then sSql = sSql & ","
        Next
        sSql = sSql & " from " & TemplateHeader & ";"
        Dim cls_ As New PROCNASA.DataAccess.CLS_DATA(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
        cls_.SetDataAdapter_(sSql)

        dt1 = New DataTable("DataSource")
        Try
            Me.Cursor = Cursors.WaitCursor
            cls_.DataAdapter.Fill(dt1)
        Catch ex As Exception
            MessageBox.Show("Error al obtener informacion actual de Book: " & ex.Message, "Error")
            ' On failure the grid shows the empty table, so the book counts as having no rows.
            datagrid3.DataSource = dt1
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try
        datagrid3.DataSource = dt1
        ' Lets the grid repaint before control returns to the lookup that called this.
        Application.DoEvents()
    End Sub

    Private Sub frmUpdateBookFromBook_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If inicio Then
            inicio = False
        End If
    End Sub

    Private Sub txtKeyFieldName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKeyFieldName.KeyDown
        If e.KeyCode = Keys.F4 Then KeyFieldNameHelp()
    End Sub

    ''' <summary>
    ''' Lists all template fields of the source book and accepts only header-section fields (tiposec
    ''' "E"), since the uniqueness check and the update both query the header table. The pick sets
    ''' the display name, the column name in Tag and SourceKeyType.
    ''' </summary>
    Private Sub KeyFieldNameHelp()
        Dim keyField As DataRow
        Dim oTemplateBook As New CLS_BLOQUE(CInt(txtBookName.Tag))
        keyField = ayudaF4x_(oTemplateBook.GetAllTemplateFields, txtKeyFieldName.Text, "Ayuda de Campos", "nombre", "Descripcion", "tipocampo", "Tipo", "tiposec", "Seccion", "", "")
        If Not keyField Is Nothing Then
            ' A rejected pick leaves the earlier key selection and its type unchanged.
            If keyField("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtKeyFieldName.Text = keyField("nombre")
            txtKeyFieldName.Tag = keyField("columna")

            SourceKeyType = keyField("tipocampo")

            txtFieldName.Focus()
        End If
    End Sub

    Private Sub txtFieldName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFieldName.TextChanged

    End Sub

    Private Sub txtFieldName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFieldName.KeyDown
        If e.KeyCode = Keys.F4 Then FieldNameHelp()
    End Sub

    ''' <summary>
    ''' Works like KeyFieldNameHelp but draws from GetCamposPlantilla, sets SourceFieldType and
    ''' leaves focus where it is.
    ''' </summary>
    Private Sub FieldNameHelp()
        Dim fieldName As DataRow
        Dim oTemplateBook As New CLS_BLOQUE(CInt(txtBookName.Tag))
        fieldName = ayudaF4x_(oTemplateBook.GetCamposPlantilla(), txtFieldName.Text, "Ayuda de Campos", "nombre", "Descripcion", "tipocampo", "Tipo", "tiposec", "Seccion", "", "")
        If Not fieldName Is Nothing Then
            If fieldName("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtFieldName.Text = fieldName("nombre")
            txtFieldName.Tag = fieldName("columna")

            SourceFieldType = fieldName("tipocampo")

        End If
    End Sub

    ''' <summary>
    ''' Panel one is disabled once panel two comes forward, so the source choices stay fixed until
    ''' btnRegresar2 brings panel one back.
    ''' </summary>
    Private Sub validateSourceBook()
        Dim bookValid As Boolean = False
        bookValid = validateBookField()
        If bookValid = True Then
            Me.pnlAreaTrabajo2.Enabled = True
            Me.pnlAreaTrabajo2.BringToFront()
            txtTargetBookName.Focus()
            Me.pnlAreaTrabajo1.Enabled = False
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, which shows a message and focuses the
    ''' box involved. The database uniqueness query runs only after every local check has passed.
    ''' </summary>
    Private Function validateBookField() As Boolean
        If txtBookName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Book Origen", "Aviso")
            txtBookName.Focus()
            Return False
        ElseIf txtKeyFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo 'Llave'", "Aviso")
            txtKeyFieldName.Focus()
            Return False
        ElseIf txtFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo 'Fuente'", "Aviso")
            txtFieldName.Focus()
            Return False
        ElseIf DataGrid3.DataSource.rows.count = 0 Then
            MessageBox.Show("El Book Origen no tiene registros. Favor de revisar", "Aviso")
            Return False
        End If
        Return verifyUniqueness()
    End Function

    Private Sub txtTargetBookName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTargetBookName.TextChanged
        If txtTargetBookName.Text.Trim.Length = 0 Then
            txtTargetFieldName.Text = ""
            txtTargetFieldName.Enabled = False
            txtTargetKeyFieldName.Text = ""
            txtTargetKeyFieldName.Enabled = False
        Else
            txtTargetFieldName.Enabled = True
            txtTargetKeyFieldName.Enabled = True
        End If
    End Sub

    Private Sub txtTargetBookName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTargetBookName.KeyDown
        If e.KeyCode = Keys.F4 Then TargetBookNameHelp()
    End Sub

    Private Sub TargetBookNameHelp()
        Dim targetBook As DataRow
        Try
            targetBook = ayudaF4x_(CLS_BLOQUE.GetAllDescBloques(), txtTargetBookName.Text, "Ayuda de Books", "des_bloq", "Descripcion", "cve_bloq", "Clave", "", "", "", "")
            If Not targetBook Is Nothing Then
                Me.Cursor = Cursors.WaitCursor
                txtTargetBookName.Text = targetBook("DES_BLOQ").ToString.Trim
                txtTargetBookName.Tag = targetBook("CVE_BLOQ").ToString.Trim
                showBookSample(txtTargetBookName.Tag, DataGrid4)

                txtTargetKeyFieldName.Text = ""
                txtTargetKeyFieldName.Tag = ""
                txtTargetFieldName.Text = ""
                txtTargetFieldName.Tag = ""
                txtTargetKeyFieldName.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show("Error al obtener informacion de Book: " & ex.Message, "Error")
            txtTargetBookName.Text = ""
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Compares the total row count of the source header table with its count of distinct key
    ''' values. They are equal only when each row has its own key, so each target row can join to at
    ''' most one source row. For example, keys 1,2,2,3,4 give 5 against 4 and are rejected.
    ''' COUNT(DISTINCT) skips NULLs, so keys 1,2,3,4,NULL also give 5 against 4.
    ''' </summary>
    Private Function verifyUniqueness() As Boolean
        Dim sSqlCount1 As String
        Dim sSqlCount2 As String
        sSqlCount1 = "select count(*) as total1 from " & headerTableName & ";"
        sSqlCount2 = "select count(distinct " & txtKeyFieldName.Tag & ") as total2 from " & headerTableName & ";"
        Dim conn As New SqlConnection(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
        Dim command1 As New SqlCommand(sSqlCount1, conn)
        Dim command2 As New SqlCommand(sSqlCount2, conn)
        Dim Total1 As Integer
        Dim Total2 As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Both commands share the one connection opened here; the Finally closes it on every
            ' return path, including errors.
            conn.Open()
            Total1 = command1.ExecuteScalar
            Total2 = command2.ExecuteScalar
            If Not Total1 = Total2 Then
                MessageBox.Show("Los valores del campo 'Llave' en el book Origen no son unicos. Favor de revisar", "Aviso")
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("Error en funcion verifyUniqueness: " & ex.Message, "Aviso")
            Return False
        Finally
            conn.Close()
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Goes back to panel one without clearing any target selection.
    ''' </summary>
    Private Sub btnRegresar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegresar2.Click
        Me.pnlAreaTrabajo1.Enabled = True
        Me.pnlAreaTrabajo1.BringToFront()
        txtBookName.Focus()
        Me.pnlAreaTrabajo2.Enabled = False
    End Sub

    Private Sub txtTargetKeyFieldName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTargetKeyFieldName.TextChanged

    End Sub

    Private Sub txtTargetKeyFieldName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTargetKeyFieldName.KeyDown
        If e.KeyCode = Keys.F4 Then targetKeyFieldNameHelp()
    End Sub

    ''' <summary>
    ''' Mirrors KeyFieldNameHelp for the target book, requires a header-section field and records
    ''' TargetKeyType for the type comparison.
    ''' </summary>
    Private Sub targetKeyFieldNameHelp()
        Dim keyField As DataRow
        Dim oTemplateBook As New CLS_BLOQUE(CInt(txtTargetBookName.Tag))
        keyField = ayudaF4x_(oTemplateBook.GetAllTemplateFields, txtTargetKeyFieldName.Text, "Ayuda de Campos", "nombre", "Descripcion", "tipocampo", "Tipo", "tiposec", "Seccion", "", "")
        If Not keyField Is Nothing Then
            If keyField("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtTargetKeyFieldName.Text = keyField("nombre")
            txtTargetKeyFieldName.Tag = keyField("columna")

            TargetKeyType = keyField("tipocampo")

            txtTargetFieldName.Focus()
        End If
    End Sub

    Private Sub txtTargetFieldName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTargetFieldName.KeyDown
        If e.KeyCode = Keys.F4 Then targetFieldNameHelp()
    End Sub

    ''' <summary>
    ''' Mirrors FieldNameHelp for the target book and records TargetFieldType.
    ''' </summary>
    Private Sub targetFieldNameHelp()
        Dim fieldName As DataRow
        Dim oTemplateBook As New CLS_BLOQUE(CInt(txtTargetBookName.Tag))
        fieldName = ayudaF4x_(oTemplateBook.GetCamposPlantilla(), txtTargetFieldName.Text, "Ayuda de Campos", "nombre", "Descripcion", "tipocampo", "Tipo", "tiposec", "Seccion", "", "")
        If Not fieldName Is Nothing Then
            If fieldName("tiposec") <> "E" Then
                MessageBox.Show("Debe seleccionar un campo de la seccion 'Encabezado'", "Aviso")
                Exit Sub
            End If
            txtTargetFieldName.Text = fieldName("nombre")
            txtTargetFieldName.Tag = fieldName("columna")

            TargetFieldType = fieldName("tipocampo")

        End If
    End Sub

    Private Sub btnContinuar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinuar2.Click
        validateTargetBook()
    End Sub

    ''' <summary>
    ''' The form closes only after performUpdate returns True; on any failure it stays open with all
    ''' selections in place so the user can retry.
    ''' </summary>
    Private Sub validateTargetBook()
        Dim validations As Boolean
        Dim success As Boolean
        validations = validateTargetBookField()
        If validations = True Then
            success = performUpdate()
            If success = True Then
                MessageBox.Show("Proceso terminado correctamente", "Aviso")
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Besides the required boxes and a non-empty sample, this requires the source and target type
    ''' codes to match for both the key and the value field.
    ''' </summary>
    Private Function validateTargetBookField() As Boolean
        If txtTargetBookName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Book Destino", "Aviso")
            txtTargetBookName.Focus()
            Return False
        ElseIf txtTargetKeyFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo 'Llave'", "Aviso")
            txtTargetKeyFieldName.Focus()
            Return False
        ElseIf txtTargetFieldName.Text.Trim.Length = 0 Then
            MessageBox.Show("Por favor seleccione el Campo a actualizar", "Aviso")
            txtTargetFieldName.Focus()
            Return False
        ElseIf DataGrid4.DataSource.rows.count = 0 Then
            MessageBox.Show("El Book Destino no tiene registros. Favor de revisar", "Aviso")
            Return False
        ElseIf Not SourceKeyType = TargetKeyType Then
            MessageBox.Show("Los tipos de datos del campo Llave no coinciden. Favor de revisar", "Aviso")
            Return False
        ElseIf Not SourceFieldType = TargetFieldType Then
            MessageBox.Show("Los tipos de datos del campo a actualizar no coinciden. Favor de revisar", "Aviso")
            Return False
        ElseIf txtBookName.Text.Trim = txtTargetBookName.Text.Trim And txtKeyFieldName.Text.Trim = txtTargetKeyFieldName.Text.Trim And txtFieldName.Text.Trim = txtTargetFieldName.Text.Trim Then
            MessageBox.Show("La configuracion seleccionada es invalida" & vbCrLf & "El campo Llave y el campo a actualizar no pueden ser iguales en el mismo book", "Aviso")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds "begin tran; update a set a.&lt;target field&gt;=b.&lt;source field&gt; from
    ''' &lt;target header&gt; a JOIN &lt;source header&gt; b ON (a.&lt;target key&gt;=b.&lt;source
    ''' key&gt;); commit tran;" and runs it on the system connection. The inner join leaves target
    ''' rows without a matching source key unchanged.
    ''' </summary>
    Private Function performUpdate() As Boolean
        Dim TargetTemplate As New CLS_BLOQUE(CInt(txtTargetBookName.Tag))
        Dim TargetTemplateHeader As String
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The target's header table is read here, inside the Try, so a failure shows the error
            ' message instead of escaping the handler.
            TargetTemplateHeader = TargetTemplate.TAB_ENC
            If SqlHelper.ExecuteNonQuery("begin tran; " & "update a set a." & txtTargetFieldName.Tag & "=b." & txtFieldName.Tag & " from " & TargetTemplateHeader & " a JOIN " & headerTableName & " b ON " & "(a." & txtTargetKeyFieldName.Tag & "=b." & txtKeyFieldName.Tag & "); commit tran;", PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("Error en funcion PerformUpdate: " & ex.Message, "Aviso")
            Return False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Escape closes the form at any step without running the update.
    ''' </summary>
    Private Sub frmUpdateBookFromBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking any field box opens the same lookup as pressing F4 in it.
    ''' </summary>
    Private Sub txtTargetBookName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTargetBookName.DoubleClick
        TargetBookNameHelp()
    End Sub

    Private Sub txtTargetKeyFieldName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTargetKeyFieldName.DoubleClick
        targetKeyFieldNameHelp()
    End Sub

    Private Sub txtTargetFieldName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTargetFieldName.DoubleClick
        targetFieldNameHelp()
    End Sub

    Private Sub txtBookName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBookName.DoubleClick
        BookNameHelp()
    End Sub

    Private Sub txtKeyFieldName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKeyFieldName.DoubleClick
        KeyFieldNameHelp()
    End Sub

    Private Sub txtFieldName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFieldName.DoubleClick
        FieldNameHelp()
    End Sub

    Private Sub txtBookName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBookName.KeyPress
    End Sub

    ''' <summary>
    ''' Opens the documentation page in Internet Explorer, passing the assembly name and this form's
    ''' Name as query parameters.
    ''' </summary>
    Private Sub DocumentationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationButton.Click
        Dim TargetUrl As String
        Dim MN As String = My.Resources.AssemblyName
        TargetUrl = String.Format("http://www.vendor.example/Extranet/FindDocumentation.aspx?MN={0}&FN={1}", MN, Me.Name)
        Process.Start("IExplore.exe", TargetUrl)
    End Sub
End Class
End Namespace
