Imports Bestcode.MathParser
Imports LORVAVEX.PROCNASA.Forms
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.eBookPresentation


Namespace eBOOK
Partial Public Class EP150010
#Region "Variables Locales"
    ''' <summary>
    ''' Set by startProcess from the selected book. They are spliced as-is into every statement that
    ''' EvalTotals, EvalFormulas and getExternalFormulas build, so those methods must run only after
    ''' startProcess has filled them.
    ''' </summary>
    Dim masterTableName As String = ""
    Dim detailTableName As String = ""
    Dim newTableName As String = ""
    Dim masterBookId As Integer = 0
    ''' <summary>
    ''' Template key taken from the book record. Each query on dbDOC_NUM03 filters CVE_DOC by it, so
    ''' it selects the variable master, the formula rows and the totalizable rows together.
    ''' </summary>
    Dim templateId As Integer = 0

    ''' <summary>
    ''' Prefix for session keys, giving names such as "CALCS.BOOK_ID" and "CALCS.FORMULA1" through
    ''' "CALCS.FORMULA9".
    ''' </summary>
    Private Const ModuleName As String = "CALCS."
    ''' <summary>
    ''' When this holds a non-empty value after loadSessionVariables, the Load handler runs the
    ''' calculation silently and then disposes the form.
    ''' </summary>
    Public bookIdRequested As String
    Public SessionId As String
    ''' <summary>
    ''' Raw SET fragments copied from the session. getExternalFormulas joins the non-empty ones, in
    ''' order 1 to 9, into one UPDATE on the master table.
    ''' </summary>
    Dim ExternalFormula1 As String = ""
    Dim ExternalFormula2 As String = ""
    Dim ExternalFormula3 As String = ""
    Dim ExternalFormula4 As String = ""
    Dim ExternalFormula5 As String = ""
    Dim ExternalFormula6 As String = ""
    Dim ExternalFormula7 As String = ""
    Dim ExternalFormula8 As String = ""
    Dim ExternalFormula9 As String = ""


#End Region
    'requiere pasar la variable global bookid

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A manual run uses non-silent mode, so EvalFormulas reports its outcome in a message box.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        startProcess(False)
    End Sub
    ''' <summary>
    ''' Order matters here: totals are written in their own batch before the formula batch runs. Any
    ''' formula that refers to a TOT_ column therefore reads the freshly summed value. Both batches
    ''' depend on the table names and templateId set at the top of this method.
    ''' </summary>
    Private Sub startProcess(ByVal silentmode As Boolean)
        Dim dt As DataTable = Nothing
        Dim dt2 As DataTable = Nothing
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Only the text is checked; the book key itself comes from the Tag, which getHelp or
            ' the Load handler set.
            If txtMasterName.Text = "" Then
                MessageBox.Show("Debe especificar el nombre del book a actualizar. Presione <F4> para ayuda")
                Me.txtMasterName.Focus()
                Exit Sub
            End If
            Dim bookData As MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = (New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(Me.txtMasterName.Tag)
            Me.masterTableName = bookData.HeaderTableName
            detailTableName = bookData.DetailTableName
            masterBookId = txtMasterName.Tag
            templateId = bookData.TemplateId
            'primero hace los totales
            getTotalizableFieldList(dt2)
            ' If the totals query failed, dt2 is still Nothing and EvalTotals returns at once; the
            ' formula pass still runs.
            EvalTotals(dt2, silentmode)
            getFormulaFieldList(dt)
            EvalFormulas(dt, silentmode)
        Catch ex As Exception
            MessageBox.Show("Error en StartProcess: " & ex.Message)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Returns only rows with a non-empty formula, ordered by ordencalculo. The UPDATEs are
    ''' appended in that order and run sequentially in one batch, so a later formula sees columns
    ''' written by an earlier one.
    ''' </summary>
    Private Sub getFormulaFieldList(ByRef dt As DataTable)
        Dim sql As String = "select * FROM dbDOC_NUM03 WHERE (CVE_DOC = " & templateId & ") and formula<>'' " &
            "order by ordencalculo;"
        Try
            dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            MessageBox.Show("Error en funcion getFormulaFieldList: " & ex.Message)
        End Try
    End Sub
    Private Sub getTotalizableFieldList(ByRef dt As DataTable)
        ' Rows flagged totalizable=1. EvalTotals later skips those whose TIPO_SEC is "E".
        Dim sql As String = "select * FROM dbDOC_NUM03 WHERE (CVE_DOC = " & templateId & ") and totalizable=1;"
        Try
            dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            MessageBox.Show("Error en funcion getTotalizableFieldList: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one batch: BEGIN TRAN, the optional external UPDATE, one UPDATE per formula row, then
    ''' COMMIT. It executes the batch once. Each formula is written with the single-letter LETRA
    ''' codes of the template and is rewritten into column names before being embedded.
    ''' </summary>
    Private Sub EvalFormulas(ByRef dt As DataTable, ByVal silentMode As Boolean)
        If dt Is Nothing Then Exit Sub
        Dim sql As String = "BEGIN TRAN;"
        sql &= getExternalFormulas()
        Dim calcParser As Bestcode.MathParser.MathParser
        Dim x As Integer
        Dim Vars() As String
        Dim formula As String
        'traer el maestro de variables del book
        Dim varsql As String = "select * FROM dbDOC_NUM03 WHERE (CVE_DOC = " & templateId & ");"
        Dim dtVars As DataTable
        Try
            ' Every LETRA of the template is registered with the parser at value 0. This lets
            ' Parse accept any of them, and GetVariables then lists exactly these registered
            ' names.
            dtVars = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(varsql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            calcParser = New Bestcode.MathParser.MathParser()
            calcParser.DeleteAllVars()
            Dim bVar As String
            For x = 1 To dtVars.Rows.Count
                bVar = dtVars.Rows(x - 1)("LETRA")
                calcParser.CreateVar(bVar, 0, Nothing)
            Next

            Dim fields As String, fieldSection As String
            Dim fname As String
            For x = 1 To dt.Rows.Count
                Dim y As Integer = 0
                Dim i As Integer = 0
                Dim UsedVars(-1) As String
                fields = dt.Rows(x - 1)("FORMULA").ToString.Trim
                fname = dt.Rows(x - 1)("NOMBRE").ToString.Trim
                fieldSection = dt.Rows(x - 1)("TIPO_SEC").ToString.Trim
                formula = fields
                calcParser.Expression = fields
                ' Parsing is needed before IsVariableUsed can tell which registered variables
                ' actually appear in this expression. UsedVars grows one slot per match through
                ' ReDim Preserve.
                calcParser.Parse()
                Vars = calcParser.GetVariables()
                For y = 1 To Vars.Length
                    If calcParser.IsVariableUsed(Vars(y - 1)) Then
                        ReDim Preserve UsedVars(i)
                        UsedVars(i) = Vars(y - 1)
                        i += 1
                    End If
                Next
                ' tbPos collects every occurrence of every used variable as a pair of name and
                ' 1-based position. The GoTo loop keeps searching after each hit, so repeated
                ' letters are all recorded.
                Dim pos As Integer = 1
                Dim tbPos As New DataTable
                Dim colUsedVar As New DataColumn("usedVar")
                tbPos.Columns.Add(colUsedVar)
                Dim colPosition As New DataColumn("position", GetType(Integer))
                tbPos.Columns.Add(colPosition)
                For y = 1 To UsedVars.Length
                    pos = 1
FindNextVarPos_:
                    ' InStr returns 0 when nothing more is found. Since pos is at least 1, the
                    ' test i >= pos then fails and the search for this variable ends.
                    i = InStr(pos, fields, UsedVars(y - 1))
                    If i >= pos Then
                        ' A letter inside a longer name (D in ROUND, A in AB) is not this variable.
                        If IsNameChar(fields, i - 1) OrElse IsNameChar(fields, i + UsedVars(y - 1).Length) Then
                            ' A rejected hit resumes one character later. Example: in "A+AB*A" the
                            ' search for A records position 1, rejects position 3 because B
                            ' follows it, and records position 6. AB is recorded at position 3.
                            pos = i + 1
                            GoTo FindNextVarPos_
                        End If
                        Dim drUsedPos As DataRow = tbPos.NewRow
                        drUsedPos("usedVar") = UsedVars(y - 1)
                        drUsedPos("position") = i
                        tbPos.Rows.Add(drUsedPos)
                        ' After an accepted hit, the search resumes just past the matched name so
                        ' the same text is not counted twice.
                        pos = i + UsedVars(y - 1).Length
                        GoTo FindNextVarPos_
                    End If
                Next

                ' Sorting by position makes the replacements run left to right, which the position
                ' shifting below relies on.
                Dim tbPosView As DataRow() = tbPos.Select("1=1", "position")

                For y = 1 To tbPosView.Length
                    Dim tmpUsedVar As String = tbPosView(y - 1)("usedVar")
                    Dim tmpPos As Integer = tbPosView(y - 1)("position")
                    Dim tmpReplace As String
                    ' The lookup always finds a row, because every parser variable was created
                    ' from dtVars.
                    Dim dr() As DataRow = dtVars.Select("LETRA='" & tmpUsedVar & "'")
                    ' Formulas in section "E" use bare column names. Other sections qualify each
                    ' name with the variable's own TIPO_SEC for the joined detail UPDATE built
                    ' below.
                    If fieldSection = "E" Then
                        tmpReplace = dr(0)("NOMBRE")
                    Else
                        tmpReplace = dr(0)("TIPO_SEC") & "." & dr(0)("NOMBRE")
                    End If
                    ' Worked example: "A+AB*A" with A mapped to COLA and AB to COLB. Replacing A
                    ' at 1 gives "COLA+AB*A" and shifts the later positions by 3 (3 to 6, 6 to 9).
                    ' AB at 6 then gives "COLA+COLB*A" and shifts 9 to 11. A at 11 finally gives
                    ' "COLA+COLB*COLA".
                    formula = formula.Substring(0, (tmpPos - 1)) & tmpReplace & formula.Substring(tmpPos + tmpUsedVar.Length - 1)
                    For i = y + 1 To tbPosView.Length
                        ' The rows in tbPosView belong to tbPos, so this edits the stored
                        ' positions that the following iterations read.
                        tbPosView(i - 1)("position") = tbPosView(i - 1)("position") + tmpReplace.Length - tmpUsedVar.Length
                    Next
                Next

                'para cada formula...
                If fieldSection = "E" Then
                    ' Section "E" formulas update every row of the master table; there is no WHERE
                    ' clause.
                    sql &= "update " & masterTableName & "  set " & fname & "=(" & formula & ");"
                Else
                    ' Other sections update every detail row that has a master row with the same
                    ' num_doc, so the formula can read master columns through the join.
                    sql &= "update d set d." & fname & "=(" & formula & ") from " & detailTableName & " d join " & masterTableName & " e ON (d.num_doc=e.num_doc);"
                End If
            Next
            sql &= "COMMIT TRAN;"
            'Ahora ejecuta el update
            Try
                ' The success message appears only when the returned value f is 0; any other value
                ' shows the error notice. In silent mode nothing is shown.
                Dim f As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                If Not silentMode Then
                    If f = 0 Then
                        MessageBox.Show("Formulas calculadas correctamente.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Else
                        MessageBox.Show("Hubo un error al tratar de calcular formulas.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("Error en funcion EvalFormulas: " & ex.Message)
            End Try
        Catch ex As Exception
            ' Errors raised while building the batch, such as a parse failure, are reported
            ' together with the SQL assembled so far.
            MessageBox.Show("Error en funcion EvalFormulas: " & ex.Message & vbNewLine & "sql=" & sql)
        End Try
    End Sub
    ' True when the (1-based) character p of text is a letter, a digit or "_", i.e. part of a name.
    Private Function IsNameChar(ByVal text As String, ByVal p As Integer) As Boolean
        ' Positions outside 1..Length return False, so a variable at the very start or end of the
        ' formula is not rejected.
        Return p >= 1 AndAlso p <= text.Length AndAlso (Char.IsLetterOrDigit(text(p - 1)) OrElse text(p - 1) = "_"c)
    End Function
    ''' <summary>
    ''' For each totalizable field outside section "E", a cursor sums that detail column per num_doc
    ''' and writes each sum into TOT_&lt;field&gt; of the master row with the same num_doc. All
    ''' fields share one transaction batch.
    ''' </summary>
    Private Sub EvalTotals(ByRef dt As DataTable, ByVal silentMode As Boolean)
        Dim x As Integer
        Dim sql As String
        Dim found As Boolean = False
        'initialize sql
        If dt Is Nothing Then Exit Sub
        ' @key01 and @value01 are declared once and reused by every cursor block appended below.
        sql = "BEGIN TRAN;declare @key01 int, @value01 money" & vbNewLine
        Try
            For x = 1 To dt.Rows.Count
                Dim fname As String = dt.Rows(x - 1)("NOMBRE").ToString.Trim
                Dim fieldSection As String = dt.Rows(x - 1)("TIPO_SEC").ToString.Trim
                If fieldSection <> "E" Then
                    found = True
                    ' Each block reuses the cursor name c. It closes and deallocates c before the
                    ' next block declares it again, which the repeated declaration requires.
                    sql &= "declare c cursor forward_only for select num_doc, sum(" & fname & ") as sum01 "
                    ' Detail rows with num_doc of 0 or less are left out of the sums.
                    sql &= "from " & detailTableName & " where num_doc>0 group by num_doc" & vbNewLine
                    sql &= "open c" & vbNewLine &
                        " fetch c into @key01, @value01" & vbNewLine
                    sql &= "while (@@FETCH_STATUS=0) begin " & vbNewLine
                    sql &= "  update " & masterTableName & " set TOT_" & fname & "=@value01 where num_doc=@key01" & vbNewLine
                    sql &= "  fetch c into @key01, @value01 end" & vbNewLine & "close c" & vbNewLine & "deallocate c" & vbNewLine
                End If
            Next
            ' When every field is in section "E", nothing is executed, so the opening BEGIN TRAN
            ' is never sent.
            If Not found Then Exit Sub
            sql &= "COMMIT TRAN;"
            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Catch ex As Exception
                MessageBox.Show("Error en funcion EvalTotals: " & ex.Message)
            End Try
        Catch ex As Exception
            MessageBox.Show("Error en funcion EvalTotals: " & ex.Message & vbNewLine & "sql=" & sql)
        End Try
    End Sub

    Private Sub txtMasterName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMasterName.DoubleClick
        getHelp(sender)
    End Sub

    Private Sub txtMasterName_GotFocus(sender As Object, e As EventArgs) Handles txtMasterName.GotFocus
        ' Shows the F4 hint in the second status-bar panel while the book box has focus; Leave
        ' clears it again.
        StaBar.Panels(1).Text = "<F4> para obtener ayuda"
    End Sub

    Private Sub txtMasterName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtMasterName.KeyDown
        If e.KeyCode = Keys.F4 Then
            getHelp(sender)
        End If
    End Sub

    Private Sub txtMasterName_Leave(sender As Object, e As EventArgs) Handles txtMasterName.Leave
        StaBar.Panels(1).Text = ""
    End Sub
    ''' <summary>
    ''' sender is used late-bound for its text and tag. Both are replaced only when bookHelp returns
    ''' a non-empty key, so a cancelled or failed lookup leaves the box unchanged.
    ''' </summary>
    Private Sub getHelp(ByVal sender As Object)
        Dim sFieldValue As String
        sFieldValue = sender.text
        Dim cve As String = bookHelp(sFieldValue)
        If cve.Length > 0 Then
            sender.text = sFieldValue
            sender.tag = cve
        End If
    End Sub
    ''' <summary>
    ''' The lookup receives the typed text and the des_bloq/cve_bloq column names. On a selection,
    ''' the ByRef bookName is replaced by DES_BLOQ and CVE_BLOQ is returned. No selection or any
    ''' exception returns "".
    ''' </summary>
    Private Function bookHelp(ByRef bookName As String) As String

        Dim dr As DataRow
        Dim cveBook As String = ""

        Try
            dr = Funciones.ayudaF4x_(CoreFoundation.eBook.CLS_BLOQUE.GetAllDescBloques, bookName, "Ayuda de Books", "des_bloq", "Descripcion", "cve_bloq", "Clave", "", "", "", "")
            If Not dr Is Nothing Then
                bookName = dr("DES_BLOQ").ToString.Trim
                cveBook = dr("CVE_BLOQ").ToString.Trim
            End If
            Return cveBook
        Catch ex As Exception
            Return ""
        Finally
            ' The cursor is reset to the default even when the lookup throws.
            Me.Cursor = Cursors.Default
        End Try
    End Function

    Private Sub EP150010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Session values are read first, because they can supply bookIdRequested and the external
        ' formulas used by the silent run below.
        loadSessionVariables()

        If bookIdRequested IsNot Nothing AndAlso bookIdRequested.ToString.Trim.Length > 0 Then
            Dim enteredBook As Integer
            Try
                ' A non-numeric id ends Load and leaves the form open for manual use. An id of 0
                ' disposes the form instead.
                enteredBook = CInt(bookIdRequested)
            Catch ex As Exception
                Exit Sub
            End Try
            If enteredBook = 0 Then
                MyBase.Dispose()
                Exit Sub
            End If
            Dim bookData As MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = (New MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(enteredBook)
            ' A book with no header table name also leaves the form open without calculating.
            If bookData.HeaderTableName.ToString.Trim.Length = 0 Then
                Exit Sub
            Else
                txtMasterName.Tag = enteredBook
                txtMasterName.Text = bookData.Name
                ' DoEvents lets the form process pending messages, such as painting the filled-in
                ' text box, before the silent calculation starts.
                Application.DoEvents()
                startProcess(True)
                ' After the silent run the form disposes itself, so this path works as a one-shot
                ' batch call.
                MyBase.Dispose()
            End If
        End If
    End Sub
    Private Sub loadSessionVariables()
        Try
            ' Variables are read only when the session object reports a non-zero id. Empty values
            ' leave the current field values in place.
            Dim miSesion As New CLS_SESS_VARS(SessionId)
            Dim isValueSet As Boolean
            If miSesion.getSessionId <> 0 Then
                'Book ID
                Dim tmp As String = miSesion.getVar(ModuleName & "BOOK_ID", isValueSet)
                If tmp.Length > 0 Then
                    bookIdRequested = tmp
                End If
                'external formula 1
                tmp = miSesion.getVar(ModuleName & "FORMULA1", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula1 = tmp
                End If
                tmp = miSesion.getVar(ModuleName & "FORMULA2", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula2 = tmp
                End If
                tmp = miSesion.getVar(ModuleName & "FORMULA3", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula3 = tmp
                End If
                tmp = miSesion.getVar(ModuleName & "FORMULA4", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula4 = tmp
                End If
                tmp = miSesion.getVar(ModuleName & "FORMULA5", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula5 = tmp
                End If
                tmp = miSesion.getVar(ModuleName & "FORMULA6", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula6 = tmp
                End If
                tmp = miSesion.getVar(ModuleName & "FORMULA7", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula7 = tmp
                End If
                tmp = miSesion.getVar(ModuleName & "FORMULA8", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula8 = tmp
                End If
                tmp = miSesion.getVar(ModuleName & "FORMULA9", isValueSet)
                If tmp.Length > 0 Then
                    Me.ExternalFormula9 = tmp
                End If

            End If
        Catch ex As Exception
            ' The message includes ex.TargetSite.Name, naming the method where the exception was
            ' raised.
            MessageBox.Show("Error en la función EP150010.loadSessionVariables(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns "" when all nine fragments are empty. Otherwise it returns one UPDATE on the master
    ''' table whose SET list joins the non-empty fragments with commas. Example: FORMULA1 "X=1" and
    ''' FORMULA3 "Y=2" give "UPDATE &lt;master&gt; set X=1,Y=2;". It relies on masterTableName
    ''' already being set by startProcess.
    ''' </summary>
    Private Function getExternalFormulas() As String
        Dim sql As String = ""
        Dim comma As Boolean = False
        If ExternalFormula1.Length = 0 And ExternalFormula2.Length = 0 And ExternalFormula3.Length = 0 And ExternalFormula4.Length = 0 And ExternalFormula5.Length = 0 And ExternalFormula6.Length = 0 And ExternalFormula7.Length = 0 And ExternalFormula8.Length = 0 And ExternalFormula9.Length = 0 Then
            Return sql
        End If
        sql = "UPDATE " & masterTableName & " set "
        If ExternalFormula1.Length > 0 Then
            sql &= ExternalFormula1
            comma = True
        End If
        If ExternalFormula2.Length > 0 Then
            ' The comma flag puts a separator only between fragments, so empty slots anywhere in
            ' the sequence never produce doubled or leading commas.
            If comma Then
                sql &= ","
            End If
            sql &= ExternalFormula2
            comma = True
        End If
        If ExternalFormula3.Length > 0 Then
            If comma Then
                sql &= ","
            End If
            sql &= ExternalFormula3
            comma = True

        End If
        If ExternalFormula4.Length > 0 Then
            If comma Then
                sql &= ","
            End If
            sql &= ExternalFormula4
            comma = True

        End If
        If ExternalFormula5.Length > 0 Then
            If comma Then
                sql &= ","
            End If
            sql &= ExternalFormula5
            comma = True

        End If
        If ExternalFormula6.Length > 0 Then
            If comma Then
                sql &= ","
            End If
            sql &= ExternalFormula6
            comma = True
        End If
        If ExternalFormula7.Length > 0 Then
            If comma Then
                sql &= ","
            End If
            sql &= ExternalFormula7
            comma = True
        End If
        If ExternalFormula8.Length > 0 Then
            If comma Then
                sql &= ","
            End If
            sql &= ExternalFormula8
            comma = True
        End If
        If ExternalFormula9.Length > 0 Then
            If comma Then
                sql &= ","
            End If
            sql &= ExternalFormula9
            comma = True
        End If
        sql &= ";"
        Return sql
    End Function


End Class
End Namespace
