Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace ESTUDER
    ''' <summary>The audit log (dbBITACORA) viewer, newest entries first.</summary>
    Public Class xESC100014

        Private Sub xESC100014_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                Cursor = Cursors.WaitCursor
                ' Rows come back sorted by FECHA descending, so the grid shows the newest entry
                ' first; its order is kept as the rows are copied below.
                Dim dt As DataTable = CLS_QUERY.Table_("SELECT FECHA, IDUSUARIO, TIPO, DESCRIPCION FROM dbBITACORA ORDER BY FECHA DESC",
                                                       PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
                ' The rows are copied into a table of their own, with Spanish headings and typed
                ' columns, so that TIPO can be shown as text.
                Dim view As New DataTable("Bitacora")
                view.Columns.Add("Fecha", GetType(Date))
                view.Columns.Add("Usuario", GetType(Integer))
                view.Columns.Add("Tipo", GetType(String))
                view.Columns.Add("Descripción", GetType(String))
                For Each r As DataRow In dt.Rows
                    ' A TIPO code is replaced by CLS_BitacoraInfo's description for it, and a null
                    ' TIPO shows as an empty string.
                    view.Rows.Add(r("FECHA"), r("IDUSUARIO"),
                                  If(IsDBNull(r("TIPO")), "", CLS_BitacoraInfo.Description(CInt(r("TIPO")))),
                                  r("DESCRIPCION"))
                Next
                BitacoraDataGridView.DataSource = view
            Catch ex As Exception
                MessageBox.Show($"xESC100014_Load: {ex.Message}")
            Finally
                ' This runs whether or not the query failed, so the wait cursor never stays on.
                Cursor = Cursors.Default
            End Try
        End Sub
    End Class
End Namespace
