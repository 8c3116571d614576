Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.WinForms.eBOOK.Forms
    ''' <summary>
    ''' The configuration of a book's keys, opened for the book just made by the virtual book wizard:
    ''' the columns of its header table with the key columns checked. Aceptar indexes the book on its
    ''' key columns (one row per key) and, for a virtual book, stores them as the columns its
    ''' transfers from the file match on (dbCONF_TRANSFVIRTUAL).
    ''' </summary>
    Public Class xEBC100013
        Private ReadOnly m_Id As Integer
        Private m_Table As String = ""

        ''' <summary>True when the book configured is a virtual book.</summary>
        Public Property esVirtual As Boolean

        Public Sub New(ByVal id As Integer)
            InitializeComponent()
            m_Id = id
        End Sub

        Private Shared ReadOnly Property ConnectionString As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        Private Sub xEBC100013_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                Dim book As New CLS_BLOQUE(m_Id)
                If book.CVE_BLOQ = 0 OrElse book.TAB_ENC.Length = 0 Then
                    MessageBox.Show($"No existe el book con clave {m_Id}.", Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Close()
                    Return
                End If
                m_Table = book.TAB_ENC
                txtBook.Text = $"{book.CVE_BLOQ} - {book.DES_BLOQ}" & If(esVirtual, " (book virtual)", "")
                txtTable.Text = m_Table
                Dim keys As List(Of String) = CLS_QUERY.Table_("SELECT UKEYCOL FROM dbCONF_TRANSFVIRTUAL WHERE UCVE_BLOQ = @Id", ConnectionString,
                                                               CLS_QUERY.Param_("@Id", m_Id)).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString.Trim).ToList()
                ' The book's own columns: every column of its header table but the system ones.
                For Each column As DataColumn In CLS_QUERY.Table_("SELECT * FROM " & Quote(m_Table) & " WHERE 1 = 0", ConnectionString).Columns
                    If Not ModFunciones.isReservedName(column.ColumnName) Then
                        lstKeys.Items.Add(column.ColumnName, keys.Contains(column.ColumnName, StringComparer.OrdinalIgnoreCase))
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show("Error en xEBC100013.Load: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            Dim keys As List(Of String) = lstKeys.CheckedItems.Cast(Of String).ToList()
            If keys.Count = 0 Then
                MessageBox.Show("Marque por lo menos una columna llave.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Try
                Cursor = Cursors.WaitCursor
                If esVirtual Then
                    ' The file and sheet the book's rows come from stay those stored with its keys.
                    Dim source As DataTable = CLS_QUERY.Table_("SELECT UFILE_NAME, UWORK_SHEET FROM dbCONF_TRANSFVIRTUAL WHERE UCVE_BLOQ = @Id",
                                                               ConnectionString, CLS_QUERY.Param_("@Id", m_Id))
                    Dim file As String = If(source.Rows.Count = 0, "", source.Rows(0)(0).ToString.Trim)
                    Dim sheet As String = If(source.Rows.Count = 0, "", source.Rows(0)(1).ToString.Trim)
                    CLS_QUERY.Execute_("DELETE FROM dbCONF_TRANSFVIRTUAL WHERE UCVE_BLOQ = @Id", ConnectionString, CLS_QUERY.Param_("@Id", m_Id))
                    For Each key As String In keys
                        CLS_QUERY.Execute_("INSERT INTO dbCONF_TRANSFVIRTUAL (UCVE_BLOQ, UKEYCOL, UUSE_FILE, UFILE_NAME, UWORK_SHEET) VALUES (@Id, @Key, 1, @File, @Sheet)",
                                           ConnectionString, CLS_QUERY.Param_("@Id", m_Id), CLS_QUERY.Param_("@Key", key),
                                           CLS_QUERY.Param_("@File", file), CLS_QUERY.Param_("@Sheet", sheet))
                    Next
                End If
                CLS_QUERY.Execute_("CREATE UNIQUE INDEX " & Quote("IX_" & m_Table & "_LLAVE") & " ON " & Quote(m_Table) &
                                   " (" & String.Join(",", keys.Select(AddressOf Quote)) & ")", ConnectionString)
                DialogResult = DialogResult.OK
                Close()
            Catch ex As Exception
                MessageBox.Show("No fue posible indexar el book: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        Private Shared Function Quote(ByVal name As String) As String
            Return "[" & name.Replace("]", "]]") & "]"
        End Function
    End Class
End Namespace
