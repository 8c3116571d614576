Imports System.Threading
Imports DevExpress.XtraBars
Imports LORVAVEX.ESTUDER
Imports LORVAVEX.PROCNASA

''' <summary>
''' Menu options run by their action type (CLS_EXEC_MENU_OPTIONS) from the main window behind the licence (the
''' application menu, a ribbon button, a shortcut, the start-up option), the task list runner and configuration
''' (xESP270010, xESC270010), and the rules they rest on. Programs started are small shell scripts of the test,
''' documents open through a stand-in xdg-open on the PATH, reports in EjecutaReportes on the report server stand-in.
''' </summary>
<Collection("SqlServer")>
Public Class MenuOptionTests
    Implements IClassFixture(Of ReportServerFixture), IDisposable

    Private Const Login As String = "OPCIONES"
    Private Const Iniciales As String = "OPC"
    Private Shared s_Ready As Boolean
    Private ReadOnly db As SqlServerFixture
    Private ReadOnly rs As ReportServerFixture
    Private ReadOnly m_Work As String
    Private ReadOnly m_Folder As String = Environment.CurrentDirectory
    Private ReadOnly m_Path As String = Environment.GetEnvironmentVariable("PATH")

    Public Sub New(fixture As SqlServerFixture, server As ReportServerFixture)
        db = fixture
        rs = server
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
        If Not s_Ready Then
            db.Query("INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW) VALUES ('" & Login & "', 'clave 8', 'Opciones', 1, '" & Iniciales & "');" &
                     "INSERT INTO dbPERMITPROY (INICPW, ID_PROYECTO) VALUES ('" & Iniciales & "', 0)", PROCNASA.[GLOBAL].CONFIG.PassConnectionString)
            s_Ready = True
        End If
        PROCNASA.[GLOBAL].gUsuario = Classes.CLS_USUARIO.GetUsuarioByLogin_(Login)
        m_Work = Path.Combine(Path.GetTempPath(), "lorvavex-opciones-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(m_Work, "bin"))
        Environment.CurrentDirectory = m_Work
        Environment.SetEnvironmentVariable("PATH", Path.Combine(m_Work, "bin") & ":" & m_Path)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = m_Folder
        Environment.SetEnvironmentVariable("PATH", m_Path)
        Try
            Directory.Delete(m_Work, True)
        Catch
        End Try
    End Sub

    ''' <summary>A menu option of the action type (a dbNIVMEN00 item and its option file), granted to the user unless said.</summary>
    Private Function NewOption(caption As String, actionType As String, archivo As String, Optional parametros As String = "",
                               Optional stored As Byte() = Nothing, Optional permitted As Boolean = True) As Integer
        Dim id As Integer = (New CLS_ITEMS With {.Parent = 0, .Clave = "OPC." & caption, .Opcion = caption, .Descripcion = caption,
                                                  .Activo = True, .Acceso = True, .Permiso = 1, .Sistema = 0}).Insert()
        Dim tipo As Integer = CInt(db.Query("SELECT ID FROM dbDBEXEC02 WHERE TIPO02='" & actionType & "'").Rows(0)(0))
        Dim file As New CLS_ITEMS_FILE(id) With {.Archivo = archivo, .Tipo = tipo, .Opcion = caption, .Descripcion = caption, .Parametros = parametros, .User = Iniciales}
        file.ActualFile = stored
        file.Insert()
        If permitted Then db.Query("INSERT INTO dbPERMITMENU (INICPW, ID_ITEM, PERMISO) VALUES ('" & Iniciales & "', " & id & ", 1)")
        Return id
    End Function

    ''' <summary>The menu option as the main window reads it.</summary>
    Private Shared Function MenuOption(id As Integer) As MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo
        Return (New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE).GetMenuOption(id)
    End Function

    ''' <summary>A shell script of the test (a harmless program it controls).</summary>
    Private Function Script(name As String, body As String, Optional folder As String = Nothing) As String
        Dim file As String = Path.Combine(If(folder, m_Work), name)
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & body & vbLf)
        Process.Start("chmod", "+x """ & file & """").WaitForExit()
        Return file
    End Function

    ''' <summary>The lines of a file a started program writes, once there are that many (or after 30 seconds).</summary>
    Private Shared Function WaitForLines(file As String, count As Integer) As String()
        Dim limit As Date = Date.Now.AddSeconds(30)
        Dim lines As String() = {}
        Do
            If IO.File.Exists(file) Then lines = IO.File.ReadAllLines(file)
            If lines.Length >= count OrElse Date.Now > limit Then Return lines
            Thread.Sleep(100)
        Loop
    End Function

    ''' <summary>Opens the main window for the user as the start does (a fresh session count, so no duplicate warning).</summary>
    Private Function OpenWindow() As xESM100010
        db.Query("UPDATE dbUSUARIOS SET SESIONESPW=0 WHERE LOGINPW='" & Login & "'", PROCNASA.[GLOBAL].CONFIG.PassConnectionString)
        Dim window As New xESM100010 With {.ForceExitForm = True}
        window.Show()
        Return window
    End Function

    Private Shared Sub CloseWindow(window As xESM100010)
        window.Close()
        window.Dispose()
    End Sub

    Private Shared Function MenuButton(window As xESM100010, id As Integer) As BarButtonItem
        Return window.RibbonControl.Items.OfType(Of BarButtonItem).Single(Function(b) TypeOf b.Tag Is Integer AndAlso CInt(b.Tag) = id)
    End Function

    ''' <summary>A book (template, dbCONF_BLOQ, dbMAESTRA, header and detail tables) whose DOBLE is the formula A*2 of IMPORTE
    ''' and whose detail CANTIDAD is totalled into TOT_CANTIDAD.</summary>
    Private Function NewBook(tableNumber As Integer) As Integer
        Dim cs As String = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        db.Query("INSERT INTO dbCONF_DOC (DESC_DOC) VALUES ('Plantilla " & tableNumber & "')", cs)
        Dim template As Integer = CInt(db.Query("SELECT MAX(CVE_DOC) FROM dbCONF_DOC", cs).Rows(0)(0))
        db.Query("INSERT INTO dbCONF_BLOQ (DES_BLOQ, CVE_DOC) VALUES ('Book " & tableNumber & "', " & template & ")", cs)
        Dim book As Integer = CInt(db.Query("SELECT MAX(CVE_BLOQ) FROM dbCONF_BLOQ", cs).Rows(0)(0))
        Dim t As String = tableNumber.ToString
        db.Query("INSERT INTO dbMAESTRA (CVE_BLOQ, ID_DOC, TAB_ENC, TAB_DET) VALUES (" & book & ", " & template & ", 'dbENC" & t & "', 'dbDET" & t & "');" &
                 "CREATE TABLE dbENC" & t & " (NUM_DOC int, IMPORTE money, TOT_CANTIDAD money, DOBLE money, EXTRA money);" &
                 "CREATE TABLE dbDET" & t & " (NUM_DOC int, CANTIDAD money);" &
                 "INSERT INTO dbENC" & t & " (NUM_DOC, IMPORTE) VALUES (1, 10);" &
                 "INSERT INTO dbENC" & t & " (NUM_DOC, IMPORTE) VALUES (2, 25);" &
                 "INSERT INTO dbDET" & t & " (NUM_DOC, CANTIDAD) VALUES (1, 2);" &
                 "INSERT INTO dbDET" & t & " (NUM_DOC, CANTIDAD) VALUES (1, 3);" &
                 "INSERT INTO dbDET" & t & " (NUM_DOC, CANTIDAD) VALUES (2, 4);" &
                 "INSERT INTO dbDOC_NUM03 (CVE_DOC, NOMBRE, TIPO_SEC, LETRA, TOTALIZABLE) VALUES (" & template & ", 'IMPORTE', 'E', 'A', 0);" &
                 "INSERT INTO dbDOC_NUM03 (CVE_DOC, NOMBRE, TIPO_SEC, LETRA, TOTALIZABLE) VALUES (" & template & ", 'CANTIDAD', 'D', 'B', 1);" &
                 "INSERT INTO dbDOC_NUM03 (CVE_DOC, NOMBRE, TIPO_SEC, LETRA, TOTALIZABLE, FORMULA, ORDENCALCULO) VALUES (" & template & ", 'DOBLE', 'E', 'C', 0, 'A*2', 1)", cs)
        Return book
    End Function

    ''' <summary>The header rows of the book's table: NUM_DOC, TOT_CANTIDAD, DOBLE, EXTRA.</summary>
    Private Function BookRows(tableNumber As Integer) As DataTable
        Return db.Query("SELECT NUM_DOC, TOT_CANTIDAD, DOBLE, EXTRA FROM dbENC" & tableNumber & " ORDER BY NUM_DOC", PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
    End Function

    ''' <summary>A task list made by CLS_TASK_LIST.insertTaskList with these steps (menu option, pre-process text); its id.</summary>
    Private Shared Function NewTaskList(name As String, ParamArray steps As Tuple(Of Integer, String)()) As Integer
        Dim list As New CLS_TASK_LIST With {.TaskListDesc = name, .ItemPreProc = steps.Select(Function(s) s.Item2).ToArray,
                                            .MenuItems = steps.Select(Function(s)
                                                                          Dim m As New CLS_MENU_ITEM("")
                                                                          m.ItemConfiguration.MenuId = s.Item1
                                                                          m.ItemConfiguration.LongDescription = "Paso " & s.Item1
                                                                          Return m
                                                                      End Function).ToArray}
        Assert.Equal(0, list.insertTaskList())
        Return CLS_TASK_LIST.getAllTaskLists().Select("TASKLIST_NAME='" & name & "'").Max(Function(r) CInt(r("TASKLIST_ID")))
    End Function

    Private Function StepStatus(listId As Integer) As Integer()
        Return db.Query("SELECT RUN_STATUS FROM dbTASKLIST_DET WHERE TASKLIST_ID=" & listId & " ORDER BY ITEM_ORDER").Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), 0, CInt(r(0)))).ToArray
    End Function

    Private Function LogEvents(listId As Integer) As DataRow()
        Return db.Query("SELECT EVENT_TYPE, EVENT_DESC, EVENT_RESULT, ITEM_ORDER FROM dbTASKLIST_LOG WHERE TASKLIST_ID=" & listId).Rows.Cast(Of DataRow).ToArray
    End Function

    ''' <summary>Waits for the report server to be asked for that page (the viewer of a run of EjecutaReportes).</summary>
    Private Function WaitForPage(page As String) As Boolean
        Dim limit As Date = Date.Now.AddMinutes(1)
        Do Until rs.Requests().Contains("GET " & page)
            If Date.Now > limit Then Return False
            Thread.Sleep(200)
        Loop
        Return True
    End Function

    ''' <summary>Ends the runs of EjecutaReportes the test started (by their id: those of the report fixture's folder).</summary>
    Private Sub StopReportRuns()
        For Each p As Process In Process.GetProcesses()
            Try
                Dim commandLine As String = "/proc/" & p.Id & "/cmdline"
                If IO.File.Exists(commandLine) AndAlso IO.File.ReadAllText(commandLine).Contains(rs.RunFolder) Then
                    p.Kill()
                    p.WaitForExit(5000)
                End If
            Catch
            End Try
        Next
    End Sub

    <Fact>
    Public Sub StoredFileOptionsWriteTheirFileAndOpenItFromTheApplicationMenu()
        Dim opened As String = Path.Combine(m_Work, "abiertos.txt")
        Script("xdg-open", "echo ""$1"" >> """ & opened & """", Path.Combine(m_Work, "bin"))
        Dim ids As New List(Of Integer)
        For Each kind As String In {"WORD", "EXCEL", "ARCHIVO"}
            ids.Add(NewOption("Documento " & kind, kind, "C:\docs\" & kind & ".dat", stored:=Text.Encoding.UTF8.GetBytes("contenido " & kind)))
        Next

        Dim window As xESM100010 = OpenWindow()
        Try
            For Each id As Integer In ids
                MenuButton(window, id).PerformClick()
            Next
        Finally
            CloseWindow(window)
        End Try

        Dim files As String() = WaitForLines(opened, 3)
        Assert.Equal(3, files.Length)
        For i As Integer = 0 To 2
            Dim kind As String = {"WORD", "EXCEL", "ARCHIVO"}(i)
            Dim written As String = files.Single(Function(f) f.EndsWith(ids(i) & kind & ".dat"))
            Assert.StartsWith(Path.Combine(m_Work, "MINETRATEMP") & "/", written)
            Assert.Equal("contenido " & kind, IO.File.ReadAllText(written))
        Next
    End Sub

    <Fact>
    Public Sub ExeOptionStartsTheProgramWithItsParametersFromARibbonButton()
        Dim output As String = Path.Combine(m_Work, "exe.txt")
        Dim program As String = Script("programa.sh", "echo ""$1|$2"" > """ & output & """")
        Dim id As Integer = NewOption("Programa", "EXE", program, "uno ""dos tres""")
        db.Query("DECLARE @p int, @g int;" &
                 "INSERT INTO dbRIBBONCONF (PARENTID, [ORDER], DESCRIPTION) VALUES (0, 90, 'OPC Procesos'); SET @p = @@IDENTITY;" &
                 "INSERT INTO dbRIBBONCONF (PARENTID, [ORDER], DESCRIPTION) VALUES (@p, 1, 'OPC Programas'); SET @g = @@IDENTITY;" &
                 "INSERT INTO dbRIBBONCONF (PARENTID, [ORDER], DESCRIPTION, MENUOPTIONID) VALUES (@g, 1, 'OPC Programa', " & id & ")")
        Dim window As xESM100010 = OpenWindow()
        Try
            Dim page As DevExpress.XtraBars.Ribbon.RibbonPage = window.RibbonControl.Pages.Cast(Of DevExpress.XtraBars.Ribbon.RibbonPage).Single(Function(p) p.Text = "OPC Procesos")
            page.Groups(0).ItemLinks(0).PerformClick()
        Finally
            CloseWindow(window)
            db.Query("DELETE FROM dbRIBBONCONF WHERE DESCRIPTION LIKE 'OPC %'")
        End Try
        Assert.Equal({"uno|dos tres"}, WaitForLines(output, 1))
    End Sub

    <Fact>
    Public Sub WebOptionShowsItsAddressFromAShortcut()
        Dim id As Integer = NewOption("Portal", "WEB", "http://127.0.0.1:1/portal")
        db.Query("INSERT INTO dbACCESODIRECTO (NOMBRE, DESCRIPCION, IDFILE, USUARIO) VALUES ('Portal web', 'Portal', " & id & ", '" & Login & "')")
        Dim window As xESM100010 = OpenWindow()
        Try
            window.UserShortcutNavBarGroup.ItemLinks.Single(Function(l) l.Caption = "Portal web").PerformClick()
            Dim shown As MINETRA.WinForms.xVideos = window.MdiChildren.OfType(Of MINETRA.WinForms.xVideos).Single()
            Assert.Equal("http://127.0.0.1:1/portal", shown.Url)
            Assert.Equal("Portal", shown.Text)
            Assert.Equal("http://127.0.0.1:1/portal", shown.UrlTextBox.Text)
        Finally
            CloseWindow(window)
        End Try
    End Sub

    <Fact>
    Public Sub ReportOptionsStartEjecutaReportesFromTheStartUpOptionAndTheMenu()
        Dim cs As String = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        db.Query("CREATE TABLE dbENC9801 (NUM_DOC int, CLIENTE varchar(20));" &
                 "INSERT INTO dbENC9801 VALUES (1, 'ACME'); INSERT INTO dbENC9801 VALUES (2, 'BETA');" &
                 "INSERT INTO dbREPORTES (NOMBRE, CONSULTA, FILTRO01) VALUES ('RptOpcion', 'SELECT NUM_DOC, CLIENTE FROM dbENC9801 WHERE (@FILTRO01 IS NULL OR CLIENTE = @FILTRO01)', 'Cliente');" &
                 "INSERT INTO dbREPORTES (NOMBRE, CONSULTA, FILTRO01) VALUES ('RptAnterior', 'SELECT NUM_DOC, CLIENTE FROM dbENC9801 WHERE (@FILTRO01 IS NULL OR CLIENTE = @FILTRO01)', 'Cliente')", cs)
        Dim reports As DataTable = db.Query("SELECT ID, NOMBRE FROM dbREPORTES WHERE NOMBRE IN ('RptOpcion', 'RptAnterior') ORDER BY NOMBRE", cs)
        Dim report As Integer = CInt(reports.Rows(1)("ID"))
        Dim oldReport As Integer = CInt(reports.Rows(0)("ID"))
        Dim startUp As Integer = NewOption("Reporte", "REPORTE", report.ToString)
        Dim menu As Integer = NewOption("Reporte anterior", "ERPT", oldReport.ToString, "BETA")
        db.Query("UPDATE dbDBEXEC02 SET RUTA02='" & Path.Combine(rs.RunFolder, "EjecutaReportes.exe") & "' WHERE TIPO02 IN ('REPORTE', 'ERPT');" &
                 "UPDATE dbCONFIG99 SET OPTIONTYPE=" & startUp & " WHERE USERNAME IS NULL")
        Dim window As xESM100010 = Nothing
        Try
            window = OpenWindow()
            Assert.True(WaitForPage("/rpt/Default.aspx?Nombre=RptOpcion"), "the start-up report was not shown")
            Dim session As DataTable = db.Query("SELECT VAR_NAME, VAR_VALUE FROM dbSESS_VARS WHERE SESSION_ID=(SELECT MAX(SESSION_ID) FROM dbSESSIONS)")
            Assert.Equal("REPORTE.REPORT_ID", session.Rows(0)("VAR_NAME").ToString)
            Assert.Equal(report.ToString, session.Rows(0)("VAR_VALUE").ToString)

            MenuButton(window, menu).PerformClick()
            Assert.True(WaitForPage("/rpt/Default.aspx?Nombre=RptAnterior&Cliente=BETA"), "the old report was not shown")
            Assert.Equal({2}, rs.StoredReport("RptAnterior").Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("NUM_DOC"))).ToArray)
        Finally
            If window IsNot Nothing Then CloseWindow(window)
            StopReportRuns()
            db.Query("UPDATE dbDBEXEC02 SET RUTA02=NULL; UPDATE dbCONFIG99 SET OPTIONTYPE=0 WHERE USERNAME IS NULL")
        End Try
    End Sub

    <Fact>
    Public Sub CalcsOptionRecalculatesItsBookFromTheMenu()
        Dim id As Integer = NewOption("Recalcular", "CALCS", NewBook(9802).ToString)
        Dim window As xESM100010 = OpenWindow()
        Try
            MenuButton(window, id).PerformClick()
            Assert.Empty(window.MdiChildren.OfType(Of eBOOK.EP150010))
        Finally
            CloseWindow(window)
        End Try
        Dim rows As DataTable = BookRows(9802)
        Assert.Equal({5D, 4D}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("TOT_CANTIDAD"))).ToArray)
        Assert.Equal({20D, 50D}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("DOBLE"))).ToArray)
    End Sub

    <Fact>
    Public Sub ImportOptionOpensTheEBookFormItsParameterNames()
        Dim id As Integer = NewOption("Importar", "IMPORTAR", "", "frmExcelImportTrad")
        Dim window As xESM100010 = OpenWindow()
        Try
            MenuButton(window, id).PerformClick()
            Assert.Single(window.MdiChildren.OfType(Of eBOOK.frmExcelImportTrad))
        Finally
            CloseWindow(window)
        End Try
    End Sub

    <Fact>
    Public Sub TaskListOptionRunsItsStepsAndRecordsStatusAndLog()
        Dim output As String = Path.Combine(m_Work, "lista.txt")
        Dim first As Integer = NewOption("Paso programa", "EXE", Script("paso.sh", "echo ""$1"" >> """ & output & """"), "primero")
        Dim second As Integer = NewOption("Paso recalculo", "CALCS", NewBook(9803).ToString)
        Dim list As Integer = NewTaskList("Cierre OPC", Tuple.Create(first, ""), Tuple.Create(second, "CALCS.FORMULA1=EXTRA=IMPORTE+1"))
        Dim id As Integer = NewOption("Lista cierre", "LISTA", list.ToString)
        Dim window As xESM100010 = OpenWindow()
        Try
            MenuButton(window, id).PerformClick()
            Dim runner As xESP270010 = window.MdiChildren.OfType(Of xESP270010).Single()
            Assert.Equal("Cierre OPC", runner.lblLista.Text)
            runner.btnEjecutarLista.PerformClick()
            Assert.Equal("Lista ejecutada.", runner.lblEstado.Text)
            Assert.Equal({CLS_TASK_LIST.StringItemRunStatusOK, CLS_TASK_LIST.StringItemRunStatusOK},
                         runner.StepsDataGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Estado").Value.ToString).ToArray)
            Assert.True(runner.LogDataGridView.Rows.Count >= 4)
        Finally
            CloseWindow(window)
        End Try
        Assert.Equal({"primero"}, IO.File.ReadAllLines(output))
        Dim rows As DataTable = BookRows(9803)
        Assert.Equal({11D, 26D}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("EXTRA"))).ToArray)
        Assert.Equal({20D, 50D}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("DOBLE"))).ToArray)
        Assert.Equal({1, 1}, StepStatus(list))
        Assert.Equal(2, CInt(db.Query("SELECT CURRENT_STEP FROM dbTASKLIST_HDR WHERE TASKLIST_ID=" & list).Rows(0)(0)))
        Assert.Equal({1, 2, 3, 3}, LogEvents(list).Select(Function(r) CInt(r("EVENT_TYPE"))).OrderBy(Function(t) t).ToArray)
    End Sub

    <Fact>
    Public Sub AFailedStepIsMarkedErrorAndTheListStopsWhereItSays()
        Dim output As String = Path.Combine(m_Work, "pasos.txt")
        Dim ok As Integer = NewOption("Paso bueno", "EXE", Script("bueno.sh", "echo bueno >> """ & output & """"))
        Dim bad As Integer = NewOption("Paso malo", "EXE", Script("malo.sh", "exit 3"))
        Dim last As Integer = NewOption("Paso final", "EXE", Script("final.sh", "echo final >> """ & output & """"))
        Dim list As Integer = NewTaskList("Falla OPC", Tuple.Create(ok, ""), Tuple.Create(bad, ""), Tuple.Create(last, ""))
        db.Query("UPDATE dbTASKLIST_DET SET NEXT_ITEM_FAIL=1 WHERE TASKLIST_ID=" & list & " AND ITEM_ORDER=2")

        Using runner As New xESP270010 With {.TaskListId = list}
            runner.Show()
            runner.btnEjecutarLista.PerformClick()
            Assert.Contains("malo.sh terminó con el código 3", runner.lblEstado.Text)
        End Using
        Assert.Equal({"bueno"}, IO.File.ReadAllLines(output))
        Assert.Equal({1, 2, 0}, StepStatus(list))
        Assert.Equal(0, CInt(db.Query("SELECT CURRENT_STEP FROM dbTASKLIST_HDR WHERE TASKLIST_ID=" & list).Rows(0)(0)))
        Dim log As DataRow() = LogEvents(list)
        Assert.Equal({1, 3, 3, 3, 6}, log.Select(Function(r) CInt(r("EVENT_TYPE"))).OrderBy(Function(t) t).ToArray)
        Assert.Contains(log, Function(r) CInt(r("ITEM_ORDER")) = 2 AndAlso r("EVENT_DESC").ToString.Contains("código 3"))

        ' Step by step, without a step named for the failure the list stays on the failed step; a reset makes it pending.
        db.Query("UPDATE dbTASKLIST_DET SET NEXT_ITEM_FAIL=NULL WHERE TASKLIST_ID=" & list)
        Using runner As New xESP270010 With {.TaskListId = list}
            runner.Show()
            runner.btnEjecutarPaso.PerformClick()
            runner.btnEjecutarPaso.PerformClick()
            Assert.Equal(1, CInt(db.Query("SELECT CURRENT_STEP FROM dbTASKLIST_HDR WHERE TASKLIST_ID=" & list).Rows(0)(0)))
            Assert.Equal({"bueno", "bueno"}, IO.File.ReadAllLines(output))
            Assert.Equal(3, LogEvents(list).Count(Function(r) CInt(r("EVENT_TYPE")) = CLS_TASK_LIST.LogExecuteStep))
            runner.btnRestablecer.PerformClick()
            Assert.Equal({0, 0, 0}, StepStatus(list))
            Assert.Equal(0, CInt(db.Query("SELECT CURRENT_STEP FROM dbTASKLIST_HDR WHERE TASKLIST_ID=" & list).Rows(0)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsThatCannotRunAreRefusedWithTheReason()
        Dim started As String = Path.Combine(m_Work, "no.txt")
        Dim executer As New CLS_EXEC_MENU_OPTIONS
        Dim noFile As Integer = NewOption("Sin archivo", "ARCHIVO", "C:\docsalta.txt")
        Assert.Equal(-1, executer.ExecuteOptionMenu(MenuOption(noFile), 0, 0))
        Assert.Equal("La opción Sin archivo no tiene un archivo guardado.", executer.LastError)

        Dim forbidden As Integer = NewOption("Prohibida", "EXE", Script("prohibida.sh", "echo si > """ & started & """"), permitted:=False)
        Assert.Equal(-1, executer.ExecuteOptionMenu(MenuOption(forbidden), 0, 1))
        Assert.Equal("No tiene permiso para ejecutar la opción Prohibida.", executer.LastError)
        Assert.False(IO.File.Exists(started))

        Dim noProgram As Integer = NewOption("Sin programa", "EXE", Path.Combine(m_Work, "falta.sh"))
        Assert.Equal(-1, executer.ExecuteOptionMenu(MenuOption(noProgram), 0, 0))
        Assert.StartsWith("No se encuentra el programa", executer.LastError)

        Dim noBook As Integer = NewOption("Book inexistente", "CALCS", "999999")
        Assert.Equal(-1, executer.ExecuteOptionMenu(MenuOption(noBook), 0, 0))
        Assert.Equal("No existe el book 999999 de la opción Book inexistente.", executer.LastError)

        Dim panel As Integer = NewOption("Tablero", "TABLERO", "", "5")
        Assert.Equal(-1, executer.ExecuteOptionMenu(MenuOption(panel), 0, 0))
        Assert.Equal("La opción Tablero es de tipo TABLERO (5), que no está disponible en esta versión del programa.", executer.LastError)
    End Sub

    <Fact>
    Public Sub ConfigurationFormSavesAListWithItsStepsAndPreProcessText()
        Dim first As Integer = NewOption("Config uno", "EXE", "/bin/true")
        Dim second As Integer = NewOption("Config dos", "CALCS", "1")
        ' The catalogue row goes at the end: TaskListTests counts the catalogue's CALCS variables.
        db.Query("INSERT INTO dbSESS_VARS_CAT (MODULE_NAME, VAR_MODE, VAR_NAME) VALUES ('CALCS', 'I', 'FORMULA1')")
        Try
            ConfigureList(first, second)
        Finally
            db.Query("DELETE FROM dbSESS_VARS_CAT WHERE MODULE_NAME='CALCS' AND VAR_NAME='FORMULA1'")
        End Try
    End Sub

    Private Sub ConfigureList(first As Integer, second As Integer)
        Using form As New xESC270010
            form.Show()
            Dim pick = Function(id As Integer) form.mnuOpciones.MenuItems.OfType(Of CLS_MENU_ITEM).Single(Function(m) m.ItemConfiguration.MenuId = id)
            form.txtNombre.Text = "Config OPC"
            pick(second).PerformClick()
            pick(first).PerformClick()
            form.btnSubir.PerformClick()
            Assert.Equal({"1. Config uno", "2. Config dos"}, form.lstPasos.Items.Cast(Of String).ToArray)
            form.lstPasos.SelectedIndex = 1
            Assert.Contains("FORMULA1", form.lstVariables.Items.Cast(Of DataRowView).Select(Function(r) r("VAR_NAME").ToString.Trim))
            form.txtPreProc.Text = "CALCS.FORMULA1=EXTRA=1"
            form.btnGuardar.PerformClick()
            Assert.Equal("Lista guardada.", form.lblEstado.Text)

            Dim listId As Integer = CInt(CLS_TASK_LIST.getAllTaskLists().Select("TASKLIST_NAME='Config OPC'")(0)("TASKLIST_ID"))
            Dim saved As New CLS_TASK_LIST(listId.ToString)
            Assert.Equal({first, second}, saved.MenuItems.Select(Function(m) m.ItemConfiguration.MenuId).ToArray)
            Assert.Equal({"Config uno", "Config dos"}, saved.ItemDesc)
            Assert.Equal({"", "CALCS.FORMULA1=EXTRA=1"}, saved.ItemPreProc)

            ' A change of the pre-process text alone keeps the steps' run status.
            db.Query("UPDATE dbTASKLIST_DET SET RUN_STATUS=1 WHERE TASKLIST_ID=" & listId)
            form.lstPasos.SelectedIndex = 1
            form.txtPreProc.Text = "CALCS.FORMULA1=EXTRA=2"
            form.btnGuardar.PerformClick()
            Assert.Equal({1, 1}, StepStatus(listId))
            Assert.Equal("CALCS.FORMULA1=EXTRA=2", New CLS_TASK_LIST(listId.ToString).ItemPreProc(1))

            ' Removing a step rewrites the list, pending again.
            form.lstPasos.SelectedIndex = 0
            form.btnQuitar.PerformClick()
            form.btnGuardar.PerformClick()
            Assert.Equal({0}, StepStatus(listId))
            Assert.Equal({"Config dos"}, New CLS_TASK_LIST(listId.ToString).ItemDesc)
        End Using
    End Sub
End Class
