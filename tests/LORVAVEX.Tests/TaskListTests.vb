Imports LORVAVEX.ESTUDER
Imports LORVAVEX.PROCNASA

''' <summary>Task lists (dbTASKLIST_HDR/DET/LOG) through CLS_TASK_LIST.</summary>
<Collection("SqlServer")>
Public Class TaskListTests
    ''' <summary>
    ''' Shared SQL Server fixture that xUnit injects for every test class in the "SqlServer"
    ''' collection.
    ''' </summary>
    Private ReadOnly db As SqlServerFixture

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the global config and a current user with
    ''' initials "TL" are set before every test; the first test checks those initials in EVENT_USER
    ''' of the log rows.
    ''' </summary>
    Public Sub New(fixture As SqlServerFixture)
        db = fixture
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
        PROCNASA.[GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Iniciales = "TL"}
    End Sub

    ''' <summary>
    ''' Builds one menu item per id, described as "Paso " plus the id, so ids 11, 12, 13 give "Paso
    ''' 12" at index 1.
    ''' </summary>
    Private Shared Function Steps(ParamArray ids As Integer()) As CLS_MENU_ITEM()
        Return ids.Select(Function(id)
                              Dim m As New CLS_MENU_ITEM("")
                              m.ItemConfiguration.MenuId = id
                              m.ItemConfiguration.LongDescription = "Paso " & id
                              Return m
                          End Function).ToArray()
    End Function

    <Fact>
    Public Sub TaskListCreateLoadUpdateRunStepResetAndLog()
        Dim created As New CLS_TASK_LIST With {.TaskListDesc = "Cierre 'mensual'", .MenuItems = Steps(11, 12, 13), .ItemPreProc = {"", "pre", ""}}
        Assert.Equal(0, created.insertTaskList())
        ' The filter doubles each single quote, the DataTable.Select escape, to match the quoted
        ' description stored at insert.
        Dim id As Integer = CInt(CLS_TASK_LIST.getAllTaskLists().Select("TASKLIST_NAME='Cierre ''mensual'''")(0)("TASKLIST_ID"))

        Dim list As New CLS_TASK_LIST(id.ToString)
        Assert.Equal(3, list.NbrItems)
        Assert.Equal(id, list.TaskListId)
        Assert.Equal("Paso 12", list.ItemDesc(1))
        Assert.Equal("pre", list.ItemPreProc(1))
        Assert.Equal(3, list.nbrPending)

        Dim status As String = Nothing
        Dim runDate As DateTime
        ' Status and run date come back through the ByRef arguments; a second argument of 0 gives
        ' the OK status here, and 5 gives the Error status below.
        Assert.Equal(0, list.updateRunItem(12, 0, 2, status, runDate, 1))
        Assert.Equal(CLS_TASK_LIST.StringItemRunStatusOK, status)
        Assert.True(runDate > Date.Now.AddMinutes(-5))
        list.updateRunItem(13, 5, 3, status, runDate, 0)
        Assert.Equal(CLS_TASK_LIST.StringItemRunStatusError, status)
        Assert.Equal(0, list.updateNextStep(3))

        Dim reloaded As New CLS_TASK_LIST(id.ToString)
        Assert.Equal(3, reloaded.currentStep)
        ' Statuses by step after reload: step 11 untouched stays 0, step 12 is 1 (OK), step 13 is
        ' 2 (Error).
        Assert.Equal({0, 1, 2}, reloaded.ItemRunStatus)
        Assert.Equal(CLS_TASK_LIST.StringItemRunStatusError, reloaded.StringItemRunStatus(2))

        ' The reset is checked on a fresh load: current step back to 0 and all three items pending
        ' again.
        reloaded.resetList()
        Dim afterReset As New CLS_TASK_LIST(id.ToString)
        Assert.Equal(0, afterReset.currentStep)
        Assert.Equal(3, afterReset.nbrPending)

        afterReset.TaskListDesc = "Cierre anual"
        afterReset.MenuItems = Steps(21, 22)
        afterReset.ItemPreProc = {"a", "b"}
        ' The update replaces the item set, so the reload shows two items instead of three.
        Assert.Equal(0, afterReset.updateTaskList())
        Dim updated As New CLS_TASK_LIST(id.ToString)
        Assert.Equal(2, updated.NbrItems)
        Assert.Equal("Cierre anual", updated.TaskListDesc)
        ' Only the second item's pre-process text changes, which is read back at index 1.
        Assert.Equal(0, updated.savePrevProc("nuevo", 22, 2))
        Assert.Equal("nuevo", New CLS_TASK_LIST(id.ToString).ItemPreProc(1))

        Dim log As DataTable = updated.getLogMain()
        ' Event types are sorted before comparing, so the order of the log rows is not asserted.
        Assert.Equal({3, 4, 5}, log.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("EVENT_TYPE"))).OrderBy(Function(t) t).ToArray())
        Assert.All(log.Rows.Cast(Of DataRow), Sub(r) Assert.Equal("TL", r("EVENT_USER").ToString.Trim))
    End Sub

    <Fact>
    Public Sub ModuleVariablesComeFromTheCatalogueInPriorityOrder()
        db.Query("INSERT INTO dbSESS_VARS_CAT (MODULE_NAME, VAR_MODE, VAR_NAME) VALUES ('CALCS','I','BOOK_ID');" &
                 "INSERT INTO dbSESS_VARS_CAT (MODULE_NAME, VAR_MODE, VAR_NAME) VALUES ('REPORTE','I','ID');" &
                 "INSERT INTO dbSESS_VARS_CAT (MODULE_NAME, VAR_MODE, VAR_NAME) VALUES ('CALCS','O','RESULT')")
        ' The catalogue lookup matches module and mode together, so the output variable RESULT is
        ' left out.
        Assert.Equal(1, CLS_TASK_LIST.getModuleVars("CALCS", "I").Rows.Count)
        Dim prior As DataTable = CLS_TASK_LIST.getPriorModuleVars({"REPORTE", "CALCS"}, "I")
        Assert.Equal({"ID", "BOOK_ID"}, prior.Rows.Cast(Of DataRow).Select(Function(r) r("VAR_NAME").ToString).ToArray())
        ' Rows follow the order of the module array, and index1 is each module's 1-based position
        ' in it.
        Assert.Equal({1, 2}, prior.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("index1"))).ToArray())
        ' The check is a lower bound because other tests may leave rows in the same database.
        Assert.True(CLS_TASK_LIST.getAllModuleVars().Rows.Count >= 3)
    End Sub
End Class
