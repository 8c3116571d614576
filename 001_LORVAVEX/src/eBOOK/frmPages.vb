' Lets the user add, rename, describe, delete and reorder the pages of an ebook template, keeping
' three views in step: the caller's list of page objects, a grid fed from a data table, and the
' caller's tab control. Each change edits the page list first and mirrors it on the tab pages. It
' then calls loadObjectTable to rebuild the grid and renumber Order, so that a page's Order equals
' both its grid row and its tab index. Deleted pages stay in the list with a negated Id, or become
' Nothing when their Id is 0, and the accept button drops the Nothing entries. The inherited
' bContinua flag is cleared inside each handler so that grid selections made in code do not
' re-enter the handlers.
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Namespace eBOOK
Public Class frmPages
    Inherits LORVAVEX.PROCNASA.Forms.Generic.FRM_EBook_Grl1

    ''' <summary>
    ''' Entries with a negative Id are deleted pages and are hidden from the grid. Entries that are
    ''' Nothing are removed pages that btnAceptar_Click later compacts away. For the rest, Order is
    ''' the grid row index and the tab index.
    ''' </summary>
    Private _arrPages As List(Of CLS_TemplateHeaderPageInfo)
    ''' <summary>
    ''' Tab i is assumed to show the page in grid row i. Handlers use this field without a null
    ''' check, so the caller sets it through TAB_CONTROL before the form is used.
    ''' </summary>
    Private _tabControl As TabControl

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The getter hands out the same list the form edits. After btnAceptar_Click it is a new list
    ''' without Nothing entries, so callers read it again after accepting.
    ''' </summary>
    Public Property PageCollection() As List(Of CLS_TemplateHeaderPageInfo)
        Get
            Return _arrPages
        End Get
        Set(ByVal value As List(Of CLS_TemplateHeaderPageInfo))
            _arrPages = value
        End Set
    End Property

    Public Property TAB_CONTROL() As TabControl
        Get
            Return _tabControl
        End Get
        Set(ByVal value As TabControl)
            _tabControl = value
        End Set
    End Property

    Private Sub frmPages_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' bInicio limits this setup to the first activation; later activations leave the grid
            ' and selection as they are.
            If bInicio Then
                bInicio = False
                If bContinua Then
                    bContinua = False
                    Cursor = Cursors.WaitCursor

                    Call loadObjectTable()
                    If dgObjects.VisibleRowCount > 0 Then
                        ' The flag is raised only around the CurrentCell assignment so that
                        ' dgObjects_CurrentCellChanged runs once and shows the first page in the
                        ' property grid. That handler then moves the cell back to column 0.
                        bContinua = True
                        dgObjects.CurrentCell = New DataGridCell(0, 1)
                        bContinua = False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función btnVer_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            ' Runs even when the setup is skipped, so after the first activation the other
            ' handlers are enabled.
            bContinua = True
        End Try
    End Sub

    Private Sub dgObjects_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgObjects.CurrentCellChanged
        If bContinua Then
            Try
                ' Cleared first so that the CurrentCell and Select calls below, which raise this
                ' same event, return at once instead of recursing.
                bContinua = False
                Cursor = Cursors.WaitCursor

                If dgObjects.CurrentRowIndex >= 0 Then
                    dgObjects.CurrentCell = New DataGridCell(dgObjects.CurrentRowIndex, 0)
                    dgObjects.Select(dgObjects.CurrentRowIndex)

                    For Each objPage As CLS_TemplateHeaderPageInfo In _arrPages
                        ' Finds the page by Order among the pages not deleted (negated Id), which
                        ' relies on Order matching the grid row index.
                        If objPage IsNot Nothing AndAlso objPage.Id >= 0 AndAlso objPage.Order = dgObjects.CurrentRowIndex Then
                            PropertyGrid1.SelectedObject = objPage
                        End If
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show("Error en la función dgObjects_CurrentCellChanged(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
                bContinua = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Prompts for a name that no visible page already uses, then appends a page and a tab at the
    ''' end. Since Order is the count of visible rows, the new row and the new tab get the same
    ''' index.
    ''' </summary>
    Private Sub btnNueva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNueva.Click
        Try
            If bContinua Then
                bContinua = False
                Cursor = Cursors.WaitCursor

                Dim newPage As CLS_TemplateHeaderPageInfo
                Dim newTab As TabPage
                Dim frmName As New MINETRA.WinForms.Common.Forms.xSaveAs
                Dim lstNotAllowedNames As List(Of String) = Nothing
                Dim nextKey As Integer
                ' dtObjects only ever holds non-deleted pages, so these rows are all the visible
                ' page names. If there are none, lstNotAllowedNames stays Nothing.
                Dim arrRows As DataRow() = dtObjects.Select("num_doc >= 0", "", DataViewRowState.CurrentRows)

                If Not arrRows Is Nothing AndAlso arrRows.Length > 0 Then
                    lstNotAllowedNames = New List(Of String)
                    For Each objRow As DataRow In arrRows
                        lstNotAllowedNames.Add(objRow("pagename").ToString.Trim)
                    Next
                End If
                frmName.NotAllowedNames = lstNotAllowedNames
                frmName.ShowDialog()

                If frmName.DialogResult = Windows.Forms.DialogResult.OK AndAlso frmName.SelectedName <> String.Empty Then
                    newPage = New CLS_TemplateHeaderPageInfo
                    newPage.Name = frmName.SelectedName
                    newPage.Description = ""
                    ' Example: with visible rows 0, 1 and 2, the new page gets Order 3, matching
                    ' the index the tab receives when appended.
                    newPage.Order = arrRows.Length

                    newTab = New TabPage(frmName.SelectedName)
                    newTab.ToolTipText = ""
                    newTab.Tag = nextKey
                    newTab.AllowDrop = True

                    Try
                        ' The tab is added before the page, so if the tab control throws, the page
                        ' list is left unchanged.
                        _tabControl.TabPages.Add(newTab)
                        _arrPages.Add(newPage)
                        Call loadObjectTable()
                    Catch ex As Exception
                        MessageBox.Show("No es posible agregar la pestaña " & frmName.SelectedName & " a las paginas actuales.", _
                          "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If
                frmName.Dispose()
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función btnNueva_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            bContinua = True
        End Try
    End Sub

    ''' <summary>
    ''' Copies the edited Name and Description onto the tab at the current row, then reloads the
    ''' grid so the row shows the new values. This relies on the row-to-tab alignment kept by the
    ''' other handlers.
    ''' </summary>
    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        Try
            If bContinua Then
                bContinua = False
                Cursor = Cursors.WaitCursor

                If PropertyGrid1.SelectedObject IsNot Nothing Then
                    Dim objPage As CLS_TemplateHeaderPageInfo = CType(PropertyGrid1.SelectedObject, CLS_TemplateHeaderPageInfo)

                    If dgObjects.CurrentRowIndex < _tabControl.TabPages.Count Then
                        _tabControl.TabPages(dgObjects.CurrentRowIndex).Text = objPage.Name
                        _tabControl.TabPages(dgObjects.CurrentRowIndex).ToolTipText = objPage.Description
                    End If
                    Call loadObjectTable()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función btnVer_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            bContinua = True
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list without its Nothing entries. Pages with a negated Id are kept, so the
    ''' caller can still see which stored pages were deleted.
    ''' </summary>
    Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Try
            If bContinua Then
                bContinua = False
                Cursor = Cursors.WaitCursor

                Dim lstItems As New List(Of CLS_TemplateHeaderPageInfo)

                For intIndex As Integer = 0 To _arrPages.Count - 1
                    If Not _arrPages(intIndex) Is Nothing Then
                        lstItems.Add(_arrPages(intIndex))
                    End If
                Next

                _arrPages = lstItems
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función btnAceptar_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            bContinua = True
        End Try
    End Sub

    ''' <summary>
    ''' Refuses to delete the page at order 0 or a tab that still holds controls. Otherwise it
    ''' removes the tab, marks the page deleted, and closes the gap in Order.
    ''' </summary>
    Private Sub btnBorrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBorrar.Click
        Try
            If bContinua Then
                bContinua = False
                Cursor = Cursors.WaitCursor

                If dgObjects.CurrentRowIndex >= 0 Then
                    Dim row As DataRow = dvObjects(dgObjects.CurrentRowIndex).Row

                    If Not row Is Nothing AndAlso row("pageorder") = 0 Then
                        MessageBox.Show("No es posible borrar la página principal.")
                        ' Return inside the Try still passes through Finally, which restores the
                        ' cursor and the flag.
                        Return
                    End If

                    Dim tabPageToDelete As TabPage = _tabControl.TabPages(dgObjects.CurrentRowIndex)

                    If tabPageToDelete.Controls.Count > 0 Then
                        MessageBox.Show("No es posible eliminar esta pestaña debido a que tiene campos dentro de ella.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    Else
                        If MessageBox.Show("¿Desea eliminar esta pestaña?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            If Not tabPageToDelete Is Nothing Then
                                _tabControl.TabPages.Remove(tabPageToDelete)
                            End If

                            For intIndex As Integer = 0 To _arrPages.Count - 1
                                If Not _arrPages(intIndex) Is Nothing Then
                                    If _arrPages(intIndex).Order = dgObjects.CurrentRowIndex AndAlso _arrPages(intIndex).Id >= 0 Then
                                        ' A page with a positive Id is kept but negated, so it
                                        ' drops out of the grid. A page with Id 0 is replaced by
                                        ' Nothing.
                                        If _arrPages(intIndex).Id > 0 Then
                                            _arrPages(intIndex).Id *= -1
                                        Else
                                            _arrPages(intIndex) = Nothing
                                        End If
                                    End If
                                End If
                            Next

                            ' This shifts every later page down one to close the gap. Example:
                            ' deleting row 1 of rows 0 to 3 turns Orders 2 and 3 into 1 and 2,
                            ' matching the tabs after Remove. The loop does not check Id, so
                            ' negated pages are shifted as well.
                            For intIndex As Integer = 0 To _arrPages.Count - 1
                                If Not _arrPages(intIndex) Is Nothing Then
                                    If _arrPages(intIndex).Order > dgObjects.CurrentRowIndex Then
                                        _arrPages(intIndex).Order -= 1
                                    End If
                                End If
                            Next

                            Call Me.loadObjectTable()

                            bContinua = True
                            dgObjects.CurrentCell = New DataGridCell(0, 0)
                            ' Called directly as well as by setting CurrentCell, because no change
                            ' event fires when the cell was already (0,0). This way the property
                            ' grid always shows the page now in row 0.
                            dgObjects_CurrentCellChanged(dgObjects, New EventArgs)
                            bContinua = False

                            MessageBox.Show("Pestaña borrada correctamente.")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función btnBorrar_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            bContinua = True
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the grid and refills dtObjects with the non-deleted pages. It then renumbers Order
    ''' in ascending order as 0, 1, 2 and so on, which closes any gaps. Example: Orders 0, 2 and 5
    ''' become 0, 1 and 2.
    ''' </summary>
    Private Sub loadObjectTable()
        Try
            If _arrPages IsNot Nothing AndAlso dtObjects IsNot Nothing Then
                ' The grid is detached while its rows are reloaded: under Mono a DataGrid whose list goes
                ' from empty to one row keeps a stale current cell and ignores every later selection.
                dgObjects.DataSource = Nothing
                dtObjects.Clear()

                For Each objPage As CLS_TemplateHeaderPageInfo In _arrPages
                    If Not objPage Is Nothing AndAlso objPage.Id >= 0 Then
                        Dim row As DataRow = dtObjects.NewRow()
                        row("num_doc") = objPage.Id
                        row("pagedescription") = objPage.Description
                        row("pagename") = objPage.Name
                        row("pageorder") = objPage.Order
                        dtObjects.Rows.Add(row)
                    End If
                Next

                Dim arrRows As DataRow() = dtObjects.Select("num_doc >= 0", "pageorder", DataViewRowState.CurrentRows)

                If arrRows.Length > 0 Then
                    For intIndex As Integer = 0 To arrRows.Length - 1
                        For Each objPage As CLS_TemplateHeaderPageInfo In _arrPages
                            ' A page is matched by Id and by a trimmed, case-insensitive name, so
                            ' several new pages that share Id 0 are still told apart. Exit For
                            ' stops after the first match.
                            If Not objPage Is Nothing AndAlso arrRows(intIndex)("num_doc") = objPage.Id AndAlso arrRows(intIndex)("pagename").ToString.Trim.ToUpper = objPage.Name.Trim.ToUpper Then
                                objPage.Order = intIndex
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If

            ' Sorting the view by pageorder makes the grid row index equal to each page's Order.
            dvObjects.Sort = "pageorder"
        Catch ex As Exception
            MessageBox.Show("Error en la función EC460010.loadObjectTable(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Rebinding in Finally reattaches the grid even if the reload threw.
            dgObjects.DataSource = dvObjects
        End Try
    End Sub

    Private Sub btnUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUp.Click
        If bContinua Then
            Try
                bContinua = False
                Cursor = Cursors.WaitCursor

                Dim tabTemp As TabPage
                Dim iCurrentIndex As Integer = dgObjects.CurrentRowIndex

                ' Requiring an index above 1 keeps row 0, the main page, in place, so row 1 cannot
                ' move up into it.
                If iCurrentIndex > 1 Then
                    For intIndex As Integer = 0 To _arrPages.Count - 1
                        If Not _arrPages(intIndex) Is Nothing AndAlso _arrPages(intIndex).Id >= 0 Then
                            If _arrPages(intIndex).Order = iCurrentIndex Then
                                _arrPages(intIndex).Order = iCurrentIndex - 1
                            ElseIf _arrPages(intIndex).Order = iCurrentIndex - 1 Then
                                _arrPages(intIndex).Order = iCurrentIndex
                            End If
                        End If
                    Next

                    ' The tab pages are swapped at the same two positions as the Order values,
                    ' keeping tab indices aligned with grid rows.
                    ' (Moved by Remove and Insert: under Mono, TabPages(i) = page removes the tab at i
                    ' instead of replacing it.)
                    tabTemp = _tabControl.TabPages(iCurrentIndex - 1)
                    _tabControl.TabPages.Remove(tabTemp)
                    ' Example: with tabs A, B, C, D and the current row at 3, removing C gives A,
                    ' B, D, and inserting C at 3 gives A, B, D, C.
                    _tabControl.TabPages.Insert(iCurrentIndex, tabTemp)

                    Call loadObjectTable()

                    ' Raising the flag lets the CurrentCellChanged handler follow the moved page
                    ' to its new row and show it in the property grid.
                    bContinua = True
                    dgObjects.CurrentCell = New DataGridCell(iCurrentIndex - 1, 0)
                    bContinua = False
                End If
            Catch ex As Exception
                MessageBox.Show("Error en la función btnUp_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
                bContinua = True
            End Try
        End If
    End Sub

    Private Sub btnDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDown.Click
        If bContinua Then
            Try
                bContinua = False
                Cursor = Cursors.WaitCursor

                Dim tabTemp As TabPage
                Dim iCurrentIndex As Integer = dgObjects.CurrentRowIndex

                ' The main page at row 0 cannot move, and the last row has no row below it to swap
                ' with.
                If iCurrentIndex > 0 AndAlso iCurrentIndex < _tabControl.TabPages.Count - 1 Then
                    For intIndex As Integer = 0 To _arrPages.Count - 1
                        If Not _arrPages(intIndex) Is Nothing AndAlso _arrPages(intIndex).Id >= 0 Then
                            If _arrPages(intIndex).Order = iCurrentIndex Then
                                _arrPages(intIndex).Order = iCurrentIndex + 1
                            ElseIf _arrPages(intIndex).Order = iCurrentIndex + 1 Then
                                _arrPages(intIndex).Order = iCurrentIndex
                            End If
                        End If
                    Next

                    tabTemp = _tabControl.TabPages(iCurrentIndex + 1)
                    _tabControl.TabPages.Remove(tabTemp)
                    ' Example: with tabs A, B, C, D and the current row at 1, removing C gives A,
                    ' B, D, and inserting C at 1 gives A, C, B, D.
                    _tabControl.TabPages.Insert(iCurrentIndex, tabTemp)

                    Call loadObjectTable()

                    bContinua = True
                    ' The selection follows the moved page down one row, and the handler shows
                    ' that page in the property grid.
                    dgObjects.CurrentCell = New DataGridCell(iCurrentIndex + 1, 0)
                    bContinua = False
                End If
            Catch ex As Exception
                MessageBox.Show("Error en la función btnDown_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
                bContinua = True
            End Try
        End If
    End Sub

End Class
End Namespace
