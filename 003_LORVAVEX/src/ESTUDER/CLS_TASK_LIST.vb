' Loads a task list from the dbTASKLIST_HDR and dbTASKLIST_DET tables, edits it, and records step
' results and events in dbTASKLIST_LOG, alongside an owner-drawn menu item that carries each
' step's menu configuration. CLS_TASK_LIST keeps one slot per step in several parallel arrays, all
' filled in the same loop, so index k in each array describes the same step. The step-level
' methods find a detail row by list id, item id and ITEM_ORDER, and they change only the database:
' the in-memory arrays and counters stay as they were when the list was loaded. Every database
' method catches its own exception, shows a message box, and returns -1 or Nothing.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace ESTUDER

    ''' <summary>
    ''' A menu item that sizes and paints itself, with an optional icon at the left, and holds a
    ''' MINETRA menu option whose MenuId and LongDescription CLS_TASK_LIST saves as a step.
    ''' </summary>
    Public Class CLS_MENU_ITEM
        Inherits MenuItem
        ''' <summary>
        ''' Optional; when it is Nothing, both sizing and painting reserve a fixed 32-pixel left
        ''' gutter in its place.
        ''' </summary>
        Public Icon As Icon
        Public Font As Font
        Public Property ItemConfiguration As MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo
            Get

                ' Lazy creation means a reader such as getTaskList can set MenuId on a new item
                ' without building the option object first.
                If m_ItemConfiguration Is Nothing Then
                    m_ItemConfiguration = New MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo
                End If
                Return m_ItemConfiguration

            End Get
            Set(ByVal value As MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo)
                m_ItemConfiguration = value
            End Set
        End Property

        Dim m_ItemConfiguration As MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo

        Public Sub New(ByVal text As String)
            MyBase.New(text)
            ' With OwnerDraw set, Windows Forms calls OnMeasureItem and OnDrawItem below instead
            ' of drawing the item itself.
            Me.OwnerDraw = True
            Me.Font = System.Windows.Forms.SystemInformation.MenuFont
        End Sub

        Public Sub New(ByVal text As String, ByVal Click As EventHandler)
            MyBase.New(text, Click)
            Me.OwnerDraw = True
            Me.Font = System.Windows.Forms.SystemInformation.MenuFont
        End Sub
        ''' <summary>
        ''' Item size is set from the text width plus a left gutter, and this gutter must match the
        ''' text offset used in OnDrawItem so the text fits.
        ''' </summary>
        Protected Overrides Sub OnMeasureItem(ByVal E As MeasureItemEventArgs)
            Dim sf As New StringFormat

            MyBase.OnMeasureItem(E)

            ' Uses the same format settings as OnDrawItem (shown hotkey underline, same tab
            ' setting) so the measured width matches the drawn text.
            sf.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
            sf.SetTabStops(50.0F, New Single(0) {})
            If Me.Icon IsNot Nothing Then
                ' Height follows the taller of icon and font: a 16-pixel icon with a 13-pixel font
                ' gives 16 + 8 = 24, while a 20-pixel font gives 20 + 2 = 22.
                If Me.Icon.Height > Me.Font.Height Then
                    E.ItemHeight = Me.Icon.Height + 8
                Else
                    E.ItemHeight = Me.Font.Height + 2
                End If
                ' Text is measured within a 1000-unit layout width, then the icon width and a
                ' 10-pixel gap are added; a 60-unit text with a 16-pixel icon gives 86.
                E.ItemWidth = CInt(E.Graphics.MeasureString(Me.Text, Me.Font, 1000, sf).Width) + Me.Icon.Width + 10

            Else
                ' Without an icon the item gets a fixed height of 40 and a width of text plus 32
                ' for the empty gutter plus 10 for the gap.
                E.ItemHeight = 40
                E.ItemWidth = CInt(E.Graphics.MeasureString(Me.Text, Me.Font, 1000, sf).Width) + 32 + 10
            End If
            sf.Dispose()
        End Sub

        ''' <summary>
        ''' Paints the background, a highlight when selected, the icon at one pixel in from the
        ''' top-left corner, then the text centred vertically.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal E As DrawItemEventArgs)
            MyBase.OnDrawItem(E)

            Dim b As Brush
            Dim sf As New StringFormat
            Dim sz As SizeF

            ' The Control colour is painted over the whole item first, so an unselected item never
            ' shows what was drawn there before.
            E.Graphics.FillRectangle(System.Drawing.SystemBrushes.Control, E.Bounds)
            sf.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
            sf.SetTabStops(50.0F, New Single(0) {})

            ' DrawItemState is a flags value whose text lists each set flag, for example
            ' "Selected, Focus", so the substring test finds Selected among other flags.
            If InStr(E.State.ToString, DrawItemState.Selected.ToString) > 0 Then
                b = New System.Drawing.SolidBrush(SystemColors.HighlightText)
                E.Graphics.FillRectangle(System.Drawing.SystemBrushes.ActiveCaption, E.Bounds)
            Else
                b = New System.Drawing.SolidBrush(SystemColors.MenuText)
            End If

            If Me.Icon IsNot Nothing Then
                E.Graphics.DrawIcon(Me.Icon, E.Bounds.Left + 1, E.Bounds.Top + 1)
            End If

            ' Measured without the format object, only to get a height for vertical centring.
            sz = E.Graphics.MeasureString(Me.Text, Me.Font)

            If Me.Icon IsNot Nothing Then
                ' The vertical offset centres the text: a 24-pixel item with 14-pixel text starts
                ' 12 - 7 = 5 pixels below the top.
                E.Graphics.DrawString(Me.Text, Me.Font, b, E.Bounds.Left + Me.Icon.Width + 10, E.Bounds.Top + (E.Bounds.Height / 2 - sz.Height / 2), sf)
            Else
                ' The x offset of 32 + 10 is the same gutter OnMeasureItem added, so the text
                ' lands inside the measured width.
                E.Graphics.DrawString(Me.Text, Me.Font, b, E.Bounds.Left + 32 + 10, E.Bounds.Top + (E.Bounds.Height / 2 - sz.Height / 2), sf)
            End If

            ' The brush is made new on each paint, so it is disposed here; the system brushes used
            ' above are shared and are not disposed.
            b.Dispose()

            sf.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Holds one task list: its header (id, name, current step) and per-step data in parallel
    ''' zero-based arrays, plus counts of steps by run status taken at load time.
    ''' </summary>
    Public Class CLS_TASK_LIST
        'Constantes
        Private MenuItems_() As CLS_MENU_ITEM
        ''' <summary>
        ''' Row count from the last load: -1 when the query failed or returned no table, 0 when the
        ''' list has no steps.
        ''' </summary>
        Private nbrItems_ As Integer

        Private currentStep_ As Integer

        Private TaskListId_ As Integer
        Private TaskListDesc_ As String
        Private ItemOrder_() As Integer
        ''' <summary>
        ''' Next-step values read from NEXT_ITEM_SUCC and NEXT_ITEM_FAIL; a NULL in the database
        ''' becomes 0.
        ''' </summary>
        Private NextItemSucc_() As Integer
        Private NextItemFail_() As Integer
        Private ItemDesc_() As String
        ''' <summary>
        ''' Holds one of the ItemRunStatus codes below, taken from RUN_STATUS, with NULL read as
        ''' pending.
        ''' </summary>
        Private ItemRunStatus_() As Integer
        ''' <summary>
        ''' A NULL LAST_RUN is stored as Nothing, which for DateTime is its minimum value.
        ''' </summary>
        Private ItemLastRun_() As DateTime
        Private ItemPreProc_() As String
        Private ItemPostProc_() As String

        ''' <summary>
        ''' Tallied only in getTaskList while rows are read; updateRunItem and resetList leave them
        ''' unchanged.
        ''' </summary>
        Private nbrPending_ As Integer
        Private nbrRunOK_ As Integer
        Private nbrRunError_ As Integer

        ''' <summary>
        ''' RUN_STATUS codes stored in dbTASKLIST_DET; StringItemRunStatus maps them to the labels
        ''' below.
        ''' </summary>
        Public Const ItemRunStatusPending As Integer = 0
        Public Const ItemRunStatusOK As Integer = 1
        Public Const ItemRunStatusError As Integer = 2
        Public Const StringItemRunStatusPending As String = "Pendiente"
        Public Const StringItemRunStatusOK As String = "Ejecutada OK"
        Public Const StringItemRunStatusError As String = "Ejecutada Error"

        ''' <summary>
        ''' Day-first date with a 24-hour clock.
        ''' </summary>
        Public Const DateFormat As String = "dd/MM/yyyy HH:mm:ss"

        ''' <summary>
        ''' EVENT_TYPE codes written to dbTASKLIST_LOG; updateRunItem writes 3 or 4 and resetList
        ''' writes 5.
        ''' </summary>
        Public Const LogBeginExecuteListSeq As Integer = 1
        Public Const LogEndExecuteListSeq As Integer = 2
        Public Const LogExecuteStepSeq As Integer = 3
        Public Const LogExecuteStep As Integer = 4
        Public Const LogResetList As Integer = 5
        Public Const LogCancelExecuteList As Integer = 6

        Public Property TaskListId() As Integer
            Get
                Return TaskListId_
            End Get
            Set(ByVal value As Integer)
                TaskListId_ = value
            End Set
        End Property

        Public Property TaskListDesc() As String
            Get
                Return TaskListDesc_
            End Get
            Set(ByVal value As String)
                TaskListDesc_ = value
            End Set
        End Property

        ''' <summary>
        ''' Loaded from the header's CURRENT_STEP; updateNextStep writes that column but does not
        ''' change this value.
        ''' </summary>
        Public Property currentStep() As Integer
            Get
                Return currentStep_
            End Get
            Set(ByVal value As Integer)
                currentStep_ = value
            End Set
        End Property

        Public Property NbrItems() As Integer
            Get
                Return nbrItems_
            End Get
            Set(ByVal value As Integer)
                nbrItems_ = value
            End Set
        End Property

        ''' <summary>
        ''' Each item's ItemConfiguration.MenuId is the step's ITEM_ID, and insertTaskList and
        ''' updateTaskList save each step from this array.
        ''' </summary>
        Public Property MenuItems() As CLS_MENU_ITEM()
            Get
                Return MenuItems_
            End Get
            Set(ByVal value As CLS_MENU_ITEM())
                MenuItems_ = value
            End Set
        End Property

        Public Property NextItemSucc() As Integer()
            Get
                Return NextItemSucc_
            End Get
            Set(ByVal value As Integer())
                NextItemSucc_ = value
            End Set
        End Property

        Public Property NextItemFail() As Integer()
            Get
                Return NextItemFail_
            End Get
            Set(ByVal value As Integer())
                NextItemFail_ = value
            End Set
        End Property

        Public Property ItemDesc() As String()
            Get
                Return ItemDesc_
            End Get
            Set(ByVal value As String())
                ItemDesc_ = value
            End Set
        End Property

        Public Property ItemPreProc() As String()
            Get
                Return ItemPreProc_
            End Get
            Set(ByVal value As String())
                ItemPreProc_ = value
            End Set
        End Property

        Public Property ItemPostProc() As String()
            Get
                Return ItemPostProc_
            End Get
            Set(ByVal value As String())
                ItemPostProc_ = value
            End Set
        End Property

        Public Property ItemRunStatus() As Integer()
            Get
                Return ItemRunStatus_
            End Get
            Set(ByVal value As Integer())
                ItemRunStatus_ = value
            End Set
        End Property

        Public Property ItemLastRun() As DateTime()
            Get
                Return ItemLastRun_
            End Get
            Set(ByVal value As DateTime())
                ItemLastRun_ = value
            End Set
        End Property

        Public Property nbrPending() As Integer
            Get
                Return nbrPending_
            End Get
            Set(ByVal value As Integer)
                nbrPending_ = value
            End Set
        End Property

        Public Property nbrRunOK() As Integer
            Get
                Return nbrRunOK_
            End Get
            Set(ByVal value As Integer)
                nbrRunOK_ = value
            End Set
        End Property

        Public Property nbrRunError() As Integer
            Get
                Return nbrRunError_
            End Get
            Set(ByVal value As Integer)
                nbrRunError_ = value
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The string id is converted to Integer when passed to getTaskList, so a non-numeric id
        ''' throws here, before getTaskList's own error handling runs.
        ''' </summary>
        Public Sub New(ByVal taskId As String)

            Me.getTaskList(taskId)

        End Sub

        ''' <summary>
        ''' Makes text safe to place inside single quotes in SQL by doubling each quote, so "it's"
        ''' becomes "it''s"; Nothing becomes an empty string.
        ''' </summary>
        Private Shared Function SqlText(ByVal value As String) As String
            Return If(value, "").Replace("'", "''")
        End Function

        ''' <summary>
        ''' Fills every per-step array from one joined query, one slot per detail row in ITEM_ORDER
        ''' order, and counts the steps by run status.
        ''' </summary>
        Private Sub getTaskList(ByVal taskId As Integer)
            ' Leaves a one-slot array even when no rows follow, so MenuItems_ is never Nothing
            ' after a load.
            ReDim MenuItems_(0)
            Dim dt As DataTable
            ' The join repeats the header columns on every detail row, which is why the name and
            ' current step are read from row 0 only.
            Dim cmd As String = "select h.tasklist_name, h.enabled_status, h.create_date, h.create_user, h.current_step, h.silence_mode, d.item_id, d.item_desc, d.pre_proc, d.post_proc, d.next_item_succ, d.next_item_fail, d.run_status, d.last_run " _
                                & " from dbTASKLIST_HDR h, dbTASKLIST_DET d" _
                                & " where h.TASKLIST_ID=d.TASKLIST_ID " _
                                & " and h.TASKLIST_ID=" + taskId.ToString _
                                & " order by d.tasklist_id, d.item_order"
            Try
                dt = SqlHelper.ExecuteDatatable(cmd, CONFIG.CONN_STRING_SIST)
                ' -1 marks a failed load, while 0 below means the list exists with no steps;
                ' callers can tell the two apart through NbrItems.
                If dt Is Nothing Then
                    nbrItems_ = -1
                    GoTo salir_getTaskList
                End If
                nbrItems_ = dt.Rows.Count
                If nbrItems_ = 0 Then GoTo salir_getTaskList

                ' DataRow lookup by name ignores case, so the upper-case names match the
                ' lower-case columns in the query.
                TaskListDesc_ = dt.Rows(0)("TASKLIST_NAME")
                TaskListId_ = taskId
                'currentStep represents the step counter of the current execution
                currentStep = IIf(IsDBNull(dt.Rows(0)("CURRENT_STEP")), 0, dt.Rows(0)("CURRENT_STEP"))

                For i As Integer = 1 To nbrItems_
                    ' All arrays grow by one slot together on each row, keeping them the same
                    ' length as MenuItems_.
                    ReDim Preserve MenuItems_(i - 1)
                    ReDim Preserve NextItemSucc_(i - 1)
                    ReDim Preserve NextItemFail_(i - 1)
                    ReDim Preserve ItemDesc_(i - 1)
                    ReDim Preserve ItemRunStatus_(i - 1)
                    ReDim Preserve ItemLastRun_(i - 1)
                    ReDim Preserve ItemPreProc_(i - 1)
                    ReDim Preserve ItemPostProc_(i - 1)
                    ' Each step gets an empty-text menu item used only to carry the step's MenuId.
                    Dim m As New CLS_MENU_ITEM("")
                    m.ItemConfiguration.MenuId = CInt(dt.Rows(i - 1)("ITEM_ID"))
                    MenuItems_(i - 1) = m
                    ItemDesc_(i - 1) = dt.Rows(i - 1)("ITEM_DESC").ToString.Trim
                    ItemPreProc_(i - 1) = dt.Rows(i - 1)("PRE_PROC").ToString.Trim
                    ItemPostProc_(i - 1) = dt.Rows(i - 1)("POST_PROC").ToString.Trim
                    NextItemSucc_(i - 1) = IIf(IsDBNull(dt.Rows(i - 1)("NEXT_ITEM_SUCC")), 0, dt.Rows(i - 1)("NEXT_ITEM_SUCC"))
                    ' The step the list stops at when this one fails; a NULL becomes 0 (this step).
                    NextItemFail_(i - 1) = IIf(IsDBNull(dt.Rows(i - 1)("NEXT_ITEM_FAIL")), 0, dt.Rows(i - 1)("NEXT_ITEM_FAIL"))
                    Dim irs As Integer = IIf(IsDBNull(dt.Rows(i - 1)("RUN_STATUS")), ItemRunStatusPending, dt.Rows(i - 1)("RUN_STATUS"))
                    ItemRunStatus_(i - 1) = irs
                    ItemLastRun_(i - 1) = IIf(IsDBNull(dt.Rows(i - 1)("LAST_RUN")), Nothing, dt.Rows(i - 1)("LAST_RUN"))
                    ' A status outside 0, 1 and 2 is stored but counted in none of the three
                    ' totals.
                    If irs = ItemRunStatusPending Then nbrPending_ += 1
                    If irs = ItemRunStatusOK Then nbrRunOK_ += 1
                    If irs = ItemRunStatusError Then nbrRunError_ += 1

                Next
            Catch ex As Exception
                ' On an exception the arrays keep whatever rows were read before the failure, but
                ' NbrItems reports -1.
                MessageBox.Show("Error en CLS_TASK_LIST.getTaskList: " + ex.Message)
                nbrItems_ = -1
                GoTo salir_getTaskList
            End Try
salir_getTaskList:
        End Sub

        ''' <summary>
        ''' Maps the stored status of the step at a zero-based index to its label, "???" for an
        ''' unknown code; an index past the array throws.
        ''' </summary>
        Public Function StringItemRunStatus(ByVal index As Integer) As String

            If Me.ItemRunStatus_(index) = ItemRunStatusPending Then
                StringItemRunStatus = StringItemRunStatusPending
                Exit Function
            End If

            If Me.ItemRunStatus_(index) = ItemRunStatusOK Then
                StringItemRunStatus = StringItemRunStatusOK
                Exit Function
            End If

            If Me.ItemRunStatus_(index) = ItemRunStatusError Then
                StringItemRunStatus = StringItemRunStatusError
                Exit Function
            End If

            StringItemRunStatus = "???"

        End Function


        ''' <summary>
        ''' Records one step's run result: runStatus 0 means success and any other value means
        ''' error, for example 0 gives ItemRunStatusOK and "Ejecutada OK" in newStatus.
        ''' </summary>
        Public Function updateRunItem(ByVal ItemId As Integer, ByVal runStatus As Integer, ByVal itemOrder As Integer, ByRef newStatus As String, ByRef newDate As DateTime, ByVal interactiveMode As Integer) As Integer
            ' Reset first so newDate stays at DateTime's minimum if the row below is not found or
            ' an error occurs.
            newDate = Nothing
            Dim rs As Integer
            Dim cmd As String
            Dim ItemDesc As String = ""

            Try
                If runStatus = 0 Then
                    rs = ItemRunStatusOK
                    newStatus = StringItemRunStatusOK
                Else
                    rs = ItemRunStatusError
                    newStatus = StringItemRunStatusError
                End If
                ' The row is matched on ITEM_ORDER as well as ITEM_ID because insertTaskList gives
                ' each position its own order, so the same item id can appear more than once in a
                ' list.
                cmd = "update dbTASKLIST_DET set RUN_STATUS=" + rs.ToString + ", LAST_RUN=getDate() where tasklist_id=" + TaskListId_.ToString + " and item_id=" + ItemId.ToString + " and ITEM_ORDER=" + itemOrder.ToString + ";"
                cmd += "select last_run,item_desc from dbTASKLIST_DET where tasklist_id=" + TaskListId_.ToString + " and item_id=" + ItemId.ToString + " and ITEM_ORDER=" + itemOrder.ToString + ";"
                ' The update and the select run as one batch; the returned table holds the
                ' select's row, with the LAST_RUN time the server just set.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(cmd, CONFIG.CONN_STRING_SIST)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    newDate = dt.Rows(0)("LAST_RUN")
                    ItemDesc = dt.Rows(0)("ITEM_DESC")
                End If
                ' interactiveMode 1 logs event type 4, anything else 3; the log's result column
                ' gets the caller's raw runStatus, not the mapped code.
                insertLogEntry(IIf(interactiveMode = 1, LogExecuteStep, LogExecuteStepSeq), "Ejecucion paso: " + ItemDesc, ItemId, ItemDesc, itemOrder, runStatus)
                ' Nothing converts to 0 for an Integer result, so success returns 0 and failure
                ' returns -1.
                updateRunItem = Nothing
            Catch ex As Exception
                MessageBox.Show("Error en CLS_TASK_LIST.updateRunItem: " + ex.Message)
                updateRunItem = -1
            End Try
        End Function

        ''' <summary>
        ''' Stores a step number in the header's CURRENT_STEP; the parameter hides the currentStep
        ''' property, so the object's own value is not changed.
        ''' </summary>
        Public Function updateNextStep(ByVal currentStep As Integer) As Integer
            Try
                Dim cmd As String = ""

                ' A negative step builds no statement, so an empty command is passed on to
                ' SqlHelper.
                If currentStep >= 0 Then
                    cmd = cmd + "update dbTASKLIST_HDR set CURRENT_STEP=" + currentStep.ToString + " where tasklist_id=" + TaskListId_.ToString + ";"
                End If
                ' Returns what SqlHelper.ExecuteNonQuery returns, or -1 on error.
                updateNextStep = SqlHelper.ExecuteNonQuery(cmd, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Error en CLS_TASK_LIST.updateNextStep: " + ex.Message)
                updateNextStep = -1
            End Try
        End Function

        ''' <summary>
        ''' Sets every step back to pending, stamps LAST_RUN with the current time, sets
        ''' CURRENT_STEP to 0 and logs a reset event with item id 0.
        ''' </summary>
        Public Sub resetList()

            Dim cmd As String

            Try
                cmd = "update dbTASKLIST_DET set RUN_STATUS=" + CLS_TASK_LIST.ItemRunStatusPending.ToString + ", LAST_RUN=getDate() where tasklist_id=" + TaskListId_.ToString + ";" _
                        & "update dbTASKLIST_HDR set CURRENT_STEP=0 where tasklist_id=" + TaskListId_.ToString + ";"
                SqlHelper.ExecuteNonQuery(cmd, CONFIG.CONN_STRING_SIST)
                ' Reached only when the update did not throw, so a failed reset writes no log
                ' entry.
                Me.insertLogEntry(CLS_TASK_LIST.LogResetList, "Restablecer lista: " + TaskListDesc, 0, "", 0, 0)
            Catch ex As Exception
                MessageBox.Show("Error en CLS_TASK_LIST.resetList: " + ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Saves the object as a new list: one header row, then one detail row per menu item, all
        ''' sent as a single batch.
        ''' </summary>
        Public Function insertTaskList() As Integer
            Try
                ' @@identity right after the header insert gives the new TASKLIST_ID, which every
                ' detail insert below uses through @id01; TaskListId_ is not set to it.
                Dim cmd As String = "declare @id01 as int;" _
                        & "INSERT INTO dbTASKLIST_HDR (TASKLIST_NAME,CREATE_USER) values ('" + SqlText(Me.TaskListDesc) + "','" + SqlText(PROCNASA.GLOBAL.gUsuario.Iniciales) + "');" _
                        & "set @id01=@@identity;"

                ' ItemPreProc_ must have at least as many slots as MenuItems_; an exception,
                ' including Nothing arrays, is caught and returns -1.
                For i As Integer = 1 To MenuItems_.Length()
                    ' ITEM_ORDER is the 1-based position, so a list of three items gets orders 1,
                    ' 2 and 3; the description comes from each item's LongDescription, not
                    ' ItemDesc_.
                    cmd += "insert into dbTASKLIST_DET (TASKLIST_ID,ITEM_ID,ITEM_DESC,ITEM_ORDER,PRE_PROC) values (@id01," _
                            & CStr(Me.MenuItems_(i - 1).ItemConfiguration.MenuId) + ",'" + SqlText(Me.MenuItems_(i - 1).ItemConfiguration.LongDescription) + "'," + i.ToString + ",'" + SqlText(Me.ItemPreProc_(i - 1)) + "');"
                Next

                ' Returns ExecuteNonQuery's 0 when done, not the new list id, or -1
                ' on error.
                insertTaskList = SqlHelper.ExecuteNonQuery(cmd, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Error en CLS_TASK_LIST.insertTaskList: " + ex.Message + vbCrLf + ex.StackTrace)
                insertTaskList = -1
            End Try
        End Function

        ''' <summary>
        ''' Rewrites an existing list: renames the header, sets its current step to 0, deletes all
        ''' its detail rows and inserts the current items again.
        ''' </summary>
        Public Function updateTaskList() As Integer
            Try
                Dim cmd As String = "update dbTASKLIST_HDR set TASKLIST_NAME='" + SqlText(Me.TaskListDesc) + "',current_step=0 where TASKLIST_ID=" + Me.TaskListId.ToString + ";" _
                    & "delete dbTASKLIST_DET where TASKLIST_ID=" + Me.TaskListId.ToString + ";"

                ' The new rows are given only id, description, order and PRE_PROC, so earlier
                ' RUN_STATUS and LAST_RUN values do not carry over, and orders are renumbered 1 to
                ' n.
                For i As Integer = 1 To MenuItems_.Length()
                    cmd += "insert into dbTASKLIST_DET (TASKLIST_ID,ITEM_ID,ITEM_DESC,ITEM_ORDER, PRE_PROC) values (" _
                            & Me.TaskListId.ToString + "," + CStr(Me.MenuItems_(i - 1).ItemConfiguration.MenuId) + ",'" + SqlText(Me.MenuItems_(i - 1).ItemConfiguration.LongDescription) + "'," + i.ToString + ",'" + SqlText(Me.ItemPreProc_(i - 1)) + "');"
                Next

                ' Returns what SqlHelper.ExecuteNonQuery returns for the batch, or -1 on error.
                updateTaskList = SqlHelper.ExecuteNonQuery(cmd, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Error en CLS_TASK_LIST.updateTaskList: " + ex.Message + vbCrLf + ex.StackTrace)
                updateTaskList = -1
            End Try
        End Function

        ''' <summary>
        ''' Writes one log row tagged with this list's id and name, the current user's initials and
        ''' the server time from getdate().
        ''' </summary>
        Public Function insertLogEntry(ByVal eventType As Integer, ByVal eventDesc As String, ByVal ItemId As Integer, ByVal ItemDesc As String, ByVal ItemOrder As Integer, ByVal eventResult As Integer) As Integer
            Try
                ' Numbers are joined with & as plain text and every text value goes through
                ' SqlText, so a quote in a description does not end the string.
                insertLogEntry = SqlHelper.ExecuteNonQuery("insert into dbTASKLIST_LOG (TASKLIST_ID,TASKLIST_NAME,ITEM_ID,ITEM_DESC,ITEM_ORDER, EVENT_TYPE,EVENT_DATE,EVENT_USER,EVENT_DESC,event_result) values (" _
                            & Me.TaskListId_ & ",'" + SqlText(Me.TaskListDesc_) + "'," & ItemId & ",'" & SqlText(ItemDesc) & "'," & ItemOrder & "," & eventType & ",getdate(),'" & SqlText(PROCNASA.GLOBAL.gUsuario.Iniciales) & "','" & SqlText(eventDesc) & "'," & eventResult & ");", CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Error en funcion insertLogEntry: " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                insertLogEntry = -1
            End Try
        End Function

        ''' <summary>
        ''' Returns this list's log rows, newest first, or Nothing after an error.
        ''' </summary>
        Public Function getLogMain() As DataTable
            Try
                Return SqlHelper.ExecuteDatatable("select * from dbTASKLIST_LOG where TASKLIST_id=" + TaskListId_.ToString + " order by event_date desc;", CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Error en funcion getLogMain: " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                getLogMain = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Stores new PRE_PROC text for one step matched by item id and order; ItemPreProc_ in
        ''' memory is not updated.
        ''' </summary>
        Public Function savePrevProc(s As String, itemId As Integer, itemOrder As Integer) As Integer
            Try
                savePrevProc = SqlHelper.ExecuteNonQuery("update dbTASKLIST_DET set PRE_PROC='" + SqlText(s) + "' where TASKLIST_ID=" + TaskListId_.ToString + " and ITEM_ID=" + itemId.ToString + " and ITEM_ORDER=" + itemOrder.ToString + ";", CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Error en funcion savePrevProc: " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                savePrevProc = -1
            End Try
        End Function

        'metodos generales TASKLIST
        Public Shared Function getAllTaskLists() As DataTable
            Try
                ' Reads every list header, sorted by name; Nothing after an error.
                getAllTaskLists = SqlHelper.ExecuteDatatable("select * from dbTASKLIST_HDR order by TASKLIST_NAME;", CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Error en funcion CLS_TASK_LIST.getAllTaskList")
                getAllTaskLists = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads the dbSESS_VARS_CAT rows for one module and variable mode, sorted by variable
        ''' name.
        ''' </summary>
        Public Shared Function getModuleVars(ByVal moduleName As String, ByVal varMode As String) As DataTable
            Try
                Dim dt = SqlHelper.ExecuteDatatable("select * from dbSESS_VARS_CAT where module_name='" + SqlText(moduleName) + "' and var_mode='" + SqlText(varMode) + "' order by var_name", CONFIG.CONN_STRING_SIST)
                ' If SqlHelper returns Nothing, this line throws, so the catch shows the message
                ' and the function returns Nothing.
                dt.TableName = "ModuleVars"
                getModuleVars = dt
            Catch ex As Exception
                MessageBox.Show("Error en funcion CLS_TASK_LIST.getModuleVars")
                getModuleVars = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Gathers the dbSESS_VARS_CAT rows for several modules into one table, in the order the
        ''' modules were given.
        ''' </summary>
        Public Shared Function getPriorModuleVars(ByVal moduleNames() As String, ByVal varMode As String) As DataTable
            Dim dt As DataTable
            ' Stays Nothing when moduleNames is empty, since the loop never runs.
            Dim dt_aux As DataTable = Nothing
            Try
                For i = 1 To moduleNames.Length()
                    ' Each row is tagged with index1, the module's 1-based position; for {"A",
                    ' "B"} the rows of A get 1 and those of B get 2.
                    dt = SqlHelper.ExecuteDatatable("select " + i.ToString + " as index1,* from dbSESS_VARS_CAT where module_name='" + SqlText(moduleNames(i - 1)) + "' and var_mode = '" + SqlText(varMode) + "' order by var_name", CONFIG.CONN_STRING_SIST)
                    ' The first query's schema, including index1, is cloned as the empty target
                    ' table that rows from every module are copied into.
                    If i = 1 Then dt_aux = dt.Clone
                    For j = 1 To dt.Rows.Count
                        ' ImportRow copies the row into the target, so the per-module tables are
                        ' not changed.
                        dt_aux.ImportRow(dt.Rows(j - 1))
                    Next
                Next
                getPriorModuleVars = dt_aux
            Catch ex As Exception
                MessageBox.Show("Error en funcion CLS_TASK_LIST.getPriorModuleVars")
                getPriorModuleVars = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads every session variable, sorted by module then variable name, naming the table
        ''' "AllModuleVars".
        ''' </summary>
        Public Shared Function getAllModuleVars() As DataTable
            Try
                Dim dt = SqlHelper.ExecuteDatatable("select * from dbSESS_VARS_CAT order by module_name,var_name", CONFIG.CONN_STRING_SIST)
                dt.TableName = "AllModuleVars"
                getAllModuleVars = dt
            Catch ex As Exception
                MessageBox.Show("Error en funcion CLS_TASK_LIST.getAllModuleVars")
                getAllModuleVars = Nothing
            End Try
        End Function

    End Class

End Namespace
