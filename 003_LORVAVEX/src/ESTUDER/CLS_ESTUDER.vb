' Saves and reads per-user menu permissions in the dbPERMITMENU table. SetPermisosMenu takes the
' first root node of a TreeView and hands it to InsertMenuAccess, which walks that node's
' descendants depth-first and stores one row per node, keyed by the user's initials and the node's
' Tag, with permiso 1 for a checked node and 0 for an unchecked one. GetPermisosMenuByUsuario
' reads every row for a user back into a DataTable. Errors are shown in a message box and never
' reach the caller.
Imports LORVAVEX.PROCNASA.Classes

Namespace ESTUDER
Public Class CLS_ESTUDER

    Public Shared Sub SetPermisosMenu(ByVal Usuario As CLS_USUARIO, ByVal Tree As TreeView)
        Try
            ' Only the descendants of Nodes(0) get rows; the root node itself is not saved, and
            ' any other root nodes are ignored. An empty tree makes Nodes(0) throw, which ends in
            ' the message box.
            InsertMenuAccess(Usuario.Iniciales, Tree.Nodes(0))
        Catch ex As Exception
            MessageBox.Show("CLS_ESTUDER.SetPermisosMenu : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recursive: each call opens its own connection before looping, so while a branch N levels
    ''' deep is being saved, N connections are open at once.
    ''' </summary>
    Private Shared Sub InsertMenuAccess(ByVal Usuario As String, ByVal Parent As TreeNode)

        Dim Conn As Data.SqlClient.SqlConnection = Nothing
        Dim Command As Data.SqlClient.SqlCommand = Nothing
        Dim Node As TreeNode
        Dim Query As String
        Try
            Conn = New Data.SqlClient.SqlConnection(PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            Conn.Open()
            Command = New Data.SqlClient.SqlCommand
            Command.Connection = Conn
            Command.CommandType = CommandType.Text

            For Each Node In Parent.Nodes

                ' The if-not-exists/else makes this an upsert: the first save of a user/item pair
                ' inserts a row, and later saves only change its permiso.
                Query = "if not exists(select ID from dbPERMITMENU where " & _
                        "(INICPW=@Usuario) and (ID_ITEM=@IdItem)) begin " & _
                        "     insert into dbPERMITMENU(INICPW,ID_ITEM,permiso) values(@Usuario,@IdItem,@Permiso) " & _
                        "end " & _
                        "else " & _
                        "begin " & _
                        "     update dbPERMITMENU set permiso = @Permiso where (INICPW=@Usuario) and (ID_ITEM=@IdItem) " & _
                        "end"

                Command.CommandText = Query
                ' The same command is reused for every node, so the previous node's parameters
                ' must be cleared; otherwise the names would be added twice.
                Command.Parameters.Clear()
                Command.Parameters.AddWithValue("@Usuario", Usuario.Trim)
                ' Every node needs a Tag. A Nothing Tag throws here, and the remaining siblings at
                ' this level are skipped. Deeper levels catch their own errors, so a failure there
                ' does not stop the parent's loop.
                Command.Parameters.AddWithValue("@IdItem", Node.Tag.ToString)
                Command.Parameters.AddWithValue("@Permiso", CInt(IIf(Node.Checked, 1, 0)))
                Command.ExecuteNonQuery()
                ' Pre-order: the node is saved before its children.
                InsertMenuAccess(Usuario, Node)
            Next

        Catch ex As Exception
            MessageBox.Show("CLS_ESTUDER.InsertMenuAccess : " & ex.Message)
        Finally
            If Conn IsNot Nothing Then Conn.Close()
            If Command IsNot Nothing Then Command.Dispose()
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty table when the user has no rows, and Nothing when opening or filling fails.
    ''' The name is trimmed the same way InsertMenuAccess trims it, so the rows it wrote match.
    ''' </summary>
    Public Shared Function GetPermisosMenuByUsuario(ByVal Usuario As String) As Data.DataTable
        Dim Command As Data.SqlClient.SqlCommand
        Dim Conn As Data.SqlClient.SqlConnection
        Dim adapter As Data.SqlClient.SqlDataAdapter
        Dim Query As String
        Dim dt As New Data.DataTable
        GetPermisosMenuByUsuario = Nothing
        Try
            Query = "select * from dbPERMITMENU where INICPW=@Usuario"
            Conn = New Data.SqlClient.SqlConnection(PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            Conn.Open()
            Command = New Data.SqlClient.SqlCommand
            Command.Connection = Conn
            Command.CommandType = CommandType.Text

            Command.CommandText = Query
            Command.Parameters.AddWithValue("@Usuario", Usuario.Trim)
            adapter = New Data.SqlClient.SqlDataAdapter(Command)
            adapter.Fill(dt)
            GetPermisosMenuByUsuario = dt
        Catch ex As Exception
            MessageBox.Show("CLS_ESTUDER.GetPermisosMenuByUsuario : " & ex.Message)
        Finally
            If adapter IsNot Nothing Then adapter.Dispose()
            If Command IsNot Nothing Then Command.Dispose()
            If Conn IsNot Nothing Then Conn.Dispose()
        End Try
    End Function

End Class
End Namespace
