Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace ESTUDER
    ''' <summary>
    ''' Runs a task list (the LISTA action type): its current step, or the steps from the current one to the end,
    ''' each recorded with its status and log. A step's pre-process text gives the session variables of its option,
    ''' one "MODULO.VARIABLE=valor" a line (e.g. CALCS.FORMULA1=TOTAL=IMPORTE*2). A failed step is marked Error and
    ''' the run stops at the step its NEXT_ITEM_FAIL names (this step when none).
    ''' </summary>
    Public Class xESP270010
        ''' <summary>
        ''' Re-entry guard. Each button handler acts only while this is True and clears it until its
        ''' Finally block, so a second click that arrives before the handler ends is ignored.
        ''' </summary>
        Private bEnableEvents As Boolean = True
        ''' <summary>
        ''' Replaced by a new instance on every LoadList call, and every handler calls LoadList in
        ''' its Finally block.
        ''' </summary>
        Private m_List As CLS_TASK_LIST

        ''' <summary>The task list (dbTASKLIST_HDR.TASKLIST_ID) to run.</summary>
        Public Property TaskListId As Integer

        Private Sub xESP270010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            LoadList()
        End Sub

        Private Sub LoadList()
            Try
                ' A list with no items is treated below as missing or empty, which disables all
                ' three action buttons.
                m_List = New CLS_TASK_LIST(TaskListId.ToString)
                Dim steps As New DataTable("Pasos")
                steps.Columns.Add("Paso", GetType(Integer))
                steps.Columns.Add("Opción", GetType(String))
                steps.Columns.Add("Estado", GetType(String))
                steps.Columns.Add("Última ejecución", GetType(String))
                For i As Integer = 0 To m_List.NbrItems - 1
                    ' Steps are shown 1-based (Paso = i + 1) while the list is indexed from 0. A
                    ' step with no last run (the default date) shows an empty date.
                    steps.Rows.Add(i + 1, m_List.ItemDesc(i), m_List.StringItemRunStatus(i),
                                   If(m_List.ItemLastRun(i) = Nothing, "", m_List.ItemLastRun(i).ToString(CLS_TASK_LIST.DateFormat)))
                Next
                StepsDataGridView.DataSource = steps
                Dim ready As Boolean = m_List.NbrItems > 0
                btnEjecutarPaso.Enabled = ready
                btnEjecutarLista.Enabled = ready
                btnRestablecer.Enabled = ready
                If Not ready Then
                    lblLista.Text = ""
                    lblEstado.Text = $"La lista de tareas {TaskListId} no existe o no tiene pasos."
                    Return
                End If
                lblLista.Text = m_List.TaskListDesc
                StepsDataGridView.ClearSelection()
                ' Only the current step's row is highlighted. Once currentStep reaches NbrItems
                ' the list is finished and no row is selected.
                If m_List.currentStep < m_List.NbrItems Then StepsDataGridView.Rows(m_List.currentStep).Selected = True
                Dim log As New DataTable("Bitacora")
                log.Columns.Add("Fecha", GetType(String))
                log.Columns.Add("Paso", GetType(Integer))
                log.Columns.Add("Evento", GetType(String))
                log.Columns.Add("Resultado", GetType(Integer))
                log.Columns.Add("Usuario", GetType(String))
                ' The main log is copied into display columns, with dates formatted the same way
                ' as in the step table.
                For Each r As DataRow In m_List.getLogMain().Rows
                    log.Rows.Add(CDate(r("EVENT_DATE")).ToString(CLS_TASK_LIST.DateFormat), r("ITEM_ORDER"), r("EVENT_DESC"), r("EVENT_RESULT"), r("EVENT_USER"))
                Next
                LogDataGridView.DataSource = log
            Catch ex As Exception
                MessageBox.Show($"xESP270010.LoadList: {ex.Message}")
            End Try
        End Sub

        ''' <summary>The session variables of a pre-process text: its "name=value" lines.</summary>
        Private Shared Function StepVars(ByVal preProc As String) As Dictionary(Of String, String)
            ' Names match regardless of case. A later line with the same name overwrites an
            ' earlier one.
            Dim vars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            ' Splitting on CR and LF separately and dropping empty entries handles CRLF, LF and
            ' blank lines alike. A Nothing text gives no variables.
            For Each line As String In If(preProc, "").Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim equals As Integer = line.IndexOf("="c)
                ' Only the first '=' splits the line, so everything after it, further '='
                ' included, is the value. Lines with no '=' or starting with '=' are skipped.
                If equals > 0 Then vars(line.Substring(0, equals).Trim) = line.Substring(equals + 1).Trim
            Next
            Return vars
        End Function

        ''' <summary>
        ''' Runs the step (0-based) with its session variables, records its status and log, and moves the list to
        ''' the next step, or on a failure to the step the list names for it. True when the step ran.
        ''' </summary>
        Private Function RunStep(ByVal index As Integer, ByVal interactiveMode As Integer) As Boolean
            Dim menuId As Integer = m_List.MenuItems(index).ItemConfiguration.MenuId
            Dim result As Integer = -1
            ' These defaults cover an option that does not exist: result -1 and this message are
            ' then recorded like any other failure.
            Dim reason As String = $"La opción {menuId} del paso {index + 1} no existe."
            Dim menuOption As CLS_MenuOptionInfo = (New CLS_MENU_FILE).GetMenuOption(menuId)
            If menuOption IsNot Nothing Then
                ' The option is run with this form's MDI parent as its parent, or with its owner
                ' when this form is not an MDI child.
                Dim executer As New CLS_EXEC_MENU_OPTIONS With {.ParentForm = If(MdiParent, Owner)}
                result = executer.ExecuteOptionMenu(menuOption, 0, 1, StepVars(m_List.ItemPreProc(index)))
                ' When the option did run, the reason shown and logged is the executor's LastError
                ' rather than the default message.
                reason = executer.LastError
            End If

            Dim status As String = ""
            Dim runDate As DateTime
            ' The run is recorded for every outcome before the branch, with the 1-based step
            ' number.
            m_List.updateRunItem(menuId, result, index + 1, status, runDate, interactiveMode)
            If result = 0 Then
                ' Success moves the list to the next 0-based index. After the last step this
                ' equals NbrItems, which both run handlers treat as finished.
                m_List.updateNextStep(index + 1)
                lblEstado.Text = $"Paso {index + 1}: {status}"
                Return True
            End If
            ' Only failures are logged here, tagged as a single-step or sequential run by
            ' interactiveMode (1 from the step button, 0 from the list run).
            m_List.insertLogEntry(If(interactiveMode = 1, CLS_TASK_LIST.LogExecuteStep, CLS_TASK_LIST.LogExecuteStepSeq), reason, menuId,
                                  m_List.ItemDesc(index), index + 1, result)
            ' NextItemFail is 1-based, so it is turned into an index; 0 or less keeps the list on
            ' the failed step. For example, NextItemFail 3 after a failure at index 5 moves the
            ' current step to index 2.
            m_List.updateNextStep(If(m_List.NextItemFail(index) > 0, m_List.NextItemFail(index) - 1, index))
            lblEstado.Text = $"Paso {index + 1}: {status}. {reason}"
            Return False
        End Function

        Private Sub btnEjecutarPaso_Click(sender As Object, e As EventArgs) Handles btnEjecutarPaso.Click
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    ' A list whose current step is past the last one refuses to run until it is
                    ' reset.
                    If m_List.currentStep >= m_List.NbrItems Then
                        lblEstado.Text = "La lista ya terminó; restablézcala para ejecutarla de nuevo."
                    Else
                        RunStep(m_List.currentStep, 1)
                    End If
                Catch ex As Exception
                    MessageBox.Show($"btnEjecutarPaso_Click: {ex.Message}")
                Finally
                    ' Reloading in Finally refreshes statuses and the log even when the step
                    ' threw.
                    LoadList()
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub

        Private Sub btnEjecutarLista_Click(sender As Object, e As EventArgs) Handles btnEjecutarLista.Click
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    If m_List.currentStep >= m_List.NbrItems Then
                        lblEstado.Text = "La lista ya terminó; restablézcala para ejecutarla de nuevo."
                        ' Returning inside Try still runs Finally, so the reload and the guard
                        ' reset happen on this path too.
                        Return
                    End If
                    ' The begin entry records the 1-based step the run starts from.
                    m_List.insertLogEntry(CLS_TASK_LIST.LogBeginExecuteListSeq, "Inicio de ejecución: " & m_List.TaskListDesc, 0, "", m_List.currentStep + 1, 0)
                    ' The run starts at the current step, so a list that stopped on a failure
                    ' resumes wherever RunStep left it. Each success advances the stored step as
                    ' the loop goes.
                    For index As Integer = m_List.currentStep To m_List.NbrItems - 1
                        If Not RunStep(index, 0) Then
                            ' The first failing step ends the run. RunStep has already logged that
                            ' step's failure, and this cancel entry with result -1 follows it.
                            m_List.insertLogEntry(CLS_TASK_LIST.LogCancelExecuteList, $"Ejecución detenida: falló el paso {index + 1}", 0, "", index + 1, -1)
                            Return
                        End If
                    Next
                    ' Reached only when every remaining step returned True.
                    m_List.insertLogEntry(CLS_TASK_LIST.LogEndExecuteListSeq, "Fin de ejecución: " & m_List.TaskListDesc, 0, "", m_List.NbrItems, 0)
                    lblEstado.Text = "Lista ejecutada."
                Catch ex As Exception
                    MessageBox.Show($"btnEjecutarLista_Click: {ex.Message}")
                Finally
                    LoadList()
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub

        Private Sub btnRestablecer_Click(sender As Object, e As EventArgs) Handles btnRestablecer.Click
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    ' LoadList in Finally shows the reset statuses and reselects the current step,
                    ' and it runs even if the reset throws.
                    m_List.resetList()
                    lblEstado.Text = "Lista restablecida: todos los pasos quedan pendientes."
                Catch ex As Exception
                    MessageBox.Show($"btnRestablecer_Click: {ex.Message}")
                Finally
                    LoadList()
                    bEnableEvents = True
                End Try
            End If
        End Sub

        Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
            Close()
        End Sub
    End Class
End Namespace
