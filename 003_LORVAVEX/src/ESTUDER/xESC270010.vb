Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace ESTUDER
    ''' <summary>
    ''' Task lists configuration (eBOOK administration menu, entry ABG): a list's name, its steps (options of the
    ''' menu, in the order they run, picked from the menu drawn with CLS_MENU_ITEM) and each step's pre-process
    ''' text, which gives the session variables of its option ("MODULO.VARIABLE=valor" a line; the catalogue
    ''' dbSESS_VARS_CAT lists those the option's action type reads, mode I). A task list runs as a LISTA option.
    ''' </summary>
    Public Class xESC270010
        ''' <summary>
        ''' While False, the change handlers ignore edits that the code itself makes to the lists
        ''' and text boxes. Without it, loading a list would mark it as changed and would record its
        ''' pre-process text as edited.
        ''' </summary>
        Private bEnableEvents As Boolean = True
        ''' <summary>
        ''' TaskListId 0 marks a list that was never saved, so the save inserts it instead of
        ''' updating it.
        ''' </summary>
        Private m_List As New CLS_TASK_LIST
        ''' <summary>
        ''' m_Steps and m_PreProc are parallel lists: index i of each is step i. Every add, remove
        ''' and swap changes both lists together, and ShowStep reads m_PreProc by the step list's
        ''' index.
        ''' </summary>
        Private ReadOnly m_Steps As New List(Of CLS_MENU_ITEM)
        Private ReadOnly m_PreProc As New List(Of String)
        ''' <summary>Name or steps changed: the list is rewritten (updateTaskList), which makes it pending again.</summary>
        Private m_StepsChanged As Boolean
        ''' <summary>Steps whose pre-process text alone changed: saved one by one (savePrevProc), keeping the run.</summary>
        Private ReadOnly m_PreProcChanged As New HashSet(Of Integer)
        ''' <summary>
        ''' This is the TIPO02 of the selected step's option. It prefixes the variables added by
        ''' double-click, and it is empty when the step has none, which hides the variable list.
        ''' </summary>
        Private m_StepModule As String = ""

        Private Sub xESC270010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                Cursor = Cursors.WaitCursor
                ' Only options that have a row in the current user's option table can be picked;
                ' AddOptions skips the rest.
                Dim files As DataTable = (New CLS_MENU_FILE).GetOptionTableForUser(PROCNASA.GLOBAL.gUsuario)
                ' The whole menu, starting at parent 0, is built into the picker once, when the
                ' form loads.
                AddOptions(mnuOpciones, CLS_ITEMS.GetMenu(), files, 0)
                LoadLists(0)
                NewList()
            Catch ex As Exception
                MessageBox.Show($"xESC270010_Load: {ex.Message}")
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>The options under parentId: sub-menus (ACTIVA00 = 0) hold their options, an option needs its option file.</summary>
        Private Sub AddOptions(ByVal parent As Menu, ByVal menu As DataTable, ByVal files As DataTable, ByVal parentId As Integer)
            ' The children of parentId are read in CLAVES00 order, which is the order the menu
            ' shows them in.
            For Each row As DataRow In menu.Select($"IDPADRE00 = {parentId}", "CLAVES00")
                Dim id As Integer = CInt(row("ID"))
                Dim caption As String = row("OPCION00").ToString.Trim
                Dim item As New CLS_MENU_ITEM(caption)
                If Not CBool(row("ACTIVA00")) Then
                    AddOptions(item, menu, files, id)
                    ' A sub-menu left with no usable option after recursion is dropped, so the
                    ' picker never shows an empty branch.
                    If item.MenuItems.Count = 0 Then Continue For
                Else
                    ' The first option-file row by ID supplies the icon; when there is no row at
                    ' all, the option is left out.
                    Dim optionFile() As DataRow = files.Select($"IDPADRE01 = {id}", "ID")
                    If optionFile.Length = 0 Then Continue For
                    item.ItemConfiguration.MenuId = id
                    item.ItemConfiguration.ShortDescription = caption
                    item.ItemConfiguration.LongDescription = caption
                    item.Icon = OptionIcon(optionFile(0)("ICONO01"))
                    ' Only options get the click handler; sub-menus just open.
                    AddHandler item.Click, AddressOf OptionMenuItem_Click
                End If
                parent.MenuItems.Add(item)
            Next
        End Sub

        Private Shared Function OptionIcon(ByVal value As Object) As Icon
            If IsDBNull(value) Then Return Nothing
            Try
                ' The stored bytes are decoded to a bitmap, scaled to 16 by 16 and turned into an
                ' icon. A value that is not a byte array, or not an image, falls to the Catch and
                ' the option gets no icon.
                Using stream As New IO.MemoryStream(CType(value, Byte())), image As New Bitmap(stream), small As New Bitmap(image, 16, 16)
                    Return Icon.FromHandle(small.GetHicon())
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        Private Sub LoadLists(ByVal selectedId As Integer)
            bEnableEvents = False
            Try
                Dim lists As DataTable = CLS_TASK_LIST.getAllTaskLists()
                lstListas.DataSource = lists
                lstListas.DisplayMember = "TASKLIST_NAME"
                lstListas.ValueMember = "TASKLIST_ID"
                ' Binding and selecting happen with the events muted, so lstListas does not call
                ' EditList here; with 0, no list is left selected.
                If selectedId > 0 Then lstListas.SelectedValue = selectedId Else lstListas.SelectedIndex = -1
            Finally
                bEnableEvents = True
            End Try
        End Sub

        Private Sub NewList()
            m_List = New CLS_TASK_LIST
            ShowList("", New List(Of CLS_MENU_ITEM), New List(Of String))
        End Sub

        Private Sub EditList(ByVal id As Integer, ByVal name As String)
            ' The constructor loads the list from its id. A negative NbrItems means it could not
            ' be read, and the form then keeps showing what it showed before.
            m_List = New CLS_TASK_LIST(id.ToString)
            If m_List.NbrItems < 0 Then Return
            ' A list whose steps are all gone loads without its id and name.
            m_List.TaskListId = id
            Dim steps As New List(Of CLS_MENU_ITEM)
            For i As Integer = 0 To m_List.NbrItems - 1
                Dim stepItem As CLS_MENU_ITEM = m_List.MenuItems(i)
                ' Each step's caption and descriptions come from the list's own ItemDesc, not from
                ' the menu.
                stepItem.Text = m_List.ItemDesc(i)
                stepItem.ItemConfiguration.ShortDescription = m_List.ItemDesc(i)
                stepItem.ItemConfiguration.LongDescription = m_List.ItemDesc(i)
                steps.Add(stepItem)
            Next
            ' ItemPreProc is read only when the list has steps; an empty list gets an empty text
            ' list.
            ShowList(name, steps, If(m_List.NbrItems > 0, m_List.ItemPreProc.ToList, New List(Of String)))
        End Sub

        Private Sub ShowList(ByVal name As String, ByVal steps As List(Of CLS_MENU_ITEM), ByVal preProc As List(Of String))
            bEnableEvents = False
            Try
                txtNombre.Text = name
                m_Steps.Clear()
                m_Steps.AddRange(steps)
                m_PreProc.Clear()
                m_PreProc.AddRange(preProc)
                m_StepsChanged = False
                ' A freshly shown list counts as unchanged. Saving it with nothing edited
                ' therefore runs the per-step loop over an empty set and saves nothing.
                m_PreProcChanged.Clear()
            Finally
                bEnableEvents = True
            End Try
            ' The first step is selected, or none when the list is empty.
            ShowSteps(If(steps.Count > 0, 0, -1))
        End Sub

        Private Sub ShowSteps(ByVal selected As Integer)
            bEnableEvents = False
            Try
                lstPasos.Items.Clear()
                For i As Integer = 0 To m_Steps.Count - 1
                    ' Captions are numbered from 1 and rebuilt on every change, so reordering
                    ' renumbers them.
                    lstPasos.Items.Add($"{i + 1}. {m_Steps(i).Text}")
                Next
                ' Setting the index would fire lstPasos' handler, which is muted; ShowStep is
                ' called explicitly afterwards.
                lstPasos.SelectedIndex = selected
            Finally
                bEnableEvents = True
            End Try
            ShowStep()
        End Sub

        ''' <summary>The selected step's pre-process text and the session variables its option's action type reads.</summary>
        Private Sub ShowStep()
            bEnableEvents = False
            Try
                Dim index As Integer = lstPasos.SelectedIndex
                txtPreProc.Text = If(index < 0, "", m_PreProc(index))
                txtPreProc.Enabled = index >= 0
                m_StepModule = ""
                If index >= 0 Then
                    ' The first option row of the step's menu id gives the module, TIPO02, whose
                    ' variables are listed.
                    Dim options As DataTable = CLS_ITEMS.GetItemOptions_(m_Steps(index).ItemConfiguration.MenuId, False)
                    If options IsNot Nothing AndAlso options.Rows.Count > 0 Then m_StepModule = options.Rows(0)("TIPO02").ToString.Trim
                End If
                lstVariables.DataSource = If(m_StepModule = "", Nothing, CLS_TASK_LIST.getModuleVars(m_StepModule, "I"))
                lstVariables.DisplayMember = "VAR_NAME"
            Finally
                bEnableEvents = True
            End Try
        End Sub

        Private Sub lstListas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstListas.SelectedIndexChanged
            ' A cleared selection (-1) and the binding done in LoadLists are both ignored.
            If bEnableEvents AndAlso lstListas.SelectedIndex >= 0 Then
                Try
                    Dim row As DataRowView = CType(lstListas.SelectedItem, DataRowView)
                    EditList(CInt(row("TASKLIST_ID")), row("TASKLIST_NAME").ToString.Trim)
                    lblEstado.Text = ""
                Catch ex As Exception
                    MessageBox.Show($"lstListas_SelectedIndexChanged: {ex.Message}")
                End Try
            End If
        End Sub

        Private Sub btnNueva_Click(sender As Object, e As EventArgs) Handles btnNueva.Click
            LoadLists(0)
            NewList()
            lblEstado.Text = ""
        End Sub

        Private Sub btnAgregar_Click(sender As Object, e As EventArgs) Handles btnAgregar.Click
            ' The picker opens just below the button.
            mnuOpciones.Show(btnAgregar, New Point(0, btnAgregar.Height))
        End Sub

        ''' <summary>A picked option becomes the last step.</summary>
        Private Sub OptionMenuItem_Click(sender As Object, e As EventArgs)
            Dim picked As CLS_MENU_ITEM = CType(sender, CLS_MENU_ITEM)
            ' The step is a copy, with its own configuration, rather than the picker's menu item.
            ' Picking the same option twice therefore gives two separate steps.
            Dim stepItem As New CLS_MENU_ITEM(picked.Text) With {.Icon = picked.Icon}
            stepItem.ItemConfiguration = New CLS_MenuOptionInfo With {
                .MenuId = picked.ItemConfiguration.MenuId,
                .ShortDescription = picked.ItemConfiguration.ShortDescription,
                .LongDescription = picked.ItemConfiguration.LongDescription}
            m_Steps.Add(stepItem)
            ' A new step starts with an empty pre-process text, which keeps both lists the same
            ' length.
            m_PreProc.Add("")
            m_StepsChanged = True
            ShowSteps(m_Steps.Count - 1)
        End Sub

        Private Sub btnQuitar_Click(sender As Object, e As EventArgs) Handles btnQuitar.Click
            Dim index As Integer = lstPasos.SelectedIndex
            If index < 0 Then Return
            m_Steps.RemoveAt(index)
            m_PreProc.RemoveAt(index)
            m_StepsChanged = True
            ' The step now at the same position is selected, or the new last one. Removing index 2
            ' of 3 steps selects index 1, and removing the only step gives -1, with nothing
            ' selected.
            ShowSteps(Math.Min(index, m_Steps.Count - 1))
        End Sub

        Private Sub btnSubir_Click(sender As Object, e As EventArgs) Handles btnSubir.Click
            MoveStep(lstPasos.SelectedIndex, -1)
        End Sub

        Private Sub btnBajar_Click(sender As Object, e As EventArgs) Handles btnBajar.Click
            MoveStep(lstPasos.SelectedIndex, 1)
        End Sub

        Private Sub MoveStep(ByVal index As Integer, ByVal offset As Integer)
            Dim other As Integer = index + offset
            ' A move past either end does nothing; for example, moving the first step up gives
            ' other -1.
            If index < 0 OrElse other < 0 OrElse other >= m_Steps.Count Then Return
            Dim stepItem As CLS_MENU_ITEM = m_Steps(index)
            m_Steps(index) = m_Steps(other)
            m_Steps(other) = stepItem
            Dim text As String = m_PreProc(index)
            m_PreProc(index) = m_PreProc(other)
            m_PreProc(other) = text
            ' The step's pre-process text moves with it, and any reorder forces the full rewrite.
            m_StepsChanged = True
            ShowSteps(other)
        End Sub

        Private Sub lstPasos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPasos.SelectedIndexChanged
            If bEnableEvents Then ShowStep()
        End Sub

        Private Sub txtNombre_TextChanged(sender As Object, e As EventArgs) Handles txtNombre.TextChanged
            ' Renaming a list also forces the full rewrite.
            If bEnableEvents Then m_StepsChanged = True
        End Sub

        Private Sub txtPreProc_TextChanged(sender As Object, e As EventArgs) Handles txtPreProc.TextChanged
            If bEnableEvents AndAlso lstPasos.SelectedIndex >= 0 Then
                m_PreProc(lstPasos.SelectedIndex) = txtPreProc.Text
                ' This records the step's index at the time of the edit. Once steps are added,
                ' removed or moved, m_StepsChanged is set, and the save takes the rewrite branch
                ' without reading these indices.
                m_PreProcChanged.Add(lstPasos.SelectedIndex)
            End If
        End Sub

        ''' <summary>Adds "MODULO.VARIABLE=" as a new line of the pre-process text.</summary>
        Private Sub lstVariables_DoubleClick(sender As Object, e As EventArgs) Handles lstVariables.DoubleClick
            If lstVariables.SelectedIndex < 0 OrElse Not txtPreProc.Enabled Then Return
            Dim name As String = CType(lstVariables.SelectedItem, DataRowView)("VAR_NAME").ToString.Trim
            ' A line break is added first unless the text is empty or already ends in a line feed:
            ' "A.X=1" becomes "A.X=1", a line break, then "MOD.NAME=". Setting Text fires
            ' TextChanged, so the step is recorded as edited.
            txtPreProc.Text = If(txtPreProc.Text = "" OrElse txtPreProc.Text.EndsWith(vbLf), txtPreProc.Text, txtPreProc.Text & vbCrLf) & $"{m_StepModule}.{name}="
        End Sub

        Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    Dim name As String = txtNombre.Text.Trim
                    If name = "" Then
                        lblEstado.Text = "Escriba el nombre de la lista."
                        ' Returning inside Try still runs Finally, which resets the events and the
                        ' cursor.
                        Return
                    End If
                    If m_Steps.Count = 0 Then
                        lblEstado.Text = "Agregue al menos un paso."
                        Return
                    End If
                    m_List.TaskListDesc = name
                    m_List.MenuItems = m_Steps.ToArray
                    ' The lists are copied into arrays, so later edits in the form do not reach
                    ' m_List until the next save.
                    m_List.ItemPreProc = m_PreProc.ToArray

                    Dim result As Integer = 0
                    Dim id As Integer = m_List.TaskListId
                    If id = 0 Then
                        ' All three branches report failure as a negative result, which is checked
                        ' after them.
                        result = m_List.insertTaskList()
                        ' insertTaskList does not give the new id: it is the newest list of that name.
                        If result >= 0 Then id = CLS_TASK_LIST.getAllTaskLists().Select($"TASKLIST_NAME = '{name.Replace("'", "''")}'").Max(Function(r) CInt(r("TASKLIST_ID")))
                    ElseIf m_StepsChanged Then
                        ' The whole list is rewritten, with its name, steps and every pre-process
                        ' text.
                        result = m_List.updateTaskList()
                    Else
                        For Each index As Integer In m_PreProcChanged
                            ' Positions are sent 1-based, so the first step is saved as position
                            ' 1, with its option's MenuId.
                            result = m_List.savePrevProc(m_PreProc(index), m_Steps(index).ItemConfiguration.MenuId, index + 1)
                            ' The loop stops at the first failure; the steps saved before it stay
                            ' saved.
                            If result < 0 Then Exit For
                        Next
                    End If
                    If result < 0 Then
                        lblEstado.Text = "No fue posible guardar la lista."
                        Return
                    End If
                    ' The selected step is remembered because EditList reloads the list and
                    ' selects the first step.
                    Dim selected As Integer = lstPasos.SelectedIndex
                    ' The saved list is selected while its handler is muted, so EditList is called
                    ' explicitly next, which also resets the change tracking.
                    LoadLists(id)
                    EditList(id, name)
                    ShowSteps(selected)
                    lblEstado.Text = "Lista guardada."
                Catch ex As Exception
                    MessageBox.Show($"btnGuardar_Click: {ex.Message}")
                Finally
                    ' The events and the cursor are restored even when validation returned early
                    ' or the save failed.
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub

        Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
            Close()
        End Sub
    End Class
End Namespace
