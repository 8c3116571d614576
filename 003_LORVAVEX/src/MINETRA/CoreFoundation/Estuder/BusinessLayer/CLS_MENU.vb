Imports System.Data.SqlClient

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    ''' <summary>
    ''' The menu tree (dbNIVMEN00) of the Estuder database.
    ''' </summary>
    Partial Public Class CLS_MENU

        ''' <summary>Deletes a menu item with its sub-items, their option files and their permissions.</summary>
        Public Sub Delete(ByVal id As Integer)
            ' One connection is opened here and shared by every recursive DeleteItem call. The
            ' Using closes it when the work ends or an exception leaves the block.
            Using conn As New SqlConnection(PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
                conn.Open()
                DeleteItem(conn, id)
            End Using
        End Sub

        Private Sub DeleteItem(ByVal conn As SqlConnection, ByVal id As Integer)
            Dim children As New List(Of Integer)
            Using cmd As New SqlCommand("SELECT ID FROM dbNIVMEN00 WHERE IDPADRE00=@Id", conn)
                cmd.Parameters.AddWithValue("@Id", id)
                ' All child ids are read and the reader closed before any recursion, because by
                ' default a SqlConnection allows only one open reader at a time.
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        children.Add(CInt(reader(0)))
                    End While
                End Using
            End Using
            ' Each sub-item is deleted before its parent, so for a chain 1 → 2 → 3 the rows go in
            ' the order 3, 2, 1.
            For Each child As Integer In children
                DeleteItem(conn, child)
            Next
            ' The item's option files and permission rows go first, then its own dbNIVMEN00 row,
            ' all in one batch.
            Using cmd As New SqlCommand("DELETE FROM dbDBFILE01 WHERE IDPADRE01=@Id; DELETE FROM dbPERMITMENU WHERE ID_ITEM=@Id; DELETE FROM dbNIVMEN00 WHERE ID=@Id", conn)
                cmd.Parameters.AddWithValue("@Id", id)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace
