Imports System.Text

Namespace PROCNASA.Forms.Generic
    ''' <summary>
    ''' The F4 pick-list of Funciones.ayudaF4x_: a search box over the first column and a grid of up
    ''' to four columns of the given table. Enter or a double-click takes the current row, Esc
    ''' cancels.
    ''' </summary>
    Public Class FRM_AyudaF4
        Private m_View As DataView
        Private m_SearchColumn As String = ""

        ''' <summary>The row of the source table the user took (Nothing until then).</summary>
        Public ReadOnly Property SelectedRow As DataRow

        ''' <summary>Text the first shown column must contain; setting it filters the list.</summary>
        Public Property SearchText As String
            Get
                Return txtBuscar.Text
            End Get
            Set(ByVal value As String)
                txtBuscar.Text = If(value, "")
                ApplyFilter()
            End Set
        End Property

        ''' <summary>Shows the table's columns named in fields (skipping empty or unknown names) under headers.</summary>
        Public Sub SetList(ByVal source As DataTable, ByVal title As String, ByVal fields As String(), ByVal headers As String())
            Text = If(String.IsNullOrWhiteSpace(title), "Ayuda", title)
            m_View = New DataView(source)
            grdLista.AutoGenerateColumns = False
            grdLista.Columns.Clear()
            m_SearchColumn = ""
            For i As Integer = 0 To fields.Length - 1
                Dim field As String = If(fields(i), "").Trim()
                If field.Length = 0 OrElse Not source.Columns.Contains(field) Then Continue For
                Dim column As DataColumn = source.Columns(field)
                If m_SearchColumn.Length = 0 Then m_SearchColumn = column.ColumnName
                Dim header As String = If(i < headers.Length AndAlso Not String.IsNullOrWhiteSpace(headers(i)), headers(i), column.ColumnName)
                grdLista.Columns.Add(New DataGridViewTextBoxColumn With {
                    .DataPropertyName = column.ColumnName, .HeaderText = header, .Name = "col" & i,
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, .SortMode = DataGridViewColumnSortMode.Automatic})
            Next
            lblBuscar.Text = If(grdLista.Columns.Count > 0, grdLista.Columns(0).HeaderText & ":", "Buscar:")
            grdLista.DataSource = m_View
            ApplyFilter()
        End Sub

        ''' <summary>Keeps the rows whose search column contains the search text (any case).</summary>
        Private Sub ApplyFilter()
            If m_View Is Nothing Then Return
            Dim text As String = txtBuscar.Text.Trim()
            If text.Length = 0 OrElse m_SearchColumn.Length = 0 Then
                m_View.RowFilter = ""
            Else
                m_View.RowFilter = "CONVERT([" & m_SearchColumn.Replace("]", "\]") & "], 'System.String') LIKE '%" & EscapeLike(text) & "%'"
            End If
            lblCuenta.Text = m_View.Count & " de " & m_View.Table.Rows.Count
        End Sub

        ''' <summary>The text as a literal inside a DataView LIKE pattern.</summary>
        Private Shared Function EscapeLike(ByVal text As String) As String
            Dim sb As New StringBuilder()
            For Each ch As Char In text
                Select Case ch
                    Case "*"c, "%"c, "["c, "]"c
                        sb.Append("["c).Append(ch).Append("]"c)
                    Case "'"c
                        sb.Append("''")
                    Case Else
                        sb.Append(ch)
                End Select
            Next
            Return sb.ToString()
        End Function

        Private Sub TakeCurrentRow()
            Dim item As DataRowView = If(grdLista.CurrentRow Is Nothing, Nothing, TryCast(grdLista.CurrentRow.DataBoundItem, DataRowView))
            If item Is Nothing Then
                MessageBox.Show("Seleccione un renglón de la lista.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            _SelectedRow = item.Row
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub txtBuscar_TextChanged(sender As Object, e As EventArgs) Handles txtBuscar.TextChanged
            ApplyFilter()
        End Sub

        Private Sub txtBuscar_KeyDown(sender As Object, e As KeyEventArgs) Handles txtBuscar.KeyDown
            ' The arrows move through the list while typing goes on in the box.
            If grdLista.Rows.Count = 0 Then Return
            Dim index As Integer = If(grdLista.CurrentRow Is Nothing, -1, grdLista.CurrentRow.Index)
            If e.KeyCode = Keys.Down AndAlso index < grdLista.Rows.Count - 1 Then
                grdLista.CurrentCell = grdLista.Rows(index + 1).Cells(0)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Up AndAlso index > 0 Then
                grdLista.CurrentCell = grdLista.Rows(index - 1).Cells(0)
                e.Handled = True
            End If
        End Sub

        Private Sub grdLista_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdLista.CellDoubleClick
            If e.RowIndex >= 0 Then TakeCurrentRow()
        End Sub

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            TakeCurrentRow()
        End Sub

        Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
            _SelectedRow = Nothing
            DialogResult = DialogResult.Cancel
            Close()
        End Sub
    End Class
End Namespace
