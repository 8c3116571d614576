' DevExpress stand-in, not the real library.
' DevExpress.XtraGrid: GridControl is a DataGridView. When DataSource is set, the MainView's
' GridColumns (FieldName, Caption, Visible, VisibleIndex, OptionsColumn, ColumnEdit) become its
' columns; with no GridColumns, columns are generated and added to the view. A column whose
' ColumnEdit is a RepositoryItemHyperLinkEdit shows links whose click raises the item's Click.
Imports System.Collections.ObjectModel
Imports System.Drawing.Printing
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid

    Public Class ViewRepositoryCollection
        Inherits DevExpress.Utils.RangeCollection(Of BaseView)
    End Class

    Public Class GridControl
        Inherits DataGridView

        Public Const InvalidRowHandle As Integer = Integer.MinValue

        Private ReadOnly _viewCollection As New ViewRepositoryCollection
        Private ReadOnly _repositoryItems As New RepositoryItemCollection
        Private _mainView As BaseView
        Private _dataSource As Object
        Private _printRow As Integer

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            BackgroundColor = SystemColors.Window
        End Sub

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                If value IsNot Nothing Then value.GridControl = Me
                RefreshColumns()
            End Set
        End Property

        Public ReadOnly Property ViewCollection As ViewRepositoryCollection
            Get
                Return _viewCollection
            End Get
        End Property

        Public ReadOnly Property RepositoryItems As RepositoryItemCollection
            Get
                Return _repositoryItems
            End Get
        End Property

        ''' <summary>
        ''' The stub only stores this value and never reads it. In the library, the menu manager
        ''' controls the look of the grid's popup menus.
        ''' </summary>
        Public Property MenuManager As Object

        ''' <summary>A DataTable, DataView, list or IListSource shown in the grid.</summary>
        Public Shadows Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                MyBase.DataSource = Nothing
                BuildColumns()
                MyBase.DataSource = value
                PopulateViewColumns()
            End Set
        End Property

        ''' <summary>Rebinds with the view's current columns.</summary>
        Friend Sub RefreshColumns()
            If _dataSource Is Nothing Then Return
            DataSource = _dataSource
        End Sub

        Private Function GetColumnView() As ColumnView
            Return TryCast(_mainView, ColumnView)
        End Function

        Private Sub BuildColumns()
            Columns.Clear()
            Dim view As ColumnView = GetColumnView()
            If view Is Nothing OrElse view.Columns.Count = 0 Then
                AutoGenerateColumns = True
                Return
            End If
            AutoGenerateColumns = False
            Dim ordered As List(Of GridColumn) = view.Columns.Where(Function(c) c.Visible).OrderBy(Function(c) If(c.VisibleIndex < 0, Integer.MaxValue, c.VisibleIndex)).
                Concat(view.Columns.Where(Function(c) Not c.Visible)).ToList()
            For Each gc As GridColumn In ordered
                Dim isLink As Boolean = TypeOf gc.ColumnEdit Is RepositoryItemHyperLinkEdit
                Dim col As DataGridViewColumn = If(isLink, CType(New DataGridViewLinkColumn(), DataGridViewColumn), New DataGridViewTextBoxColumn())
                col.Name = If(String.IsNullOrEmpty(gc.Name), gc.FieldName, gc.Name)
                col.DataPropertyName = If(gc.FieldName, "")
                col.HeaderText = If(String.IsNullOrEmpty(gc.Caption), gc.FieldName, gc.Caption)
                col.Visible = gc.Visible
                col.ReadOnly = Not gc.OptionsColumn.AllowEdit OrElse gc.OptionsColumn.ReadOnly
                If gc.Width > 0 Then col.Width = gc.Width
                col.Tag = gc
                Columns.Add(col)
            Next
        End Sub

        ''' <summary>Generated columns become the view's columns when it has none.</summary>
        Private Sub PopulateViewColumns()
            Dim view As ColumnView = GetColumnView()
            If view Is Nothing OrElse view.Columns.Count > 0 OrElse Not AutoGenerateColumns Then Return
            view.SuppressRefresh = True
            Try
                For Each col As DataGridViewColumn In Columns
                    Dim gc As New GridColumn With {.FieldName = col.DataPropertyName, .Caption = col.HeaderText, .Name = "col" & col.DataPropertyName,
                                                   .Visible = True, .VisibleIndex = col.Index}
                    view.Columns.Add(gc)
                    col.Tag = gc
                Next
            Finally
                view.SuppressRefresh = False
            End Try
        End Sub

        Friend Function FindGridColumn(gc As GridColumn) As DataGridViewColumn
            For Each col As DataGridViewColumn In Columns
                If col.Tag Is gc Then Return col
            Next
            Return Nothing
        End Function

        ''' <summary>Empty values show the column editor's NullText.</summary>
        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If e.ColumnIndex < 0 OrElse (e.Value IsNot Nothing AndAlso Not TypeOf e.Value Is DBNull AndAlso e.Value.ToString() <> "") Then Return
            Dim gc As GridColumn = TryCast(Columns(e.ColumnIndex).Tag, GridColumn)
            If gc IsNot Nothing AndAlso gc.ColumnEdit IsNot Nothing AndAlso gc.ColumnEdit.NullText <> "" Then
                e.Value = gc.ColumnEdit.NullText
                e.FormattingApplied = True
            End If
        End Sub

        Protected Overrides Sub OnCellContentClick(e As DataGridViewCellEventArgs)
            MyBase.OnCellContentClick(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim gc As GridColumn = TryCast(Columns(e.ColumnIndex).Tag, GridColumn)
            If gc IsNot Nothing AndAlso TypeOf gc.ColumnEdit Is RepositoryItemHyperLinkEdit Then gc.ColumnEdit.RaiseClick(gc.ColumnEdit)
        End Sub

        Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
            MyBase.OnDataError(False, e)
        End Sub

        ''' <summary>
        ''' Preview of the visible columns and all rows as printed pages (letter size at 100 dpi) in a
        ''' modal window; it needs no installed printer.
        ''' </summary>
        Public Sub ShowPrintPreview()
            ' The stub draws the preview itself. Each page is a bitmap rendered by PrintPage, and
            ' the pages are shown in a plain form. The library instead builds its preview through
            ' its own printing system, with page setup and export. The stub's preview cannot be
            ' sent to a printer.
            Dim pages As New List(Of Bitmap)
            Dim pageRect As New Rectangle(0, 0, 850, 1100)
            Dim marginRect As New Rectangle(50, 50, 750, 1000)
            _printRow = 0
            Try
                Do
                    Dim bmp As New Bitmap(pageRect.Width, pageRect.Height)
                    pages.Add(bmp)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                        Dim e As New PrintPageEventArgs(g, marginRect, pageRect, Nothing)
                        PrintPage(Me, e)
                        If Not e.HasMorePages Then Exit Do
                    End Using
                Loop While pages.Count < 500
                Using dlg As New Form With {.Text = "Vista preliminar", .Size = New Size(920, 720), .ShowInTaskbar = False,
                                            .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False}
                    Dim view As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown,
                                                          .WrapContents = False, .BackColor = SystemColors.AppWorkspace}
                    For Each bmp As Bitmap In pages
                        view.Controls.Add(New PictureBox With {.Image = bmp, .SizeMode = PictureBoxSizeMode.AutoSize, .Margin = New Padding(12)})
                    Next
                    dlg.Controls.Add(view)
                    dlg.ShowDialog(FindForm())
                End Using
            Finally
                For Each bmp As Bitmap In pages
                    bmp.Dispose()
                Next
            End Try
        End Sub

        Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
            Dim cols As List(Of DataGridViewColumn) = Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
            Dim area As Rectangle = e.MarginBounds
            Dim totalWidth As Integer = Math.Max(1, cols.Sum(Function(c) c.Width))
            Dim lineHeight As Integer = CInt(Font.GetHeight(e.Graphics)) + 4
            Dim y As Integer = area.Top
            Using bold As New Font(Font, FontStyle.Bold)
                Dim x As Integer = area.Left
                For Each c As DataGridViewColumn In cols
                    Dim w As Integer = CInt(area.Width * c.Width / totalWidth)
                    e.Graphics.DrawString(c.HeaderText, bold, Brushes.Black, New RectangleF(x, y, w, lineHeight))
                    x += w
                Next
            End Using
            y += lineHeight
            e.Graphics.DrawLine(Pens.Black, area.Left, y - 2, area.Right, y - 2)
            Dim firstRow As Integer = _printRow
            While _printRow < Rows.Count AndAlso (y + lineHeight <= area.Bottom OrElse _printRow = firstRow)
                Dim x As Integer = area.Left
                For Each c As DataGridViewColumn In cols
                    Dim w As Integer = CInt(area.Width * c.Width / totalWidth)
                    Dim v As Object = Rows(_printRow).Cells(c.Index).FormattedValue
                    e.Graphics.DrawString(If(v Is Nothing, "", v.ToString()), Font, Brushes.Black, New RectangleF(x, y, w, lineHeight))
                    x += w
                Next
                y += lineHeight
                _printRow += 1
            End While
            e.HasMorePages = _printRow < Rows.Count
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class OptionsColumn
        Private ReadOnly _owner As GridColumn
        Private _allowEdit As Boolean = True
        Private _readOnly As Boolean

        Friend Sub New(owner As GridColumn)
            _owner = owner
        End Sub

        Public Property AllowEdit As Boolean
            Get
                Return _allowEdit
            End Get
            Set(value As Boolean)
                _allowEdit = value
                _owner.OnChanged()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                _owner.OnChanged()
            End Set
        End Property
    End Class

    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class GridColumn
        Inherits Component

        Private _caption As String = ""
        Private _fieldName As String = ""
        Private _visible As Boolean
        Private _visibleIndex As Integer = -1
        Private _width As Integer
        Private _columnEdit As RepositoryItem
        Private ReadOnly _optionsColumn As OptionsColumn

        Public Sub New()
            _optionsColumn = New OptionsColumn(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Tag As Object

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                OnChanged()
            End Set
        End Property

        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(value As String)
                _fieldName = If(value, "")
                OnChanged()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                OnChanged()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                _visibleIndex = value
                _visible = value >= 0
                OnChanged()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                OnChanged()
            End Set
        End Property

        Public Property ColumnEdit As RepositoryItem
            Get
                Return _columnEdit
            End Get
            Set(value As RepositoryItem)
                _columnEdit = value
                OnChanged()
            End Set
        End Property

        Public ReadOnly Property OptionsColumn As OptionsColumn
            Get
                Return _optionsColumn
            End Get
        End Property

        Public ReadOnly Property View As ColumnView
            Get
                Return OwnerView
            End Get
        End Property

        Friend Property OwnerView As ColumnView

        Friend Sub OnChanged()
            If OwnerView IsNot Nothing Then OwnerView.OnColumnsChanged()
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits DevExpress.Utils.OwnedCollection(Of GridColumn, ColumnView)

        Friend Sub New(view As ColumnView)
            MyBase.New(view, Sub(c, v) c.OwnerView = v, Sub(v) v.OnColumnsChanged())
        End Sub

        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            Return Item(fieldName)
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    <ToolboxItem(False), DesignTimeVisible(False)>
    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String = ""

        ''' <summary>The grid showing this view.</summary>
        Public Property GridControl As GridControl

        ''' <summary>
        ''' The body is empty here, so this call does nothing in the stub. In the library, BeginInit
        ''' and EndInit bracket initialization, and the view defers its updates until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Column-based view: reads the grid's rows through the columns' FieldNames.</summary>
    Public MustInherit Class ColumnView
        Inherits BaseView

        Private ReadOnly _columns As GridColumnCollection

        Protected Sub New()
            _columns = New GridColumnCollection(Me)
        End Sub

        Public ReadOnly Property Columns As GridColumnCollection
            Get
                Return _columns
            End Get
        End Property

        Friend Property SuppressRefresh As Boolean

        Friend Sub OnColumnsChanged()
            If Not SuppressRefresh AndAlso GridControl IsNot Nothing AndAlso GridControl.MainView Is Me Then GridControl.RefreshColumns()
        End Sub

        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            Return _columns(fieldName)
        End Function

        Public ReadOnly Property RowCount As Integer
            Get
                Return If(GridControl Is Nothing, 0, GridControl.Rows.Count)
            End Get
        End Property

        ''' <summary>Index of the current row, or GridControl.InvalidRowHandle.</summary>
        Public Property FocusedRowHandle As Integer
            Get
                ' Here a row handle is simply the DataGridView row index of the current cell. In
                ' the library, handles are separate from data source indices. There, group rows
                ' get negative handles, and sorting changes which data row a handle points to.
                If GridControl Is Nothing OrElse GridControl.CurrentCell Is Nothing Then Return Global.DevExpress.XtraGrid.GridControl.InvalidRowHandle
                Return GridControl.CurrentCell.RowIndex
            End Get
            Set(value As Integer)
                If GridControl Is Nothing OrElse value < 0 OrElse value >= GridControl.Rows.Count Then Return
                For Each cell As DataGridViewCell In GridControl.Rows(value).Cells
                    If cell.Visible Then
                        GridControl.CurrentCell = cell
                        Exit For
                    End If
                Next
            End Set
        End Property

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            If column Is Nothing Then Return Nothing
            Dim grid As GridControl = GridControl
            If grid Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= grid.Rows.Count Then Return Nothing
            Dim row As DataGridViewRow = grid.Rows(rowHandle)
            If Not String.IsNullOrEmpty(column.FieldName) AndAlso row.DataBoundItem IsNot Nothing Then
                Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(row.DataBoundItem).Find(column.FieldName, True)
                If prop IsNot Nothing Then Return prop.GetValue(row.DataBoundItem)
            End If
            Dim col As DataGridViewColumn = grid.FindGridColumn(column)
            Return If(col Is Nothing, Nothing, row.Cells(col.Index).Value)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Dim column As GridColumn = _columns(fieldName)
            If column Is Nothing Then column = New GridColumn With {.FieldName = fieldName}
            Return GetRowCellValue(rowHandle, column)
        End Function

        ''' <summary>The text the cell shows (the editor's NullText for an empty value).</summary>
        Public Function GetRowCellDisplayText(rowHandle As Integer, column As GridColumn) As String
            Dim grid As GridControl = GridControl
            If column Is Nothing OrElse grid Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= grid.Rows.Count Then Return ""
            Dim col As DataGridViewColumn = grid.FindGridColumn(column)
            If col IsNot Nothing Then
                Dim shown As Object = grid.Rows(rowHandle).Cells(col.Index).FormattedValue
                Return If(shown Is Nothing, "", shown.ToString())
            End If
            Dim v As Object = GetRowCellValue(rowHandle, column)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return If(column.ColumnEdit IsNot Nothing, column.ColumnEdit.NullText, "")
            Return v.ToString()
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, fieldName As String) As String
            Dim column As GridColumn = _columns(fieldName)
            If column Is Nothing Then column = New GridColumn With {.FieldName = fieldName}
            Return GetRowCellDisplayText(rowHandle, column)
        End Function

        Public Function GetFocusedRowCellValue(column As GridColumn) As Object
            Return GetRowCellValue(FocusedRowHandle, column)
        End Function

        Public Function GetFocusedRowCellValue(fieldName As String) As Object
            Return GetRowCellValue(FocusedRowHandle, fieldName)
        End Function

        Public Function GetFocusedRowCellDisplayText(column As GridColumn) As String
            Return GetRowCellDisplayText(FocusedRowHandle, column)
        End Function

        Public Function GetFocusedRowCellDisplayText(fieldName As String) As String
            Return GetRowCellDisplayText(FocusedRowHandle, fieldName)
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Class GridView
        Inherits ColumnView

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The stub sizes every column of the grid to its header and all of its cells. The library
        ''' measures through the view's own painting, so widths can differ.
        ''' </summary>
        Public Sub BestFitColumns()
            If GridControl IsNot Nothing Then GridControl.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub
    End Class

End Namespace
