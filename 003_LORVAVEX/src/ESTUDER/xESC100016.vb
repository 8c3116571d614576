Namespace ESTUDER
    ''' <summary>
    ''' Ctrl+R: the ribbon of the main window (dbRIBBONCONF): pages, their groups, and the groups'
    ''' buttons, each showing one menu option. The tree's levels are 1 page, 2 group, 3 button.
    ''' </summary>
    Public Class xESC100016
        ''' <summary>
        ''' While False, the handlers ignore the selection and control changes that LoadTree and
        ''' ShowRow make themselves. It also blocks a second save from starting before the first one
        ''' ends.
        ''' </summary>
        Private bEnableEvents As Boolean = True
        Private ReadOnly m_RibbonBAL As New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
        ''' <summary>
        ''' This holds the whole ribbon table, which AddChildren and ShowRow both read. It is read
        ''' again by LoadTree after each save or delete, so the tree and the edit fields never show
        ''' an older copy.
        ''' </summary>
        Private m_Ribbon As DataTable
        ''' <summary>The row being edited: 0 for a new one, which goes under m_ParentId at level m_Level.</summary>
        Private m_Id As Integer
        Private m_ParentId As Integer
        ''' <summary>
        ''' This is the tree level of the row being edited. Only level 3, a button, enables the
        ''' option box and saves a MenuOptionId.
        ''' </summary>
        Private m_Level As Integer

        Private Sub xESC100016_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                ' A button shows an option that runs something, not a submenu.
                cboOpcion.DisplayMember = "OPCION00"
                cboOpcion.ValueMember = "ID"
                ' Options are listed in CLAVES00 order, the same order the menu uses.
                cboOpcion.DataSource = New DataView(CLS_ITEMS.GetMenu(), "ACTIVA00 = True", "CLAVES00", DataViewRowState.CurrentRows)
                LoadTree(0)
            Catch ex As Exception
                MessageBox.Show($"xESC100016_Load: {ex.Message}")
            Finally
                bEnableEvents = True
            End Try
        End Sub

        ''' <summary>Reads the ribbon again, selects row selectId (or the root) and shows it.</summary>
        Private Sub LoadTree(ByVal selectId As Integer)
            ' Rebuilding the nodes and setting SelectedNode would raise AfterSelect. That handler
            ' is muted here, and ShowRow is called once, explicitly, at the end.
            bEnableEvents = False
            m_Ribbon = m_RibbonBAL.GetSimpleTable()
            RibbonTreeView.BeginUpdate()
            RibbonTreeView.Nodes.Clear()
            Dim root As TreeNode = RibbonTreeView.Nodes.Add("Ribbon")
            ' Pages have ParentId 0, so a root tagged 0 lets AddChildren find them with the same
            ' ParentId filter it uses at every level.
            root.Tag = 0
            AddChildren(root)
            RibbonTreeView.ExpandAll()
            RibbonTreeView.EndUpdate()
            ' When selectId is not found, for example 0 after a page is deleted, the root is
            ' selected instead.
            RibbonTreeView.SelectedNode = If(xESC100013.FindNode(root, selectId), root)
            bEnableEvents = True
            ShowRow(RibbonTreeView.SelectedNode)
        End Sub

        Private Sub AddChildren(ByVal parent As TreeNode)
            For Each row As DataRow In m_Ribbon.Select($"ParentId = {parent.Tag}", "Order")
                Dim node As TreeNode = parent.Nodes.Add(row("Description").ToString.Trim)
                node.Tag = CInt(row("Id"))
                ' The root is level 0, so recursion stops at buttons (level 3), and a row nested
                ' any deeper is never shown.
                If node.Level < 3 Then AddChildren(node)
            Next
        End Sub

        Private Sub ShowRow(ByVal node As TreeNode)
            bEnableEvents = False
            m_Id = CInt(node.Tag)
            m_Level = node.Level
            Dim row As DataRow = m_Ribbon.Select($"Id = {m_Id}").FirstOrDefault
            ' For the root, or for an Id that is not found, there is no row, so the parent,
            ' description and order fall back to 0 and empty.
            m_ParentId = If(row Is Nothing, 0, CInt(row("ParentId")))
            txtDescripcion.Text = If(row Is Nothing, "", row("Description").ToString.Trim)
            ' Setting a NumericUpDown's Value outside its range throws, so Order is clamped first.
            ' With Maximum 100, an Order of 150 shows as 100, and that is the value a save then
            ' writes.
            nudOrden.Value = If(row Is Nothing, 0, Math.Max(0, Math.Min(CInt(row("Order")), CInt(nudOrden.Maximum))))
            ' The box is cleared first so that pages and groups show no option left over from the
            ' last button.
            cboOpcion.SelectedIndex = -1
            If row IsNot Nothing AndAlso m_Level = 3 Then cboOpcion.SelectedValue = CInt(row("MenuOptionId"))
            lblEstado.Text = ""
            ' The root has Tag 0, so selecting it leaves every edit field disabled.
            EnableEdit(m_Id > 0)
            bEnableEvents = True
        End Sub

        Private Sub EnableEdit(ByVal editing As Boolean)
            ' The level comes from the selected node, not from m_Level. After NewRow, m_Level is
            ' the new row's level, but the New group and New button buttons must still follow the
            ' node the user has selected.
            Dim level As Integer = If(RibbonTreeView.SelectedNode Is Nothing, 0, RibbonTreeView.SelectedNode.Level)
            txtDescripcion.Enabled = editing
            nudOrden.Enabled = editing
            btnGuardar.Enabled = editing
            cboOpcion.Enabled = editing AndAlso m_Level = 3
            ' A new row not yet saved has m_Id 0, so it cannot be deleted.
            btnEliminar.Enabled = editing AndAlso m_Id > 0
            btnNuevoGrupo.Enabled = level >= 1
            btnNuevoBoton.Enabled = level >= 2
        End Sub

        Private Sub RibbonTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles RibbonTreeView.AfterSelect
            If bEnableEvents AndAlso e.Node IsNot Nothing Then ShowRow(e.Node)
        End Sub

        Private Sub btnNuevaPagina_Click(sender As Object, e As EventArgs) Handles btnNuevaPagina.Click
            NewRow(1)
        End Sub

        Private Sub btnNuevoGrupo_Click(sender As Object, e As EventArgs) Handles btnNuevoGrupo.Click
            NewRow(2)
        End Sub

        Private Sub btnNuevoBoton_Click(sender As Object, e As EventArgs) Handles btnNuevoBoton.Click
            NewRow(3)
        End Sub

        ''' <summary>A new page goes at the top, a group into the selected page, a button into the selected group.</summary>
        Private Sub NewRow(ByVal level As Integer)
            Dim parent As TreeNode = RibbonTreeView.SelectedNode
            ' This walks up until the node sits one level above the new row. With a button
            ' selected and level 2, it goes 3 to 2 to 1 and stops at the page that becomes the
            ' parent. It relies on LoadTree always leaving a node selected.
            While parent.Level >= level
                parent = parent.Parent
            End While
            ' When the selection is above the parent that is needed, for example the root for a
            ' new group, nothing happens.
            If parent.Level <> level - 1 Then Return
            m_Id = 0
            m_ParentId = CInt(parent.Tag)
            m_Level = level
            txtDescripcion.Clear()
            ' The proposed order places the row after its siblings: a page holding 3 groups
            ' proposes 4, capped at Maximum.
            nudOrden.Value = Math.Min(parent.Nodes.Count + 1, CInt(nudOrden.Maximum))
            cboOpcion.SelectedIndex = -1
            EnableEdit(True)
            ' Choose is 1-based, so levels 1, 2 and 3 pick the page, group and button wording.
            lblEstado.Text = $"{Choose(level, "Nueva página", "Nuevo grupo", "Nuevo botón")} en: {parent.Text}"
            txtDescripcion.Focus()
        End Sub

        Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
            If Not bEnableEvents Then Return
            bEnableEvents = False
            Try
                ' Pages and groups are saved with option 0.
                Dim optionId As Integer = 0
                If m_Level = 3 Then
                    If cboOpcion.SelectedValue Is Nothing Then
                        MessageBox.Show("Elija la opción del menú que muestra el botón.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ' Returning inside Try still runs Finally, so the events are turned back
                        ' on.
                        Return
                    End If
                    optionId = CInt(cboOpcion.SelectedValue)
                    ' A button left without a description takes the caption of the option it
                    ' shows.
                    If txtDescripcion.Text.Trim = "" Then txtDescripcion.Text = cboOpcion.Text
                ElseIf txtDescripcion.Text.Trim = "" Then
                    MessageBox.Show("Escriba la descripción.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                If m_Id = 0 Then
                    ' Insert's result becomes m_Id, so LoadTree selects the new row. Update takes
                    ' no parent, so a saved row never moves to another parent.
                    m_Id = m_RibbonBAL.Insert(m_ParentId, CInt(nudOrden.Value), txtDescripcion.Text.Trim, optionId)
                Else
                    m_RibbonBAL.Update(m_Id, CInt(nudOrden.Value), txtDescripcion.Text.Trim, optionId)
                End If
                LoadTree(m_Id)
                ' This is set after LoadTree, because ShowRow clears the label.
                lblEstado.Text = "Guardado."
            Catch ex As Exception
                MessageBox.Show($"btnGuardar_Click: {ex.Message}")
            Finally
                bEnableEvents = True
            End Try
        End Sub

        Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
            ' This stops the delete for the root and for a new row that was never saved.
            If Not bEnableEvents OrElse m_Id <= 0 Then Return
            Try
                If MessageBox.Show($"¿Eliminar «{txtDescripcion.Text.Trim}» con lo que contiene?", Text,
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
                m_RibbonBAL.Delete(m_Id)
                ' Afterwards the deleted row's parent is selected, or the root when a page was
                ' deleted.
                LoadTree(m_ParentId)
            Catch ex As Exception
                MessageBox.Show($"btnEliminar_Click: {ex.Message}")
            End Try
        End Sub
    End Class
End Namespace
