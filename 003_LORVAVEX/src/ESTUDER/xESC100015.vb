Namespace ESTUDER
    ''' <summary>
    ''' F2: the menu permissions, a check box per menu item, of one user (dbPERMITMENU through
    ''' CLS_ESTUDER) or, as the eBOOK menu opens it, of one position (dbPERMITPUESTO) or one group
    ''' (dbPERMITGRUPO): the Permiso, Permiso2 and Permiso3 the main window's menu is granted by.
    ''' </summary>
    Public Class xESC100015
        Public Enum PermitionMode
            Usuario
            Puesto
            Grupo
        End Enum

        Private bEnableEvents As Boolean = True
        Private ReadOnly m_PermitionBAL As New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MenuPermitions

        ''' <summary>Whose permissions are edited.</summary>
        Public Property Mode As PermitionMode = PermitionMode.Usuario

        Private Sub xESC100015_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                bEnableEvents = False
                Text = $"Permisos del menú ({Mode})"
                lblSujeto.Text = $"{Mode}:"
                Dim users As DataTable = PROCNASA.Classes.CLS_USUARIO.GetAllUsuario_()
                If Mode = PermitionMode.Usuario Then
                    cboSujeto.DisplayMember = "LOGINPW"
                    cboSujeto.ValueMember = "INICPW"
                    cboSujeto.DataSource = users
                Else
                    ' Positions and groups have no table of their own: they are the codes the users have.
                    Dim column As String = If(Mode = PermitionMode.Puesto, "PUESTOPW", "GRUPOPW")
                    Dim codes As New List(Of Integer)
                    For Each r As DataRow In users.Rows
                        If Not IsDBNull(r(column)) AndAlso Not codes.Contains(CInt(r(column))) Then codes.Add(CInt(r(column)))
                    Next
                    codes.Sort()
                    cboSujeto.DataSource = codes
                End If
                xESC100013.FillMenuTree(MenuTreeView, CLS_ITEMS.GetMenu())
                ShowPermitions()
            Catch ex As Exception
                MessageBox.Show($"xESC100015_Load: {ex.Message}")
            Finally
                bEnableEvents = True
            End Try
        End Sub

        ''' <summary>Checks the items the chosen user, position or group is granted.</summary>
        Private Sub ShowPermitions()
            Dim rows As DataTable = Nothing
            If Subject() IsNot Nothing Then
                If Mode = PermitionMode.Usuario Then
                    rows = CLS_ESTUDER.GetPermisosMenuByUsuario(Subject().ToString)
                Else
                    rows = m_PermitionBAL.GetPermitions(Mode = PermitionMode.Grupo, CInt(Subject()))
                End If
            End If
            SetChecks(MenuTreeView.Nodes(0), rows)
            btnGuardar.Enabled = rows IsNot Nothing
            lblEstado.Text = ""
        End Sub

        ''' <summary>The chosen user's initials, or the chosen position or group code; Nothing when none is chosen.</summary>
        Private Function Subject() As Object
            Return If(Mode = PermitionMode.Usuario, cboSujeto.SelectedValue, cboSujeto.SelectedItem)
        End Function

        Private Shared Sub SetChecks(ByVal parent As TreeNode, ByVal rows As DataTable)
            For Each node As TreeNode In parent.Nodes
                node.Checked = rows IsNot Nothing AndAlso rows.Select($"ID_ITEM = {node.Tag} AND PERMISO = True").Length > 0
                SetChecks(node, rows)
            Next
        End Sub

        Private Sub cboSujeto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSujeto.SelectedIndexChanged
            If bEnableEvents Then
                Try
                    ShowPermitions()
                Catch ex As Exception
                    MessageBox.Show($"cboSujeto_SelectedIndexChanged: {ex.Message}")
                End Try
            End If
        End Sub

        ''' <summary>
        ''' A click spreads: a menu's options follow it, and a checked option checks the menus that
        ''' hold it, since the main window shows an option only inside menus it may show. Checks set
        ''' from code (Action Unknown) do not spread.
        ''' </summary>
        Private Sub MenuTreeView_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles MenuTreeView.AfterCheck
            If e.Action = TreeViewAction.Unknown Then Return
            SetChildren(e.Node, e.Node.Checked)
            Dim parent As TreeNode = e.Node.Parent
            While e.Node.Checked AndAlso parent IsNot Nothing
                parent.Checked = True
                parent = parent.Parent
            End While
        End Sub

        Private Shared Sub SetChildren(ByVal parent As TreeNode, ByVal value As Boolean)
            For Each node As TreeNode In parent.Nodes
                node.Checked = value
                SetChildren(node, value)
            Next
        End Sub

        Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
            If Not bEnableEvents OrElse Subject() Is Nothing Then Return
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If Mode = PermitionMode.Usuario Then
                    CLS_ESTUDER.SetPermisosMenu(New PROCNASA.Classes.CLS_USUARIO With {.Iniciales = Subject().ToString}, MenuTreeView)
                Else
                    SavePermitions(MenuTreeView.Nodes(0), CInt(Subject()))
                End If
                lblEstado.Text = "Permisos guardados."
            Catch ex As Exception
                MessageBox.Show($"btnGuardar_Click: {ex.Message}")
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub SavePermitions(ByVal parent As TreeNode, ByVal code As Integer)
            For Each node As TreeNode In parent.Nodes
                m_PermitionBAL.SetPermition(Mode = PermitionMode.Grupo, code, CInt(node.Tag), node.Checked)
                SavePermitions(node, code)
            Next
        End Sub
    End Class
End Namespace
