' DevExpress stand-in, not the real library.
' DevExpress.XtraBars: bar items are Components shown as menu entries (ToolStripMenuItem) or status
' bar entries; a click raises ItemClick with the BarManager (RibbonBarManager for ribbon items) as
' sender and its PressedLink set to the clicked link.
Imports System.Collections.ObjectModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraBars.Ribbon

Namespace DevExpress.XtraBars

    Public Enum BarItemVisibility
        Always = 0
        Never = 1
        OnlyInCustomizing = 2
        OnlyInRuntime = 3
    End Enum

    Public Enum MenuDrawMode
        [Default] = 0
        LargeImagesText = 1
        LargeImagesTextDescription = 2
        SmallImagesText = 3
    End Enum

    Public Enum BarButtonStyle
        [Default] = 0
        Check = 1
        DropDown = 2
        CheckDropDown = 3
    End Enum

    Public Enum BarItemLinkAlignment
        [Default] = 0
        Left = 1
        Right = 2
    End Enum

    <Flags>
    Public Enum BarLinkUserDefines
        None = 0
        Caption = 1
        Glyph = 2
        PaintStyle = 4
        Width = 8
        KeyTip = 16
        DropDownKeyTip = 32
    End Enum

    Public Enum BarItemPaintStyle
        Standard = 0
        Caption = 1
        CaptionInMenu = 2
        CaptionGlyph = 3
    End Enum

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Private ReadOnly _item As BarItem
        Private ReadOnly _link As BarItemLink

        Public Sub New(item As BarItem, link As BarItemLink)
            _item = item
            _link = link
        End Sub

        Public ReadOnly Property Item As BarItem
            Get
                Return _item
            End Get
        End Property

        Public ReadOnly Property Link As BarItemLink
            Get
                Return _link
            End Get
        End Property
    End Class

    ''' <summary>Owner of bar items; it is the sender of ItemClick and holds the PressedLink during the event.</summary>
    <ToolboxItem(False)>
    Public Class BarManager
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' Both switches are only stored, and nothing here reacts to Alt or F10. In DevExpress they
        ''' decide whether those keys move focus to the main menu.
        ''' </summary>
        Public Property UseAltKeyForMenu As Boolean = True
        Public Property UseF10KeyForMenu As Boolean = True
        Public Property Images As Object
        Public Property LargeImages As Object

        ''' <summary>The link being clicked while ItemClick runs.</summary>
        Public Property PressedLink As BarItemLink
    End Class

    Public Class BarItemImageOptions
        Inherits ImageOptions

        Private _largeImage As Image
        Private _largeImageIndex As Integer = -1
        Private _disabledImageIndex As Integer = -1
        Private _disabledLargeImageIndex As Integer = -1

        Public Property LargeImage As Image
            Get
                Return _largeImage
            End Get
            Set(value As Image)
                _largeImage = value
                OnChanged()
            End Set
        End Property

        Public Property LargeImageIndex As Integer
            Get
                Return _largeImageIndex
            End Get
            Set(value As Integer)
                _largeImageIndex = value
                OnChanged()
            End Set
        End Property

        Public Property DisabledImageIndex As Integer
            Get
                Return _disabledImageIndex
            End Get
            Set(value As Integer)
                _disabledImageIndex = value
                OnChanged()
            End Set
        End Property

        Public Property DisabledLargeImageIndex As Integer
            Get
                Return _disabledLargeImageIndex
            End Get
            Set(value As Integer)
                _disabledLargeImageIndex = value
                OnChanged()
            End Set
        End Property

        Public Property AllowGlyphSkinning As DefaultBoolean = DefaultBoolean.Default
    End Class

    ''' <summary>A command shown through its links (menu entries, ribbon groups, status bar).</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public MustInherit Class BarItem
        Inherits Component

        Private _caption As String = ""
        Private _description As String = ""
        Private _hint As String = ""
        Private _enabled As Boolean = True
        Private _visibility As BarItemVisibility = BarItemVisibility.Always
        Private _superTip As SuperToolTip
        Private ReadOnly _imageOptions As New BarItemImageOptions
        Private ReadOnly _links As New List(Of BarItemLink)
        Private _ownManager As BarManager

        Public Event ItemClick As ItemClickEventHandler
        Friend Event Changed As EventHandler

        Protected Sub New()
            AddHandler _imageOptions.Changed, Sub(s, e) OnChanged()
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                OnChanged()
            End Set
        End Property

        Public Property Description As String
            Get
                Return _description
            End Get
            Set(value As String)
                _description = If(value, "")
                OnChanged()
            End Set
        End Property

        Public Property Hint As String
            Get
                Return _hint
            End Get
            Set(value As String)
                _hint = If(value, "")
                OnChanged()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                OnChanged()
            End Set
        End Property

        Public Property Visibility As BarItemVisibility
            Get
                Return _visibility
            End Get
            Set(value As BarItemVisibility)
                _visibility = value
                OnChanged()
            End Set
        End Property

        Public Property SuperTip As SuperToolTip
            Get
                Return _superTip
            End Get
            Set(value As SuperToolTip)
                _superTip = value
                OnChanged()
            End Set
        End Property

        Public Property Tag As Object
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property AllowRightClickInMenu As Boolean = True
        Public Property RibbonStyle As RibbonItemStyles = RibbonItemStyles.Default
        Public Property Alignment As BarItemLinkAlignment = BarItemLinkAlignment.Default

        ''' <summary>Set when the item is added to a RibbonControl's Items.</summary>
        Public Property Manager As BarManager

        Public ReadOnly Property ImageOptions As BarItemImageOptions
            Get
                Return _imageOptions
            End Get
        End Property

        Public Property ImageIndex As Integer
            Get
                Return _imageOptions.ImageIndex
            End Get
            Set(value As Integer)
                _imageOptions.ImageIndex = value
            End Set
        End Property

        Public Property LargeImageIndex As Integer
            Get
                Return _imageOptions.LargeImageIndex
            End Get
            Set(value As Integer)
                _imageOptions.LargeImageIndex = value
            End Set
        End Property

        ''' <summary>The links that show this item.</summary>
        Public ReadOnly Property Links As ReadOnlyCollection(Of BarItemLink)
            Get
                Return _links.AsReadOnly()
            End Get
        End Property

        ''' <summary>Raises ItemClick as a click on the item's first link would (nothing when disabled).</summary>
        Public Sub PerformClick()
            If Not _enabled Then Return
            OnClick(If(_links.Count > 0, _links(0), CreateLink()))
        End Sub

        Friend Sub OnClick(link As BarItemLink)
            Dim mgr As BarManager = ResolveManager(link)
            Dim previous As BarItemLink = mgr.PressedLink
            mgr.PressedLink = link
            Try
                RaiseEvent ItemClick(mgr, New ItemClickEventArgs(Me, link))
            Finally
                mgr.PressedLink = previous
            End Try
        End Sub

        Private Function ResolveManager(link As BarItemLink) As BarManager
            If Manager IsNot Nothing Then Return Manager
            If link IsNot Nothing AndAlso link.Collection IsNot Nothing Then
                Dim m As BarManager = link.Collection.FindManager(0)
                If m IsNot Nothing Then Return m
            End If
            If _ownManager Is Nothing Then _ownManager = New BarManager()
            Return _ownManager
        End Function

        Friend Overridable Function CreateLink() As BarItemLink
            Return New BarItemLink(Me)
        End Function

        Friend Sub AttachLink(link As BarItemLink)
            If Not _links.Contains(link) Then _links.Add(link)
        End Sub

        Friend Sub DetachLink(link As BarItemLink)
            _links.Remove(link)
        End Sub

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Friend Function GetToolTipText() As String
            If _superTip IsNot Nothing Then
                Dim t As String = _superTip.GetText()
                If t <> "" Then Return t
            End If
            If _description <> "" Then Return _description
            Return _hint
        End Function

        Friend Function GetSmallImage(images As Object) As Image
            If _imageOptions.Image IsNot Nothing Then Return _imageOptions.Image
            Return ImageCollection.GetImage(images, _imageOptions.ImageIndex)
        End Function
    End Class

    Public Class BarButtonItem
        Inherits BarItem

        Public Sub New()
        End Sub

        Public Sub New(manager As BarManager, caption As String)
            Me.Manager = manager
            Me.Caption = caption
        End Sub

        ''' <summary>
        ''' The style is only stored. A Check-style button here has no pressed state, and a click
        ''' does not toggle one. In DevExpress, a Check-style button toggles its Down state on each
        ''' click.
        ''' </summary>
        Public Property ButtonStyle As BarButtonStyle = BarButtonStyle.Default

        Friend Overrides Function CreateLink() As BarItemLink
            Return New BarButtonItemLink(Me)
        End Function
    End Class

    Public Class BarStaticItem
        Inherits BarItem

        Friend Overrides Function CreateLink() As BarItemLink
            Return New BarStaticItemLink(Me)
        End Function
    End Class

    ''' <summary>Item hosting an editor; in a status bar a RepositoryItemProgressBar edit shows as a progress bar.</summary>
    Public Class BarEditItem
        Inherits BarItem

        Private _edit As RepositoryItem
        Private _editValue As Object
        Private _editWidth As Integer

        Public Property Edit As RepositoryItem
            Get
                Return _edit
            End Get
            Set(value As RepositoryItem)
                _edit = value
                OnChanged()
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value
                OnChanged()
            End Set
        End Property

        Public Property EditWidth As Integer
            Get
                Return _editWidth
            End Get
            Set(value As Integer)
                _editWidth = value
                OnChanged()
            End Set
        End Property

        Friend Overrides Function CreateLink() As BarItemLink
            Return New BarEditItemLink(Me)
        End Function
    End Class

    ''' <summary>Item that holds links of other items (a submenu).</summary>
    Public Class BarLinkContainerItem
        Inherits BarItem

        Private ReadOnly _itemLinks As BarItemLinkCollection
        Private ReadOnly _persistInfo As LinksInfo

        Public Sub New()
            _itemLinks = New BarItemLinkCollection(Me)
            _persistInfo = New LinksInfo(Me)
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
            Get
                Return _itemLinks
            End Get
        End Property

        ''' <summary>
        ''' Designer link list: entries added while the owning ribbon loads become links when it ends
        ''' loading (EndInit); entries added later only describe links the code adds itself.
        ''' </summary>
        Public ReadOnly Property LinksPersistInfo As LinksInfo
            Get
                Return _persistInfo
            End Get
        End Property

        Public Property MenuDrawMode As MenuDrawMode = MenuDrawMode.Default

        Public Function AddItem(item As BarItem) As BarItemLink
            Return _itemLinks.Add(item)
        End Function

        Public Sub AddItems(items As BarItem())
            _itemLinks.AddRange(items)
        End Sub

        Public Sub ClearLinks()
            _itemLinks.Clear()
        End Sub

        ''' <summary>True while its links from LinksPersistInfo wait for the ribbon's EndInit.</summary>
        Friend Function IsLoading() As Boolean
            Dim rm As RibbonBarManager = TryCast(Manager, RibbonBarManager)
            If rm IsNot Nothing Then Return rm.Ribbon.IsInitializing
            Return Manager Is Nothing
        End Function

        Friend Sub ApplyPersistInfo()
            For Each info As LinkPersistInfo In _persistInfo
                If info.Applied OrElse info.Item Is Nothing Then Continue For
                info.Applied = True
                Dim link As BarItemLink = _itemLinks.Add(info.Item, info.BeginGroup)
                If (info.UserDefine And BarLinkUserDefines.Caption) <> 0 Then link.Caption = info.UserCaption
                If (info.UserDefine And BarLinkUserDefines.PaintStyle) <> 0 Then link.PaintStyle = info.PaintStyle
                If (info.UserDefine And BarLinkUserDefines.KeyTip) <> 0 Then link.KeyTip = info.KeyTip
                link.Visible = info.Visible
            Next
        End Sub
    End Class

    Public Class BarSubItem
        Inherits BarLinkContainerItem

        Friend Overrides Function CreateLink() As BarItemLink
            Return New BarSubItemLink(Me)
        End Function
    End Class

    ''' <summary>One place where an item is shown.</summary>
    Public Class BarItemLink
        Private ReadOnly _item As BarItem
        Private _caption As String

        Friend Sub New(item As BarItem)
            _item = item
        End Sub

        Public ReadOnly Property Item As BarItem
            Get
                Return _item
            End Get
        End Property

        ''' <summary>The item's caption unless the link was given its own.</summary>
        Public Property Caption As String
            Get
                Return If(_caption, _item.Caption)
            End Get
            Set(value As String)
                _caption = value
            End Set
        End Property

        Public ReadOnly Property Enabled As Boolean
            Get
                Return _item.Enabled
            End Get
        End Property

        Public Property BeginGroup As Boolean
        Public Property Visible As Boolean = True
        Public Property KeyTip As String = ""
        Public Property PaintStyle As BarItemPaintStyle = BarItemPaintStyle.Standard

        Friend Property Collection As BarItemLinkCollection

        Public Sub PerformClick()
            If _item.Enabled Then _item.OnClick(Me)
        End Sub
    End Class

    Public Class BarButtonItemLink
        Inherits BarItemLink

        Friend Sub New(item As BarButtonItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class BarSubItemLink
        Inherits BarItemLink

        Friend Sub New(item As BarSubItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class BarStaticItemLink
        Inherits BarItemLink

        Friend Sub New(item As BarStaticItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class BarEditItemLink
        Inherits BarItemLink

        Friend Sub New(item As BarEditItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class BarItemLinkCollection
        Inherits OwnedCollection(Of BarItemLink, Object)

        Friend Event CollectionChanged As EventHandler

        Friend Sub New(owner As Object)
            MyBase.New(owner)
        End Sub

        Public ReadOnly Property Owner As Object
            Get
                Return Parent
            End Get
        End Property

        Public Overloads Function Add(item As BarItem) As BarItemLink
            Return Add(item, False)
        End Function

        Public Overloads Function Add(item As BarItem, beginGroup As Boolean) As BarItemLink
            If item Is Nothing Then Throw New ArgumentNullException(NameOf(item))
            Dim link As BarItemLink = item.CreateLink()
            link.BeginGroup = beginGroup
            Add(link)
            Return link
        End Function

        Public Shadows Sub AddRange(items As BarItem())
            For Each it As BarItem In items
                Add(it)
            Next
        End Sub

        Protected Overrides Sub Attach(link As BarItemLink)
            If link Is Nothing Then Throw New ArgumentNullException(NameOf(link))
            link.Collection = Me
            link.Item.AttachLink(link)
        End Sub

        Protected Overrides Sub Detach(link As BarItemLink)
            link.Item.DetachLink(link)
            link.Collection = Nothing
        End Sub

        Protected Overrides Sub OnChanged()
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The manager of whatever shows these links (ribbon, popup menu, status bar, submenu).</summary>
        Friend Function FindManager(depth As Integer) As BarManager
            If depth > 20 Then Return Nothing
            Dim grp As RibbonPageGroup = TryCast(Parent, RibbonPageGroup)
            If grp IsNot Nothing Then
                If grp.Page IsNot Nothing AndAlso grp.Page.Ribbon IsNot Nothing Then Return grp.Page.Ribbon.Manager
                Return Nothing
            End If
            Dim pm As PopupMenu = TryCast(Parent, PopupMenu)
            If pm IsNot Nothing Then
                If pm.Manager IsNot Nothing Then Return pm.Manager
                If pm.Ribbon IsNot Nothing Then Return pm.Ribbon.Manager
                Return Nothing
            End If
            Dim sb As RibbonStatusBar = TryCast(Parent, RibbonStatusBar)
            If sb IsNot Nothing Then Return If(sb.Ribbon IsNot Nothing, sb.Ribbon.Manager, Nothing)
            Dim tb As RibbonQuickAccessToolbar = TryCast(Parent, RibbonQuickAccessToolbar)
            If tb IsNot Nothing Then Return tb.Ribbon.Manager
            Dim container As BarLinkContainerItem = TryCast(Parent, BarLinkContainerItem)
            If container IsNot Nothing Then
                If container.Manager IsNot Nothing Then Return container.Manager
                For Each parentLink As BarItemLink In container.Links
                    If parentLink.Collection IsNot Nothing Then
                        Dim m As BarManager = parentLink.Collection.FindManager(depth + 1)
                        If m IsNot Nothing Then Return m
                    End If
                Next
            End If
            Return Nothing
        End Function
    End Class

    Public Class LinkPersistInfo
        Public Sub New(item As BarItem)
            Me.New(BarLinkUserDefines.None, item, Nothing, False, False, True, 0, Nothing, BarItemPaintStyle.Standard, "", "")
        End Sub

        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.New(BarLinkUserDefines.None, item, Nothing, beginGroup, False, True, 0, Nothing, BarItemPaintStyle.Standard, "", "")
        End Sub

        Public Sub New(userDefine As BarLinkUserDefines, item As BarItem, caption As String)
            Me.New(userDefine, item, caption, False, False, True, 0, Nothing, BarItemPaintStyle.Standard, "", "")
        End Sub

        Public Sub New(userDefine As BarLinkUserDefines, item As BarItem, paintStyle As BarItemPaintStyle)
            Me.New(userDefine, item, Nothing, False, False, True, 0, Nothing, paintStyle, "", "")
        End Sub

        ''' <summary>
        ''' mostRecentlyUsed, width, glyph and dropDownKeyTip are accepted but dropped.
        ''' ApplyPersistInfo therefore applies only the Caption, PaintStyle and KeyTip overrides
        ''' together with BeginGroup and Visible. The DevExpress class keeps these values as
        ''' properties of the persist info.
        ''' </summary>
        Public Sub New(userDefine As BarLinkUserDefines, item As BarItem, caption As String, beginGroup As Boolean,
                       mostRecentlyUsed As Boolean, visible As Boolean, width As Integer, glyph As Image,
                       paintStyle As BarItemPaintStyle, keyTip As String, dropDownKeyTip As String)
            Me.UserDefine = userDefine
            Me.Item = item
            Me.UserCaption = caption
            Me.BeginGroup = beginGroup
            Me.Visible = visible
            Me.PaintStyle = paintStyle
            Me.KeyTip = keyTip
        End Sub

        Public Property Item As BarItem
        Public Property UserDefine As BarLinkUserDefines
        Public Property UserCaption As String
        Public Property BeginGroup As Boolean
        Public Property Visible As Boolean
        Public Property PaintStyle As BarItemPaintStyle
        Public Property KeyTip As String

        Friend Property Applied As Boolean
    End Class

    Public Class LinksInfo
        Inherits RangeCollection(Of LinkPersistInfo)

        Private ReadOnly _owner As BarLinkContainerItem

        Friend Sub New(owner As BarLinkContainerItem)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, info As LinkPersistInfo)
            If Not _owner.IsLoading() Then info.Applied = True
            MyBase.InsertItem(index, info)
        End Sub
    End Class

    ''' <summary>Popup menu of links, shown as a ContextMenuStrip.</summary>
    <ToolboxItem(False)>
    Public Class PopupMenu
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly _itemLinks As BarItemLinkCollection
        Private _strip As ContextMenuStrip

        Public Sub New()
            _itemLinks = New BarItemLinkCollection(Me)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Manager As BarManager
        Public Property Ribbon As RibbonControl

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
            Get
                Return _itemLinks
            End Get
        End Property

        Public ReadOnly Property Visible As Boolean
            Get
                Return _strip IsNot Nothing AndAlso _strip.Visible
            End Get
        End Property

        Public Function AddItem(item As BarItem) As BarItemLink
            Return _itemLinks.Add(item)
        End Function

        Public Sub AddItems(items As BarItem())
            _itemLinks.AddRange(items)
        End Sub

        Public Sub ClearLinks()
            _itemLinks.Clear()
        End Sub

        Public Sub ShowPopup(screenPosition As Point)
            HidePopup()
            _strip = New ContextMenuStrip With {.ShowItemToolTips = True}
            _strip.Items.AddRange(BarMenuBuilder.BuildItems(_itemLinks, GetImages(), 0))
            _strip.Show(screenPosition)
        End Sub

        Public Sub HidePopup()
            If _strip IsNot Nothing Then
                _strip.Close()
                _strip.Dispose()
                _strip = Nothing
            End If
        End Sub

        Friend Function GetImages() As Object
            If Ribbon IsNot Nothing AndAlso Ribbon.Images IsNot Nothing Then Return Ribbon.Images
            If Manager IsNot Nothing Then Return Manager.Images
            Return Nothing
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then HidePopup()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Builds ToolStrip menu entries from links; drop-downs are rebuilt each time they open.</summary>
    Friend Module BarMenuBuilder
        Private Const MaxDepth As Integer = 20

        Friend Function BuildItems(links As BarItemLinkCollection, images As Object, depth As Integer) As ToolStripItem()
            Dim result As New List(Of ToolStripItem)
            For Each link As BarItemLink In links
                Dim item As BarItem = link.Item
                If Not link.Visible OrElse item.Visibility = BarItemVisibility.Never OrElse item.Visibility = BarItemVisibility.OnlyInCustomizing Then Continue For
                If link.BeginGroup AndAlso result.Count > 0 Then result.Add(New ToolStripSeparator())
                result.Add(CreateMenuItem(link, images, depth))
            Next
            Return result.ToArray()
        End Function

        Private Function CreateMenuItem(link As BarItemLink, images As Object, depth As Integer) As ToolStripMenuItem
            Dim item As BarItem = link.Item
            Dim entry As New ToolStripMenuItem(link.Caption)
            entry.Tag = link
            entry.Enabled = item.Enabled
            entry.ToolTipText = item.GetToolTipText()
            entry.Image = item.GetSmallImage(images)
            Dim container As BarLinkContainerItem = TryCast(item, BarLinkContainerItem)
            If container IsNot Nothing Then
                If depth < MaxDepth Then FillOnOpen(entry, Function() BuildItems(container.ItemLinks, images, depth + 1))
            Else
                Dim clicked As BarItemLink = link
                AddHandler entry.Click, Sub(s, e) clicked.PerformClick()
            End If
            Return entry
        End Function

        ''' <summary>Fills the drop-down now and again each time it opens.</summary>
        Friend Sub FillOnOpen(target As ToolStripMenuItem, build As Func(Of ToolStripItem()))
            Refill(target, build)
            AddHandler target.DropDownOpening, Sub(s, e) Refill(target, build)
        End Sub

        Private Sub Refill(target As ToolStripMenuItem, build As Func(Of ToolStripItem()))
            Dim old As New List(Of ToolStripItem)(target.DropDownItems.Cast(Of ToolStripItem)())
            target.DropDownItems.Clear()
            For Each o As ToolStripItem In old
                o.Dispose()
            Next
            Dim items As ToolStripItem() = build()
            If items.Length = 0 Then
                target.DropDownItems.Add(New ToolStripMenuItem("(vacío)") With {.Enabled = False})
            Else
                target.DropDownItems.AddRange(items)
            End If
        End Sub
    End Module

End Namespace
