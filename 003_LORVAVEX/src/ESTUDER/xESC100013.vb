Namespace ESTUDER
    ''' <summary>
    ''' F12: the menu configuration. The tree shows the items of dbNIVMEN00 under their parents; the
    ''' selected item is edited with its option file (dbDBFILE01): the action type (dbDBEXEC02), the
    ''' file or object (ARCHIVO01: a path, an address, or the description of what the type's F4 help
    ''' found) and the parameters (PARAM01: typed, or the key the F4 help found). WORD, EXCEL and
    ''' ARCHIVO options also keep the file itself (FILE01), which saveFile writes out when they run.
    ''' </summary>
    Public Class xESC100013
        Private bEnableEvents As Boolean = True
        Private m_Menu As DataTable
        ''' <summary>The item being edited: 0 for a new one, which goes under m_ParentId.</summary>
        Private m_Id As Integer
        Private m_ParentId As Integer
        Private m_Item As DataRow

        ''' <summary>Fills the tree with the items of menu (dbNIVMEN00 rows) under a root node "Menú" (Tag 0); each node's Tag is its item's ID.</summary>
        Friend Shared Function FillMenuTree(ByVal tree As TreeView, ByVal menu As DataTable) As TreeNode
            tree.BeginUpdate()
            tree.Nodes.Clear()
            Dim root As TreeNode = tree.Nodes.Add("Menú")
            root.Tag = 0
            AddChildren(root, menu)
            tree.ExpandAll()
            tree.EndUpdate()
            Return root
        End Function

        Private Shared Sub AddChildren(ByVal parent As TreeNode, ByVal menu As DataTable)
            For Each row As DataRow In menu.Select($"IDPADRE00 = {parent.Tag}", "CLAVES00")
                Dim node As TreeNode = parent.Nodes.Add($"{row("CLAVES00").ToString.Trim}  {row("OPCION00").ToString.Trim}")
                node.Tag = CInt(row("ID"))
                AddChildren(node, menu)
            Next
        End Sub

        ''' <summary>The node of item id under parent (parent itself included), or Nothing.</summary>
        Friend Shared Function FindNode(ByVal parent As TreeNode, ByVal id As Integer) As TreeNode
            If CInt(parent.Tag) = id Then Return parent
            For Each child As TreeNode In parent.Nodes
                Dim found As TreeNode = FindNode(child, id)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Private Sub xESC100013_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                bEnableEvents = False
                cboTipo.DataSource = CLS_ITEMS.GetTiposArchivo_()
                cboTipo.DisplayMember = "TIPO02"
                cboTipo.ValueMember = "ID"
                bEnableEvents = True
                LoadTree(0)
            Catch ex As Exception
                MessageBox.Show($"xESC100013_Load: {ex.Message}")
            Finally
                bEnableEvents = True
            End Try
        End Sub

        ''' <summary>Reads the menu again, selects item selectId (or the root) and shows it.</summary>
        Private Sub LoadTree(ByVal selectId As Integer)
            bEnableEvents = False
            m_Menu = CLS_ITEMS.GetMenu()
            Dim root As TreeNode = FillMenuTree(MenuTreeView, m_Menu)
            MenuTreeView.SelectedNode = If(FindNode(root, selectId), root)
            bEnableEvents = True
            ShowItem(CInt(MenuTreeView.SelectedNode.Tag))
        End Sub

        ''' <summary>Shows item id (0: the menu's top, nothing to edit) with its option file.</summary>
        Private Sub ShowItem(ByVal id As Integer)
            bEnableEvents = False
            m_Id = id
            m_Item = If(id > 0, CLS_ITEMS.GetItemById_(id.ToString), Nothing)
            m_ParentId = If(m_Item Is Nothing, 0, CInt(m_Item("IDPADRE00")))
            Dim files As DataTable = If(m_Item Is Nothing, Nothing, CLS_ITEMS.GetItemOptions_(id, False))
            Dim file As DataRow = If(files IsNot Nothing AndAlso files.Rows.Count > 0, files.Rows(0), Nothing)
            txtClave.Text = Field(m_Item, "CLAVES00")
            txtOpcion.Text = Field(m_Item, "OPCION00")
            txtDescripcion.Text = Field(m_Item, "DESCRI00")
            chkSubmenu.Checked = m_Item IsNot Nothing AndAlso Not CBool(m_Item("ACTIVA00"))
            cboTipo.SelectedIndex = -1
            If file IsNot Nothing Then cboTipo.SelectedValue = CInt(file("TIPO01"))
            txtArchivo.Text = Field(file, "ARCHIVO01")
            txtParametros.Text = Field(file, "PARAM01")
            txtUrl.Text = Field(file, "UrlDocumentation")
            lblEstado.Text = ""
            EnableEdit(m_Item IsNot Nothing)
            bEnableEvents = True
        End Sub

        Private Shared Function Field(ByVal row As DataRow, ByVal column As String) As String
            If row Is Nothing OrElse IsDBNull(row(column)) Then Return ""
            Return row(column).ToString.Trim
        End Function

        Private Sub EnableEdit(ByVal editing As Boolean)
            For Each c As Control In New Control() {txtClave, txtOpcion, txtDescripcion, chkSubmenu, btnGuardar}
                c.Enabled = editing
            Next
            For Each c As Control In New Control() {cboTipo, txtArchivo, btnAyuda, txtParametros, txtUrl}
                c.Enabled = editing AndAlso Not chkSubmenu.Checked
            Next
            btnEliminar.Enabled = editing AndAlso m_Id > 0
            btnPermisoTodos.Enabled = editing AndAlso m_Id > 0
        End Sub

        Private Sub MenuTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles MenuTreeView.AfterSelect
            If bEnableEvents AndAlso e.Node IsNot Nothing Then
                Try
                    ShowItem(CInt(e.Node.Tag))
                Catch ex As Exception
                    MessageBox.Show($"MenuTreeView_AfterSelect: {ex.Message}")
                End Try
            End If
        End Sub

        Private Sub chkSubmenu_CheckedChanged(sender As Object, e As EventArgs) Handles chkSubmenu.CheckedChanged
            If bEnableEvents Then EnableEdit(True)
        End Sub

        Private Sub cboTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTipo.SelectedIndexChanged
            ' What was chosen for another type means nothing to this one.
            If bEnableEvents Then
                txtArchivo.Clear()
                txtParametros.Clear()
            End If
        End Sub

        ''' <summary>A new item goes under the selected submenu (or the menu's top), or beside the selected option.</summary>
        Private Sub btnNuevo_Click(sender As Object, e As EventArgs) Handles btnNuevo.Click
            Try
                Dim selected As Integer = If(MenuTreeView.SelectedNode Is Nothing, 0, CInt(MenuTreeView.SelectedNode.Tag))
                Dim row As DataRow = m_Menu.Select($"ID = {selected}").FirstOrDefault
                Dim parent As Integer = If(row IsNot Nothing AndAlso CBool(row("ACTIVA00")), CInt(row("IDPADRE00")), selected)
                ShowItem(0)
                m_ParentId = parent
                EnableEdit(True)
                Dim parentRow As DataRow = m_Menu.Select($"ID = {parent}").FirstOrDefault
                lblEstado.Text = $"Nueva opción en: {If(parentRow Is Nothing, "Menú", parentRow("OPCION00").ToString.Trim)}"
                txtClave.Focus()
            Catch ex As Exception
                MessageBox.Show($"btnNuevo_Click: {ex.Message}")
            End Try
        End Sub

        Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
            If Not bEnableEvents Then Return
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If txtClave.Text.Trim = "" OrElse txtOpcion.Text.Trim = "" Then
                    MessageBox.Show("La clave y el nombre de la opción son obligatorios.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                If Not chkSubmenu.Checked AndAlso cboTipo.SelectedValue Is Nothing Then
                    MessageBox.Show("Elija el tipo de acción de la opción.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                Dim previous As DataRow = Nothing
                If m_Id > 0 Then
                    Dim files As DataTable = CLS_ITEMS_FILE.GetAllFiles_(m_Id)
                    If files IsNot Nothing AndAlso files.Rows.Count > 0 Then previous = files.Rows(0)
                End If
                Dim file As New CLS_ITEMS_FILE(m_Id) With {.Tipo = CInt(If(cboTipo.SelectedValue, 0)), .Archivo = txtArchivo.Text.Trim,
                    .Parametros = txtParametros.Text.Trim, .UrlDocumentation = txtUrl.Text.Trim, .User = PROCNASA.GLOBAL.gUsuario.Login,
                    .Opcion = txtOpcion.Text.Trim, .Descripcion = txtDescripcion.Text.Trim}
                If Not chkSubmenu.Checked AndAlso Not KeepFile(file, previous) Then Return

                Dim item As New CLS_ITEMS With {.ID = m_Id, .Parent = m_ParentId, .Clave = txtClave.Text.Trim, .Opcion = file.Opcion,
                    .Descripcion = file.Descripcion, .Activo = Not chkSubmenu.Checked,
                    .Acceso = m_Item Is Nothing OrElse CBool(m_Item("ACCESO00")),
                    .Permiso = If(m_Item Is Nothing, 0, CInt(m_Item("PERMIT00"))), .Sistema = If(m_Item Is Nothing, 0, CInt(m_Item("SISTEM00")))}
                If m_Id = 0 Then
                    item.ID = item.Insert()
                    If item.ID <= 0 Then Return
                ElseIf item.Update() <> 0 Then
                    MessageBox.Show("No se pudo guardar la opción.", Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                ' The item keeps one option file: the one saved now (a submenu runs nothing).
                file.Parent = item.ID
                file.Clear()
                If item.Activo Then file.Insert()
                LoadTree(item.ID)
                lblEstado.Text = "Opción guardada."
            Catch ex As Exception
                MessageBox.Show($"btnGuardar_Click: {ex.Message}")
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' WORD, EXCEL and ARCHIVO options store the file: it is read now, or, when it cannot be read
        ''' here, the copy stored before under the same name is kept. The icon stored before is kept.
        ''' False (after telling the user) when there is no file to store.
        ''' </summary>
        Private Function KeepFile(ByVal file As CLS_ITEMS_FILE, ByVal previous As DataRow) As Boolean
            If previous IsNot Nothing AndAlso Not IsDBNull(previous("ICONO01")) Then file.Icono = CType(previous("ICONO01"), Byte())
            Dim tipo As String = cboTipo.Text.Trim
            If tipo <> MOD_ACTION_TYPESx.WORD AndAlso tipo <> MOD_ACTION_TYPESx.EXCEL AndAlso tipo <> MOD_ACTION_TYPESx.FILE Then Return True
            If IO.File.Exists(file.Archivo) Then
                file.ActualFile = IO.File.ReadAllBytes(file.Archivo)
                file.FileLength = file.ActualFile.Length
                file.FileDate = IO.File.GetLastWriteTime(file.Archivo)
            ElseIf previous IsNot Nothing AndAlso Field(previous, "ARCHIVO01") = file.Archivo AndAlso Not IsDBNull(previous("FILE01")) Then
                file.ActualFile = CType(previous("FILE01"), Byte())
                If Not IsDBNull(previous("FILELEN01")) Then file.FileLength = CInt(previous("FILELEN01"))
                If Not IsDBNull(previous("FHAFILE01")) Then file.FileDate = CDate(previous("FHAFILE01"))
            Else
                MessageBox.Show($"No encuentro el archivo: {file.Archivo}. Elíjalo con F4.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Return True
        End Function

        Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
            If Not bEnableEvents OrElse m_Id <= 0 Then Return
            Try
                If MessageBox.Show($"¿Eliminar la opción «{Field(m_Item, "OPCION00")}» con sus subopciones, archivos y permisos?", Text,
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
                Dim item As New CLS_ITEMS
                item.Delete(m_Id)
                LoadTree(m_ParentId)
            Catch ex As Exception
                MessageBox.Show($"btnEliminar_Click: {ex.Message}")
            End Try
        End Sub

        Private Sub btnPermisoTodos_Click(sender As Object, e As EventArgs) Handles btnPermisoTodos.Click
            If Not bEnableEvents OrElse m_Id <= 0 Then Return
            Try
                AgregaOpcionaTodos(m_Id)
                lblEstado.Text = $"Todos los usuarios tienen permiso a «{Field(m_Item, "OPCION00")}» y a los menús que la contienen."
            Catch ex As Exception
                MessageBox.Show($"btnPermisoTodos_Click: {ex.Message}")
            End Try
        End Sub

        Private Sub txtArchivo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtArchivo.KeyDown
            If e.KeyCode = Keys.F4 Then
                e.Handled = True
                ShowHelp()
            End If
        End Sub

        Private Sub btnAyuda_Click(sender As Object, e As EventArgs) Handles btnAyuda.Click
            ShowHelp()
        End Sub

        ''' <summary>The F4 help of the option's type; the key of what it found (its Tag) is the option's object, as CLS_EXEC_MENU_OPTIONS reads it.</summary>
        Private Sub ShowHelp()
            Try
                If cboTipo.SelectedValue Is Nothing Then
                    MessageBox.Show("Elija primero el tipo de acción.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                Dim taskListId As Integer
                txtArchivo.Tag = Nothing
                CLS_MENU_CONF_COMMON.getHelp(txtArchivo, cboTipo.Text.Trim, taskListId, ofdArchivo)
                If txtArchivo.Tag IsNot Nothing AndAlso txtArchivo.Tag.ToString.Trim <> "" Then txtArchivo.Text = txtArchivo.Tag.ToString.Trim
            Catch ex As Exception
                MessageBox.Show($"ShowHelp: {ex.Message}")
            End Try
        End Sub
    End Class
End Namespace
