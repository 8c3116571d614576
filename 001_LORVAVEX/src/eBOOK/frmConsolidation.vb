Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Namespace eBOOK
''' <summary>
''' Windows form that copies level-8 accounts from a second book's header table into the master
''' book's header table, filling in each account's ancestor descriptions and adding one row per
''' department code.
''' </summary>
Public Class frmConsolidation


    ''' <summary>
    ''' Set by startProcess from the two selected books before any query runs. verifyNewCatalog,
    ''' findNewAccounts, getAccAncestors and insertNewAccounts all build their SQL from these two
    ''' table names.
    ''' </summary>
    Private masterTableName As String = ""
    Private newTableName As String = ""
    ''' <summary>
    ''' Written into cve_bloq of every inserted row and used as the key when the folio counter in
    ''' dbCONF_BLOQ is raised.
    ''' </summary>
    Private masterBookId As Integer = 0
    ''' <summary>
    ''' Set by the caller before the form loads. The Load handler parses sMasterBook and sNewBook as
    ''' book ids. catEmpresa and cveEmpresa are read only by verifyNewCatalog, to mark a company row
    ''' as ERROR.
    ''' </summary>
    Public sMasterBook As String = ""
    Public sNewBook As String = ""
    Public catEmpresa As String = ""
    Public cveEmpresa As String = ""

    Private MasterBookIdReq As Integer
    Private NewBookIdReq As Integer
    ''' <summary>
    ''' Turned on by the Load handler only when both ids resolve to named books. It hides the
    ''' informational message boxes, but error messages still appear.
    ''' </summary>
    Private nonInteractiveMode As Boolean = False

    ''' <summary>
    ''' The Integer result of startProcess is discarded here.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        startProcess()

    End Sub

    ''' <summary>
    ''' Returns 0 on success or when there is nothing to insert, and -1 on a validation failure or a
    ''' caught error. The steps must run in this order: validate, load both books, set the
    ''' table-name fields, verify levels, find new accounts, insert, then show the grid.
    ''' </summary>
    Private Function startProcess() As Integer
        Dim dtNewAccounts As DataTable
        Dim dtErrList As DataTable = Nothing

        Try
            Cursor = Cursors.WaitCursor

            DataGrid1.Visible = False

            ' The checks read the visible Text, but the book ids come from Tag. Tag is set by the
            ' F4 lookup or by the Load handler.
            If txtMasterName.Text = "" Then
                MessageBox.Show("Debe especificar el nombre del book maestro. Presione <F4> para ayuda")
                txtMasterName.Focus()
                Return -1
            End If

            If txtSlaveName.Text = "" Then
                MessageBox.Show("Debe especificar el nombre del book a insertar. Presione <F4> para ayuda")
                txtSlaveName.Focus()
                Return -1
            End If

            ' Compares display names, not ids.
            If txtMasterName.Text = txtSlaveName.Text Then
                MessageBox.Show("No se puede especificar el mismo book para ser maestro y book a insertar")
                txtMasterName.Focus()
                Return -1
            End If

            Dim BOOK As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book

            Dim bkMaster As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim bkSlave As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            ' Tag holds either a string id from getHelp or an Integer from the Load handler, and
            ' CInt accepts both.
            bkMaster = BOOK.GetBook(CInt(txtMasterName.Tag))
            bkSlave = BOOK.GetBook(CInt(txtSlaveName.Tag))

            masterTableName = bkMaster.HeaderTableName
            newTableName = bkSlave.HeaderTableName
            ' Assigning the Object Tag to an Integer field relies on implicit late-bound
            ' conversion.
            masterBookId = txtMasterName.Tag

            ' @@@@@ verificar que todas las cuentas del catalogo sean de nivel 8 @@@@@@@
            If verifyNewCatalog(dtErrList) = False Then
                ' verifyNewCatalog fills dtErrList ByRef, so the grid lists the offending accounts
                ' with the columns cuenta, descripcion and nivel.
                DataGrid1.DataSource = dtErrList
                DataGrid1.CaptionText = "Cuentas con nivel diferente a 8 encontradas"
                DataGrid1.Visible = True

                Return -1
            End If

            ' findNewAccounts returns Nothing after it has already shown its own error. That case
            ' returns 0 below without inserting anything.
            dtNewAccounts = findNewAccounts()

            ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
            ' Todas las cuentas ya estan incluidas
            ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
            If dtNewAccounts Is Nothing Then
                Return 0
            ElseIf dtNewAccounts.Rows.Count = 0 Then
                If nonInteractiveMode = False Then
                    MessageBox.Show("Todas las cuentas ya estan incluidas en el catalogo maestro", "Aviso")
                End If
                Return 0
            End If

            ' Throws if the batch fails. The Catch below then shows the message and skips
            ' displaying the grid.
            insertNewAccounts(dtNewAccounts)

            ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
            ' Mostrar Grid de cuentas insertadas
            ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
            DataGrid1.DataSource = dtNewAccounts
            DataGrid1.CaptionText = "Cuentas insertadas"
            DataGrid1.Visible = True

            Return 0
        Catch ex As Exception
            MessageBox.Show("Error en StartProcess: " + ex.Message)
            Return -1
        Finally
            ' Finally also runs on the early Returns, so the wait cursor is cleared on every exit.
            Cursor = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when no account in the new book that is missing from the master has a
    ''' nivel other than 8 or empty. Accounts already in the master are ignored. Example: new-book
    ''' rows A (nivel 8), B (nivel 5, not in master) and C (nivel '') leave B in dt, so the result
    ''' is False.
    ''' </summary>
    Private Function verifyNewCatalog(ByRef dt As DataTable) As Boolean
        Dim sql As String = "select cuenta as cuenta, descuenta as descripcion, nivel as nivel from " + _
                            newTableName + " where (nivel<>8) and (nivel<>'')" + _
                            " and cuenta not in (select cuenta from " + masterTableName + ")"


        Try
            ' dt is assigned before the checks, so the caller receives the error list even when
            ' this returns False.
            dt = SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            ' Si todas las cuentas nuevas son de nivel 8, no hay errores
            If dt.Rows.Count = 0 Then
                Return True
            End If
            ' Marcar  cuentas errneas en Hoteles 
            Dim catEmpresaTableName As String

            ' The company row is marked only when both parameters are non-blank. Otherwise the
            ' method goes straight to the level error.
            If catEmpresa.Trim() <> "" And cveEmpresa.Trim() <> "" Then

                Dim CAT_EMPRESAS As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

                Dim bkCatEmpresa As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

                ' Looks up the company catalog book by the trimmed catEmpresa text rather than by
                ' a numeric id.
                bkCatEmpresa = CAT_EMPRESAS.GetBook(catEmpresa.Trim())
                If bkCatEmpresa.HeaderTableName.Length = 0 Then
                    MessageBox.Show(Application.ProductName & ": El Catalogo de Empresas (parametro 1) está vacío")
                    ' Exit Try jumps past End Try, so the function ends with the default Boolean
                    ' False and no level-error box is shown.
                    Exit Try
                End If
                catEmpresaTableName = bkCatEmpresa.HeaderTableName()

                Dim sqlUpdate As String
                Dim sets As String = ""
                Dim campoEmpresa As String
                campoEmpresa = "CLAVEHOTEL"
                sets = "ConsolidaCtas = 'ERROR', FhaConsolCtas = GETDATE()"
                ' Marks every row of that company whose CLAVEHOTEL equals cveEmpresa and whose
                ' NUM_DOC > 0, recording ERROR and the server time. The key's apostrophes are
                ' doubled for the SQL literal.
                sqlUpdate = "UPDATE " + catEmpresaTableName + " SET " + sets + " WHERE " + campoEmpresa + "= '" + cveEmpresa.Replace("'", "''") + "' AND NUM_DOC > 0;"




                Try
                    ' A result of 0 is taken as success and any other value shows an error box.
                    ' Both outcomes continue to the level error.
                    If SqlHelper.ExecuteNonQuery(sqlUpdate, PROCNASA.GLOBAL.CONFIG.SystemConnectionString) = 0 Then
                    Else
                        MessageBox.Show("Error el ejecutar query " & catEmpresaTableName)
                    End If

                Catch ex As System.Exception
                    ' The inner Catch keeps a failed update from hiding the main outcome: the
                    ' method still reports the level error and returns False.
                    MessageBox.Show("Error el ejecutar query " & sqlUpdate & ex.Message)
                End Try
            End If

            MessageBox.Show("Se encontró por lo menos una cuenta de nivel diferente a 8", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Catch ex As Exception
            MessageBox.Show("Error en funcion verifyNewCatalog: " + ex.Message)
            Return False
        End Try

    End Function

    ' ###########################################################################################
    ' Leer book nuevo y localizar las cuentas que no existen en el catalogo maestro
    ' ###########################################################################################
    Private Function findNewAccounts() As DataTable
        ' Selects accounts that are at level 8 in the new book and absent from the master, adds
        ' eight ancestor columns and fills them through getAccAncestors. Any error, including one
        ' rethrown by getAccAncestors, is shown here, and the method returns Nothing.
        Dim dtNewAccounts As DataTable

        ' Rows with an empty nivel pass verifyNewCatalog but are not selected here, so they are
        ' never inserted.
        Dim sql As String = "select cuenta, descuenta, tipoinf, nivel from " + newTableName + " where nivel=8" + _
                            " and cuenta not in (select cuenta from " + masterTableName + ")"


        Try
            dtNewAccounts = SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            ' Validar anexar a las cuentas una lista de ancestros
            Dim colCta As New DataColumn("cta1")
            ' The columns must exist before getAccAncestors writes to them by name.
            ' insertNewAccounts later reads them by the same names.
            dtNewAccounts.Columns.Add(colCta)

            colCta = New DataColumn("cta2")
            dtNewAccounts.Columns.Add(colCta)

            colCta = New DataColumn("cta3")
            dtNewAccounts.Columns.Add(colCta)

            colCta = New DataColumn("cta4")
            dtNewAccounts.Columns.Add(colCta)

            colCta = New DataColumn("cta5")
            dtNewAccounts.Columns.Add(colCta)

            colCta = New DataColumn("cta6")
            dtNewAccounts.Columns.Add(colCta)

            colCta = New DataColumn("cta7")
            dtNewAccounts.Columns.Add(colCta)

            colCta = New DataColumn("cta8")
            dtNewAccounts.Columns.Add(colCta)

            getAccAncestors(dtNewAccounts)

            Return dtNewAccounts

        Catch ex As Exception
            MessageBox.Show("Error en funcion findNewAccounts: " + ex.Message)
            Return Nothing
        End Try

    End Function

    ' ###########################################################################################
    ' Obtener ancestros de cada cuenta nueva por insertar
    ' Todas las cuentas nuevas son de nivel 8
    ' Ancestros: 1-7
    ' ###########################################################################################
    Private Sub getAccAncestors(ByRef dtNewAcc As DataTable)
        ' Loads the whole new catalog once and resolves each new account's ancestor chain against
        ' it in memory, with no further queries per account.
        Dim dtNewCatalog As DataTable
        Dim sql As String = "select * from " + newTableName + " order by cve_enc;"

        Try
            dtNewCatalog = SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            ' Recorrer tabla de cuentas nuevas para encontrar cuentas ancestros

            Dim i As Integer
            Dim lvl As Integer

            For i = 1 To dtNewAcc.Rows.Count
                Dim nextAccLevels As String()
                Dim dRows As DataRow()
                Dim currAccount As String
                Dim parentNiv As Integer

                ' Eight slots indexed by nivel. Slots 1-7 hold ancestor descriptions and slot 0 is
                ' not copied to the row.
                ReDim nextAccLevels(7)

                currAccount = dtNewAcc.Rows(i - 1)("cuenta").ToString().Trim()
                nextAccLevels(0) = ""
                nextAccLevels(1) = ""
                nextAccLevels(2) = ""
                nextAccLevels(3) = ""
                nextAccLevels(4) = ""
                nextAccLevels(5) = ""
                nextAccLevels(6) = ""
                nextAccLevels(7) = ""

                ' leer niveles desde 7 hasta encontrar un parent (un nivel anterior y cuenta con formato ascendente)
                lvl = 7

                While True
                    ' Takes catalog rows that sort before the current account with nivel <= lvl,
                    ' ordered by cuenta. The last one is the closest preceding row. Example: rows
                    ' 1 (nivel 1), 11 (nivel 2), 1105 (nivel 3) and new account 110501 give 1105
                    ' into slot 3, then 11 into slot 2, then 1 into slot 1. Slots 4-7 stay empty.
                    dRows = dtNewCatalog.Select("cuenta<'" + currAccount.Replace("'", "''") + "' and nivel<=" + lvl.ToString(), "cuenta", DataViewRowState.CurrentRows)

                    If dRows.Length > 0 Then
                        ' A nivel that CInt cannot convert throws, and the error is rethrown
                        ' below.
                        parentNiv = CInt(dRows(dRows.Length - 1)("nivel").ToString().Trim())
                        nextAccLevels(parentNiv) = dRows(dRows.Length - 1)("descuenta").ToString().Trim()
                        ' Level 1 is the top, so the walk stops there.
                        If parentNiv = 1 Then
                            Exit While
                        End If

                        lvl = parentNiv - 1
                        currAccount = dRows(dRows.Length - 1)("cuenta").ToString().Trim()
                    Else
                        ' When no row qualifies, the walk ends early and the remaining higher
                        ' slots stay empty.
                        nextAccLevels(lvl) = ""
                        Exit While
                    End If
                End While
                ' Una vez determinado niveles ascendentes, asignar a cuenta actual en tabla
                dtNewAcc.Rows(i - 1)("cta1") = nextAccLevels(1)
                dtNewAcc.Rows(i - 1)("cta2") = nextAccLevels(2)
                dtNewAcc.Rows(i - 1)("cta3") = nextAccLevels(3)
                dtNewAcc.Rows(i - 1)("cta4") = nextAccLevels(4)
                dtNewAcc.Rows(i - 1)("cta5") = nextAccLevels(5)
                dtNewAcc.Rows(i - 1)("cta6") = nextAccLevels(6)
                dtNewAcc.Rows(i - 1)("cta7") = nextAccLevels(7)
                ' Left empty because insertNewAccounts builds its own cta8 value for each
                ' department row.
                dtNewAcc.Rows(i - 1)("cta8") = ""
            Next

        Catch ex As Exception
            ' Rethrown, so findNewAccounts shows it and no account is inserted without its ancestors.
            Throw New Exception("Error en funcion getAccAncestors: " + ex.Message)
        End Try

    End Sub

    ' ###########################################################################################
    ' Insertar nuevas cuentas en catalogo maestro
    ' ###########################################################################################
    Private Sub insertNewAccounts(ByVal dt As DataTable)
        ' Builds a single SQL batch: BEGIN TRAN, one insert for each account and department, a
        ' num_doc refresh, a folio-counter update, and commit. The batch is sent in one
        ' ExecuteNonQuery call.
        Dim i As Integer
        Dim j As Integer

        Dim queryIns As String

        Dim queryInsHdr As String = "BEGIN TRAN;"
        Dim queryUpdate As String
        Dim groupFields As String = ""
        ' Lists the 15 target columns in exactly the order the values are concatenated in
        ' queryIns. Changing one order without the other misaligns every insert.
        Dim groupAncFields As String() = New String(14) {}
        Dim groupDescFields As String() = New String(14) {}

        groupAncFields(0) = "cuenta"
        groupDescFields(0) = "Clave"

        groupAncFields(1) = "depto"
        groupDescFields(1) = "Clave"

        groupAncFields(2) = "desdepto"
        groupDescFields(2) = "Texto"

        groupAncFields(3) = "cuentadepto"
        groupDescFields(3) = "Clave"

        groupAncFields(4) = "descuenta"
        groupDescFields(4) = "Texto"

        groupAncFields(5) = "tipoinf"
        groupDescFields(5) = "Clave"

        groupAncFields(6) = "nivel"
        groupDescFields(6) = "Clave"

        groupAncFields(7) = "cta1"
        groupDescFields(7) = "Texto"

        groupAncFields(8) = "cta2"
        groupDescFields(8) = "Texto"

        groupAncFields(9) = "cta3"
        groupDescFields(9) = "Texto"

        groupAncFields(10) = "cta4"
        groupDescFields(10) = "Texto"

        groupAncFields(11) = "cta5"
        groupDescFields(11) = "Texto"

        groupAncFields(12) = "cta6"
        groupDescFields(12) = "Texto"

        groupAncFields(13) = "cta7"
        groupDescFields(13) = "Texto"

        groupAncFields(14) = "cta8"
        groupDescFields(14) = "Texto"

        ' Each name is prefixed with a comma, giving ",cuenta,depto,...,cta8", so the list appends
        ' directly after cont_enc in the column list.
        For i = 1 To groupAncFields.Length
            groupFields = groupFields + "," + groupAncFields(i - 1)
        Next

        ' Counts insert statements, not accounts, and is added to FOL_ACT at the end.
        Dim countIns As Integer = 0
        ' leer cada columna de datos de nueva cuenta
        For i = 1 To dt.Rows.Count
            Dim sCuenta As String
            ' Apostrophes are doubled because sCuenta is placed inside single-quoted SQL literals.
            sCuenta = Replace(dt.Rows(i - 1)("cuenta").ToString().Trim(), "'", "''")

            ' cambiar apostrofes por vacios
            Dim sDescta As String
            Dim sTipoinf As String
            Dim sNivel As String

            Dim sCta1, sCta2, sCta3, sCta4, sCta5, sCta6, sCta7, sCta8 As String
            Dim sCod As String
            Dim sDesdepto As String
            Dim sCuentaDepto As String
            Dim arrDeptos As String()
            Dim arrDesdeptos As String()

            ' Kept unescaped here. Apostrophes are removed where the description is inserted, both
            ' as descuenta and inside cta8.
            sDescta = dt.Rows(i - 1)("descuenta").ToString().Trim()
            sTipoinf = dt.Rows(i - 1)("tipoinf").ToString().Trim()
            sNivel = "'" + Replace(dt.Rows(i - 1)("nivel").ToString().Trim(), "'", "''") + "'"

            ' Ancestor descriptions have apostrophes removed, not doubled, and are wrapped in
            ' quotes ready for the insert.
            sCta1 = "'" + Replace(dt.Rows(i - 1)("cta1").ToString().Trim(), "'", "") + "'"
            sCta2 = "'" + Replace(dt.Rows(i - 1)("cta2").ToString().Trim(), "'", "") + "'"
            sCta3 = "'" + Replace(dt.Rows(i - 1)("cta3").ToString().Trim(), "'", "") + "'"
            sCta4 = "'" + Replace(dt.Rows(i - 1)("cta4").ToString().Trim(), "'", "") + "'"
            sCta5 = "'" + Replace(dt.Rows(i - 1)("cta5").ToString().Trim(), "'", "") + "'"
            sCta6 = "'" + Replace(dt.Rows(i - 1)("cta6").ToString().Trim(), "'", "") + "'"
            sCta7 = "'" + Replace(dt.Rows(i - 1)("cta7").ToString().Trim(), "'", "") + "'"
            sCta8 = "'" + Replace(dt.Rows(i - 1)("cta8").ToString().Trim(), "'", "") + "'"

            ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
            ' Agregar departamentos para cada cuenta
            ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@

            If sTipoinf = 1 Or sTipoinf = 2 Or sTipoinf = 3 Then
                ' Types 1, 2 and 3 get a single row under department 50. Every other tipoinf gets
                ' one row for each of the 32 codes below, so an account produces either 1 or 32
                ' inserts.
                ReDim arrDeptos(0)
                ReDim arrDesdeptos(0)
                arrDeptos(0) = "50"
                arrDesdeptos(0) = "BALANCE GENERAL"
            Else
                ' ReDim with upper bound 31 gives the 32 entries filled below.
                ReDim arrDeptos(31)
                ReDim arrDesdeptos(31)

                arrDeptos(0) = "01"
                arrDesdeptos(0) = "PNO SLWZO"
                arrDeptos(1) = "02"
                arrDesdeptos(1) = "PNO CJSZO"
                arrDeptos(2) = "03"
                arrDesdeptos(2) = "PNO TLCZO"
                arrDeptos(3) = "04"
                arrDesdeptos(3) = "PNO MTYZO"
                arrDeptos(4) = "05"
                arrDesdeptos(4) = "PNO REXHA"
                arrDeptos(5) = "06"
                arrDesdeptos(5) = "PNO QROHA"
                arrDeptos(6) = "07"
                arrDesdeptos(6) = "PNO MTYGA"
                arrDeptos(7) = "08"
                arrDesdeptos(7) = "PNO SLWHA"
                arrDeptos(8) = "09"
                arrDesdeptos(8) = "PNO TCHHA"
                arrDeptos(9) = "10"
                arrDesdeptos(9) = "HABITACIONES"
                arrDeptos(10) = "11"
                arrDesdeptos(10) = "ALIMENTOS"
                arrDeptos(11) = "12"
                arrDesdeptos(11) = "BEBIDAS"
                arrDeptos(12) = "13"
                arrDesdeptos(12) = "TELEFONOS"
                arrDeptos(13) = "14"
                arrDesdeptos(13) = "OTROS INGRESOS Y GTS OPERATIVOS"
                arrDeptos(14) = "15"
                arrDesdeptos(14) = "SNACK"
                arrDeptos(15) = "20"
                arrDesdeptos(15) = "ADMINISTRACION"
                arrDeptos(16) = "21"
                arrDesdeptos(16) = "VENTAS"
                arrDeptos(17) = "22"
                arrDesdeptos(17) = "MANTENIMIENTO"
                arrDeptos(18) = "23"
                arrDesdeptos(18) = "ENERGETICOS"
                arrDeptos(19) = "24"
                arrDesdeptos(19) = "OTROS INGRESOS Y GTS NO OPERATIVOS"
                arrDeptos(20) = "30"
                arrDesdeptos(20) = "SERVICIOS HOTELERIA 3 %"
                arrDeptos(21) = "31"
                arrDesdeptos(21) = "SERVICIOS ADMINISTRACION 1 %"
                arrDeptos(22) = "32"
                arrDesdeptos(22) = "SERVCIOS MERCADEO 0.5 %"
                arrDeptos(23) = "33"
                arrDesdeptos(23) = "FEE DE DESARROLLOS 6 %"
                arrDeptos(24) = "34"
                arrDesdeptos(24) = "CLUB PRISMA"
                arrDeptos(25) = "35"
                arrDesdeptos(25) = "CLUB HAMPTON"
                arrDeptos(26) = "36"
                arrDesdeptos(26) = "CLUB HOLIDAY INN"
                arrDeptos(27) = "37"
                arrDesdeptos(27) = "MERCADEO PRISMA 2 %"
                arrDeptos(28) = "38"
                arrDesdeptos(28) = "VENTAS HAMPTON 2 %"
                arrDeptos(29) = "39"
                arrDesdeptos(29) = "VTAS MKT HIEX 1 %"
                arrDeptos(30) = "40"
                arrDesdeptos(30) = "SUP Y MTTO HOTELES"
                arrDeptos(31) = "49"
                arrDesdeptos(31) = "GASTOS NO DISTRIBUIDOS"

            End If

            ' Quoted only after the numeric comparison above, because once wrapped in quotes the
            ' value would no longer compare as 1, 2 or 3.
            sTipoinf = "'" + Replace(sTipoinf, "'", "''") + "'"
            For j = 1 To arrDeptos.Length
                ' CInt drops leading zeros for the depto column, while cuentadepto keeps the
                ' two-digit code. Example: cuenta 110501 with code 01 gives depto '1', cuentadepto
                ' '11050101' and cta8 '11050101 ' followed by the description.
                sCod = "'" + CInt(arrDeptos(j - 1)).ToString() + "'"
                sDesdepto = "'" + arrDesdeptos(j - 1) + "'"
                sCuentaDepto = "'" + sCuenta + arrDeptos(j - 1) + "'"

                ' Replaces the empty cta8 set by getAccAncestors, so the value is unique for each
                ' department row.
                sCta8 = "'" + sCuenta + arrDeptos(j - 1) + " " + Replace(sDescta, "'", "") + "'"

                ' Fixed leading values: cve_bloq is the master book id, fha_alta is getDate(),
                ' usuario is the current user's initials, actualizado, numdocpadre and blqpadre
                ' are 0, and cont_enc is 1. The 15 grouped values follow in groupAncFields order.
                queryIns = "insert into " + masterTableName + " (cve_bloq, fha_alta, usuario,actualizado,numdocpadre,blqpadre,cont_enc" + groupFields + ") values (" + _
                       masterBookId.ToString() + ",getDate(),'" + Replace(PROCNASA.GLOBAL.gUsuario.Iniciales, "'", "''") + "',0,0,0,1,'" + sCuenta + "'," + _
                       sCod + "," + _
                       sDesdepto + "," + _
                       sCuentaDepto + ",'" + _
                       Replace(sDescta, "'", "") + "'," + _
                       sTipoinf + "," + _
                       sNivel + "," + _
                       sCta1 + "," + _
                       sCta2 + "," + _
                       sCta3 + "," + _
                       sCta4 + "," + _
                       sCta5 + "," + _
                       sCta6 + "," + _
                       sCta7 + "," + _
                       sCta8 + ");" + vbNewLine
                countIns = countIns + 1
                queryInsHdr = queryInsHdr + queryIns

            Next 'departamento

        Next 'cuenta

        ' Has no WHERE clause, so num_doc is set from cve_enc on every row of the master table,
        ' not only the new ones.
        queryInsHdr = queryInsHdr + "Update " + masterTableName + " set num_doc=cve_enc;"

        ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
        ' Actualizar contador de folios en catalogo de books
        ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
        queryUpdate = "UPDATE dbCONF_BLOQ set FOL_ACT=FOL_ACT+" + countIns.ToString() + " Where cve_bloq=" + masterBookId.ToString() + ";"
        queryInsHdr = queryInsHdr + queryUpdate + "commit TRAN;"


        Try
            ' Only a result of 0 counts as success. Any other value raises the exception that is
            ' rethrown below together with the full query text.
            If SqlHelper.ExecuteNonQuery(queryInsHdr, PROCNASA.GLOBAL.CONFIG.SystemConnectionString) = 0 Then
                If nonInteractiveMode = False Then
                    MessageBox.Show("Catalogo actualizado correctamente. A continuacion se muestran las cuentas insertadas", _
                                 "Aviso", MessageBoxButtons.OK, MessageBoxIcon.None)
                End If
            Else
                Throw New Exception("Hubo un error al tratar de actualizar el catalogo")
            End If
        Catch ex As Exception
            ' Rethrown, so startProcess shows it and does not list the accounts as inserted.
            Throw New Exception("Error en funcion insertNewAccounts: " + ex.Message + vbNewLine + "QUERY=" + queryInsHdr)
        End Try

    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        ' Disposing closes the form without running any process.
        Dispose()
    End Sub

    Private Sub txtMasterName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMasterName.TextChanged

    End Sub

    Private Sub txtMasterName_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtMasterName.GotFocus
        ' The hint is shown while either box has focus and is cleared by the Leave handlers.
        StaBar.Panels(1).Text = "<F4> para obtener ayuda"
    End Sub

    Private Sub txtSlaveName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSlaveName.TextChanged

    End Sub

    Private Sub txtSlaveName_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSlaveName.GotFocus
        StaBar.Panels(1).Text = "<F4> para obtener ayuda"
    End Sub

    Private Sub txtSlaveName_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtSlaveName.Leave
        StaBar.Panels(1).Text = ""
    End Sub

    Private Sub txtMasterName_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtMasterName.Leave
        StaBar.Panels(1).Text = ""
    End Sub

    ''' <summary>
    ''' Opens the lookup dialog over all book descriptions. On a selection it writes the chosen
    ''' description back through the ByRef bookName and returns the id as a string. It returns ""
    ''' when nothing is chosen or the lookup throws.
    ''' </summary>
    Private Function bookHelp(ByRef bookName As String) As String
        Dim dr As DataRow
        Dim bookId As String = ""

        Try

            dr = PROCNASA.Funciones.ayudaF4x_(LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_BLOQUE.GetAllDescBloques, _
                                                 bookName, "Ayuda de Books", "des_bloq", "Descripcion", "cve_bloq", "Clave", "", "", "", "")
            If Not IsNothing(dr) Then
                bookName = dr("DES_BLOQ").ToString.Trim
                bookId = dr("CVE_BLOQ").ToString.Trim
            End If

            Return bookId
        Catch ex As Exception
            Return ""
        Finally
            Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' One handler serves both text boxes. F4 opens the lookup for whichever box raised the event.
    ''' </summary>
    Private Sub txtMasterName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMasterName.KeyDown, txtSlaveName.KeyDown
        If e.KeyCode = Keys.F4 Then
            getHelp(sender)
        End If
    End Sub

    ''' <summary>
    ''' sender is used late-bound through .text and .tag. The box is updated only when an id was
    ''' returned, so cancelling leaves its text and Tag as they were.
    ''' </summary>
    Private Sub getHelp(ByVal sender As Object)
        Dim bookName As String
        Dim bookId As String

        bookName = sender.text
        bookId = bookHelp(bookName)

        If bookId.Length > 0 Then
            sender.text = bookName
            ' Tag receives the id as a string, and startProcess later converts it with CInt.
            sender.tag = bookId
        End If

    End Sub
    Private Sub txtMasterName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMasterName.DoubleClick, txtSlaveName.DoubleClick
        getHelp(sender)
    End Sub

    ''' <summary>
    ''' Resolves the optional sMasterBook and sNewBook ids into the two text boxes. When both
    ''' resolve, it runs the whole consolidation unattended and disposes the form.
    ''' </summary>
    Private Sub frmConsolidation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim BOOK As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim bkMaster As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        Dim bkSlave As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo


        ' IsNumeric accepts values CInt cannot hold, such as 1e10, so the Try falls back to 0. A
        ' value like 3.7 rounds to 4.
        If IsNumeric(sMasterBook) Then
            Try
                MasterBookIdReq = CInt(sMasterBook)
            Catch ex As Exception
                MasterBookIdReq = 0
            End Try
        Else
            MasterBookIdReq = 0
        End If

        If IsNumeric(sNewBook) Then
            Try
                NewBookIdReq = CInt(sNewBook)
            Catch ex As Exception
                NewBookIdReq = 0
            End Try
        Else
            NewBookIdReq = 0
        End If

        BOOK = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        If MasterBookIdReq > 0 Then
            bkMaster = BOOK.GetBook(MasterBookIdReq)
            ' The box is filled only when the book has a non-empty name, which leaves its Tag
            ' unset otherwise.
            If bkMaster.Name.Length > 0 Then
                txtMasterName.Text = bkMaster.Name
                txtMasterName.Tag = MasterBookIdReq
            End If
        End If
        If NewBookIdReq > 0 Then
            bkSlave = BOOK.GetBook(NewBookIdReq)
            If bkSlave.Name.Length > 0 Then
                txtSlaveName.Text = bkSlave.Name
                txtSlaveName.Tag = NewBookIdReq
            End If
        End If

        ' A Tag that was never set compares as not greater than 0, so unattended mode starts only
        ' when both books were found.
        If txtSlaveName.Tag > 0 And txtMasterName.Tag > 0 Then
            nonInteractiveMode = True
            ' The result is ignored and the form is disposed whatever the outcome. Errors are
            ' still reported through their message boxes.
            Call startProcess()
            Dispose()
        End If

    End Sub
End Class
End Namespace
