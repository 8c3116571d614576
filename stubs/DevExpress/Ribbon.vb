' DevExpress stand-in, not the real library.
' DevExpress.XtraBars.Ribbon: the ribbon is a menu bar. The application button is the first entry
' (its drop-down is the ApplicationMenu), then one entry per visible page whose drop-down lists the
' page's groups and their links. The status bar is a StatusStrip.
Imports System.Collections.ObjectModel
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraBars.Ribbon

    ''' <summary>
    ''' Only the flag values are kept here; nothing in this stub reads a RibbonItemStyles value,
    ''' while DevExpress uses it to choose between large and small link layouts.
    ''' </summary>
    <Flags>
    Public Enum RibbonItemStyles
        [Default] = 0
        Large = 1
        SmallWithText = 2
        SmallWithoutText = 4
        All = 7
    End Enum

    ''' <summary>The ribbon's bar manager; sender of ItemClick for the ribbon's items.</summary>
    Public Class RibbonBarManager
        Inherits BarManager

        Private ReadOnly _ribbon As RibbonControl

        Friend Sub New(ribbon As RibbonControl)
            _ribbon = ribbon
        End Sub

        Public ReadOnly Property Ribbon As RibbonControl
            Get
                Return _ribbon
            End Get
        End Property
    End Class

    Public Class RibbonPageChangingEventArgs
        Inherits CancelEventArgs

        Private ReadOnly _page As RibbonPage

        Public Sub New(page As RibbonPage)
            _page = page
        End Sub

        Public ReadOnly Property Page As RibbonPage
            Get
                Return _page
            End Get
        End Property
    End Class

    Public Delegate Sub RibbonPageChangingEventHandler(sender As Object, e As RibbonPageChangingEventArgs)

    Public Class RibbonMergeEventArgs
        Inherits EventArgs

        Private ReadOnly _mergedChild As RibbonControl

        Public Sub New(mergedChild As RibbonControl)
            _mergedChild = mergedChild
        End Sub

        Public ReadOnly Property MergedChild As RibbonControl
            Get
                Return _mergedChild
            End Get
        End Property
    End Class

    Public Delegate Sub RibbonMergeEventHandler(sender As Object, e As RibbonMergeEventArgs)

    ''' <summary>
    ''' This stub class has no behaviour, so clicking it does nothing; in DevExpress this item
    ''' minimizes or restores the ribbon.
    ''' </summary>
    Public Class RibbonExpandCollapseItem
        Inherits BarButtonItem
    End Class

    ''' <summary>
    ''' This stub class has no behaviour and no search runs; in DevExpress this item searches the
    ''' ribbon's commands.
    ''' </summary>
    Public Class RibbonSearchEditItem
        Inherits BarEditItem
    End Class

    Public Class RibbonQuickAccessToolbar
        Private ReadOnly _ribbon As RibbonControl
        Private ReadOnly _itemLinks As BarItemLinkCollection

        Friend Sub New(ribbon As RibbonControl)
            _ribbon = ribbon
            _itemLinks = New BarItemLinkCollection(Me)
        End Sub

        Public ReadOnly Property Ribbon As RibbonControl
            Get
                Return _ribbon
            End Get
        End Property

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
            Get
                Return _itemLinks
            End Get
        End Property

        ''' <summary>
        ''' Links in ItemLinks are never shown by this stub, because RebuildMenu reads only the
        ''' application menu and the pages; DevExpress draws them as the Quick Access Toolbar next
        ''' to the ribbon.
        ''' </summary>
        Public Property ShowCustomizeItem As Boolean = True
    End Class

    ''' <summary>Group of links on a page.</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class RibbonPageGroup
        Inherits Component

        Private ReadOnly _itemLinks As BarItemLinkCollection
        Private _text As String = ""
        Private _visible As Boolean = True

        Public Sub New()
            _itemLinks = New BarItemLinkCollection(Me)
        End Sub

        Public Sub New(text As String)
            Me.New()
            _text = If(text, "")
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
            Get
                Return _itemLinks
            End Get
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
            End Set
        End Property

        Public Property Name As String = ""
        Public Property Tag As Object

        Public ReadOnly Property Page As RibbonPage
            Get
                Return OwnerPage
            End Get
        End Property

        Friend Property OwnerPage As RibbonPage
    End Class

    Public Class RibbonPageGroupCollection
        Inherits OwnedCollection(Of RibbonPageGroup, RibbonPage)

        Friend Sub New(page As RibbonPage)
            MyBase.New(page, Sub(g, p) g.OwnerPage = p)
        End Sub
    End Class

    ''' <summary>A ribbon page: one top-level menu entry.</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class RibbonPage
        Inherits Component

        Private ReadOnly _groups As RibbonPageGroupCollection
        Private _text As String = ""
        Private _visible As Boolean = True

        Public Sub New()
            _groups = New RibbonPageGroupCollection(Me)
        End Sub

        Public Sub New(text As String)
            Me.New()
            _text = If(text, "")
        End Sub

        Public ReadOnly Property Groups As RibbonPageGroupCollection
            Get
                Return _groups
            End Get
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                If OwnerRibbon IsNot Nothing Then OwnerRibbon.RebuildMenu()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If OwnerRibbon IsNot Nothing Then OwnerRibbon.RebuildMenu()
            End Set
        End Property

        Public Property Name As String = ""
        Public Property Tag As Object

        Public ReadOnly Property Ribbon As RibbonControl
            Get
                Return OwnerRibbon
            End Get
        End Property

        Friend Property OwnerRibbon As RibbonControl
    End Class

    Public Class RibbonPageCollection
        Inherits OwnedCollection(Of RibbonPage, RibbonControl)

        Friend Sub New(ribbon As RibbonControl)
            MyBase.New(ribbon, Sub(p, r) p.OwnerRibbon = r, Sub(r) r.RebuildMenu())
        End Sub
    End Class

    ''' <summary>The ribbon's items; adding one makes the ribbon's manager its Manager.</summary>
    Public Class RibbonBarItems
        Inherits RangeCollection(Of BarItem)

        Private ReadOnly _ribbon As RibbonControl

        Friend Sub New(ribbon As RibbonControl)
            _ribbon = ribbon
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BarItem)
            If item Is Nothing Then Throw New ArgumentNullException(NameOf(item))
            item.Manager = _ribbon.Manager
            MyBase.InsertItem(index, item)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As BarItem)
            item.Manager = _ribbon.Manager
            MyBase.SetItem(index, item)
        End Sub
    End Class

    ''' <summary>The application button's menu.</summary>
    <ToolboxItem(False)>
    Public Class ApplicationMenu
        Inherits PopupMenu

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    ''' <summary>Status bar on a StatusStrip: one label (or progress bar) per link, updated when its item changes.</summary>
    Public Class RibbonStatusBar
        Inherits StatusStrip

        Private ReadOnly _itemLinks As BarItemLinkCollection
        Private ReadOnly _watched As New List(Of BarItem)
        Private _ribbon As RibbonControl
        Private _retired As New List(Of ToolStripItem)

        Public Sub New()
            _itemLinks = New BarItemLinkCollection(Me)
            ShowItemToolTips = True
            AddHandler _itemLinks.CollectionChanged, Sub(s, e) RebuildItems()
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
            Get
                Return _itemLinks
            End Get
        End Property

        Public Property Ribbon As RibbonControl
            Get
                Return _ribbon
            End Get
            Set(value As RibbonControl)
                If value IsNot Nothing Then
                    value.StatusBar = Me
                ElseIf _ribbon IsNot Nothing Then
                    _ribbon.StatusBar = Nothing
                End If
            End Set
        End Property

        Friend Sub SetRibbon(ribbon As RibbonControl)
            _ribbon = ribbon
            RebuildItems()
        End Sub

        Friend Sub RebuildItems()
            For Each it As BarItem In _watched
                RemoveHandler it.Changed, AddressOf Item_Changed
            Next
            _watched.Clear()
            ' Entries of the previous build are disposed one rebuild later: the rebuild may run inside
            ' one of their own click handlers.
            For Each o As ToolStripItem In _retired
                o.Dispose()
            Next
            _retired = New List(Of ToolStripItem)(Items.Cast(Of ToolStripItem)())
            Items.Clear()
            For Each link As BarItemLink In _itemLinks
                Items.Add(CreateToolItem(link))
                If Not _watched.Contains(link.Item) Then
                    _watched.Add(link.Item)
                    AddHandler link.Item.Changed, AddressOf Item_Changed
                End If
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each it As BarItem In _watched
                    RemoveHandler it.Changed, AddressOf Item_Changed
                Next
                _watched.Clear()
                For Each o As ToolStripItem In _retired
                    o.Dispose()
                Next
                _retired.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Sub Item_Changed(sender As Object, e As EventArgs)
            For Each t As ToolStripItem In Items
                Dim link As BarItemLink = TryCast(t.Tag, BarItemLink)
                If link IsNot Nothing AndAlso link.Item Is sender Then UpdateToolItem(t, link)
            Next
        End Sub

        Private Function CreateToolItem(link As BarItemLink) As ToolStripItem
            Dim edit As BarEditItem = TryCast(link.Item, BarEditItem)
            Dim t As ToolStripItem
            If edit IsNot Nothing AndAlso TypeOf edit.Edit Is RepositoryItemProgressBar Then
                t = New ToolStripProgressBar With {.AutoSize = False, .Width = If(edit.EditWidth > 0, edit.EditWidth, 100)}
            Else
                t = New ToolStripStatusLabel()
            End If
            t.Tag = link
            If link.Item.Alignment = BarItemLinkAlignment.Right Then t.Alignment = ToolStripItemAlignment.Right
            Dim clicked As BarItemLink = link
            AddHandler t.Click, Sub(s, e) clicked.PerformClick()
            UpdateToolItem(t, link)
            Return t
        End Function

        Private Sub UpdateToolItem(t As ToolStripItem, link As BarItemLink)
            Dim it As BarItem = link.Item
            t.Visible = link.Visible AndAlso it.Visibility <> BarItemVisibility.Never AndAlso it.Visibility <> BarItemVisibility.OnlyInCustomizing
            t.Enabled = it.Enabled
            t.ToolTipText = it.GetToolTipText()
            Dim bar As ToolStripProgressBar = TryCast(t, ToolStripProgressBar)
            If bar IsNot Nothing Then
                Dim edit As BarEditItem = CType(it, BarEditItem)
                Dim props As RepositoryItemProgressBar = TryCast(edit.Edit, RepositoryItemProgressBar)
                If props IsNot Nothing Then
                    bar.Minimum = props.Minimum
                    bar.Maximum = Math.Max(props.Minimum, props.Maximum)
                End If
                Dim v As Integer
                If edit.EditValue IsNot Nothing AndAlso Integer.TryParse(edit.EditValue.ToString(), v) Then
                    bar.Value = Math.Max(bar.Minimum, Math.Min(bar.Maximum, v))
                End If
            Else
                t.Text = link.Caption
                t.Image = it.GetSmallImage(If(_ribbon IsNot Nothing, _ribbon.Images, Nothing))
            End If
        End Sub
    End Class

    ''' <summary>Ribbon shown as a menu bar (application menu entry, then one entry per visible page).</summary>
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _menu As MenuStrip
        Private ReadOnly _manager As RibbonBarManager
        Private ReadOnly _items As RibbonBarItems
        Private ReadOnly _pages As RibbonPageCollection
        Private ReadOnly _toolbar As RibbonQuickAccessToolbar
        Private ReadOnly _appButtonImageOptions As New ImageOptions
        Private ReadOnly _expandCollapseItem As New RibbonExpandCollapseItem
        Private ReadOnly _searchEditItem As New RibbonSearchEditItem
        Private ReadOnly _popupMenus As New Dictionary(Of Control, PopupMenu)
        Private _appDropDown As Object
        Private _appButtonText As String
        Private _statusBar As RibbonStatusBar
        Private _selectedPage As RibbonPage
        Private _images As Object
        Private _initCount As Integer
        Private _retired As New List(Of ToolStripItem)

        Public Event SelectedPageChanging As RibbonPageChangingEventHandler
        Public Event SelectedPageChanged As EventHandler
        ''' <summary>Declared for handlers; never raised (no ribbon merging here).</summary>
        Public Event BeforeUnMerge As RibbonMergeEventHandler

        Public Sub New()
            _manager = New RibbonBarManager(Me)
            _items = New RibbonBarItems(Me)
            _pages = New RibbonPageCollection(Me)
            _toolbar = New RibbonQuickAccessToolbar(Me)
            _menu = New MenuStrip With {.Dock = DockStyle.Fill, .ShowItemToolTips = True}
            AddHandler _menu.MouseUp, AddressOf Menu_MouseUp
            Controls.Add(_menu)
            Dock = DockStyle.Top
            AddHandler _appButtonImageOptions.Changed, Sub(s, e) RebuildMenu()
            RebuildMenu()
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(300, 24)
            End Get
        End Property

        ''' <summary>The height is always the menu bar's.</summary>
        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            If _menu IsNot Nothing Then height = Math.Max(24, _menu.GetPreferredSize(New Size(Math.Max(width, 1), 0)).Height)
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End Sub

        Public ReadOnly Property Manager As RibbonBarManager
            Get
                Return _manager
            End Get
        End Property

        Public ReadOnly Property Items As RibbonBarItems
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property Pages As RibbonPageCollection
            Get
                Return _pages
            End Get
        End Property

        Public ReadOnly Property Toolbar As RibbonQuickAccessToolbar
            Get
                Return _toolbar
            End Get
        End Property

        Public ReadOnly Property ExpandCollapseItem As RibbonExpandCollapseItem
            Get
                Return _expandCollapseItem
            End Get
        End Property

        Public ReadOnly Property SearchEditItem As RibbonSearchEditItem
            Get
                Return _searchEditItem
            End Get
        End Property

        Public ReadOnly Property ApplicationButtonImageOptions As ImageOptions
            Get
                Return _appButtonImageOptions
            End Get
        End Property

        Public Property ApplicationButtonText As String
            Get
                Return _appButtonText
            End Get
            Set(value As String)
                _appButtonText = value
                RebuildMenu()
            End Set
        End Property

        ''' <summary>The application button's drop-down (an ApplicationMenu or PopupMenu).</summary>
        Public Property ApplicationButtonDropDownControl As Object
            Get
                Return _appDropDown
            End Get
            Set(value As Object)
                _appDropDown = value
                Dim pm As PopupMenu = TryCast(value, PopupMenu)
                If pm IsNot Nothing AndAlso pm.Ribbon Is Nothing Then pm.Ribbon = Me
                RebuildMenu()
            End Set
        End Property

        ''' <summary>Small images (ImageCollection) for menu entries by ImageIndex.</summary>
        Public Property Images As Object
            Get
                Return _images
            End Get
            Set(value As Object)
                _images = value
                RebuildMenu()
            End Set
        End Property

        ''' <summary>
        ''' These three properties only store their values and nothing here reads them; DevExpress
        ''' uses LargeImages for the glyphs of large links.
        ''' </summary>
        Public Property LargeImages As Object
        Public Property AutoHideEmptyItems As Boolean
        Public Property MaxItemId As Integer

        Public Property StatusBar As RibbonStatusBar
            Get
                Return _statusBar
            End Get
            Set(value As RibbonStatusBar)
                If value Is _statusBar Then Return
                Dim old As RibbonStatusBar = _statusBar
                _statusBar = value
                If old IsNot Nothing Then old.SetRibbon(Nothing)
                If value IsNot Nothing Then value.SetRibbon(Me)
            End Set
        End Property

        Public Property SelectedPage As RibbonPage
            Get
                If _selectedPage Is Nothing OrElse Not _pages.Contains(_selectedPage) Then
                    _selectedPage = _pages.FirstOrDefault(Function(p) p.Visible)
                End If
                Return _selectedPage
            End Get
            Set(value As RibbonPage)
                If value Is SelectedPage Then Return
                Dim e As New RibbonPageChangingEventArgs(value)
                RaiseEvent SelectedPageChanging(Me, e)
                If e.Cancel Then Return
                _selectedPage = value
                RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend ReadOnly Property IsInitializing As Boolean
            Get
                Return _initCount > 0
            End Get
        End Property

        ''' <summary>Right-clicking the control shows the popup menu.</summary>
        Public Sub SetPopupContextMenu(control As Control, menu As PopupMenu)
            If control Is Nothing Then Return
            Dim known As Boolean = _popupMenus.ContainsKey(control)
            _popupMenus(control) = menu
            If Not known AndAlso control IsNot Me Then AddHandler control.MouseUp, AddressOf Target_MouseUp
        End Sub

        Public Function GetPopupContextMenu(control As Control) As PopupMenu
            Dim pm As PopupMenu = Nothing
            If control IsNot Nothing Then _popupMenus.TryGetValue(control, pm)
            Return pm
        End Function

        Private Sub Target_MouseUp(sender As Object, e As MouseEventArgs)
            Dim c As Control = CType(sender, Control)
            Dim pm As PopupMenu = GetPopupContextMenu(c)
            If e.Button = MouseButtons.Right AndAlso pm IsNot Nothing Then pm.ShowPopup(c.PointToScreen(e.Location))
        End Sub

        Private Sub Menu_MouseUp(sender As Object, e As MouseEventArgs)
            Dim pm As PopupMenu = GetPopupContextMenu(Me)
            If e.Button = MouseButtons.Right AndAlso pm IsNot Nothing Then pm.ShowPopup(_menu.PointToScreen(e.Location))
        End Sub

        ''' <summary>Rebuilds the top-level entries; each drop-down refills itself when it opens.</summary>
        Friend Sub RebuildMenu()
            If _menu Is Nothing OrElse _initCount > 0 Then Return
            ' Entries of the previous build are disposed one rebuild later: the rebuild may run inside
            ' one of their own click handlers.
            For Each o As ToolStripItem In _retired
                o.Dispose()
            Next
            _retired = New List(Of ToolStripItem)(_menu.Items.Cast(Of ToolStripItem)())
            _menu.Items.Clear()
            ' An application entry is built only when the drop-down is a PopupMenu, and any other
            ' object leaves the button out; DevExpress also opens other drop-down controls
            ' assigned to ApplicationButtonDropDownControl, such as a BackstageViewControl.
            Dim pm As PopupMenu = TryCast(_appDropDown, PopupMenu)
            If pm IsNot Nothing Then
                Dim appEntry As New ToolStripMenuItem(If(String.IsNullOrEmpty(_appButtonText), "Menú", _appButtonText))
                appEntry.Image = _appButtonImageOptions.Image
                appEntry.Tag = pm
                BarMenuBuilder.FillOnOpen(appEntry, Function() BarMenuBuilder.BuildItems(pm.ItemLinks, _images, 0))
                _menu.Items.Add(appEntry)
            End If
            For Each page As RibbonPage In _pages
                If Not page.Visible Then Continue For
                Dim p As RibbonPage = page
                Dim pageEntry As New ToolStripMenuItem(p.Text) With {.Tag = p}
                AddHandler pageEntry.DropDownOpening, Sub(s, e) SelectedPage = p
                BarMenuBuilder.FillOnOpen(pageEntry, Function() BuildPageItems(p))
                _menu.Items.Add(pageEntry)
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each o As ToolStripItem In _retired
                    o.Dispose()
                Next
                _retired.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Function BuildPageItems(page As RibbonPage) As ToolStripItem()
            Dim result As New List(Of ToolStripItem)
            For Each g As RibbonPageGroup In page.Groups
                If Not g.Visible Then Continue For
                Dim entries As ToolStripItem() = BarMenuBuilder.BuildItems(g.ItemLinks, _images, 0)
                If entries.Length = 0 Then Continue For
                If result.Count > 0 Then result.Add(New ToolStripSeparator())
                If g.Text <> "" Then result.Add(New ToolStripLabel(g.Text) With {.Font = New Font(_menu.Font, FontStyle.Bold)})
                result.AddRange(entries)
            Next
            Return result.ToArray()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub

        ''' <summary>Ends loading: LinksPersistInfo entries become links, then the menu is built.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initCount > 0 Then _initCount -= 1
            If _initCount > 0 Then Return
            For Each it As BarItem In _items.ToList()
                Dim container As BarLinkContainerItem = TryCast(it, BarLinkContainerItem)
                If container IsNot Nothing Then container.ApplyPersistInfo()
            Next
            RebuildMenu()
        End Sub
    End Class

    ''' <summary>Form with a ribbon and status bar (both placed by the deriving form).</summary>
    Public Class RibbonForm
        Inherits XtraForm

        ''' <summary>
        ''' In this stub both properties only store a reference; DevExpress's RibbonForm uses its
        ''' Ribbon to draw the ribbon into the form's title bar.
        ''' </summary>
        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar
    End Class

End Namespace
