' DevExpress stand-in, not the real library.
' DevExpress.XtraNavBar: the nav bar is a Panel. At the top a button expands or collapses the pane;
' when expanded it shows the active group's caption and its links as clickable labels, with the
' other groups' captions at the bottom (clicking one makes it active). Clicking a link raises its
' item's LinkClicked (sender: the NavBarItem).
Imports System.Collections.ObjectModel
Imports DevExpress.Utils
Imports DevExpress.Utils.Controls

Namespace DevExpress.XtraNavBar

    ''' <summary>
    ''' Models nav bar groups, items and the links that place items in groups, and draws the active
    ''' group as ordinary child buttons and labels rebuilt from scratch on each change. Caption,
    ''' hint, visibility, image and collection changes reach NavBarControl.RefreshView through the
    ''' owning nav bar, and RefreshView does nothing while BeginInit calls outnumber EndInit calls.
    ''' A link collection's Attach sets the link's group and registers the link with its item, so an
    ''' item finds its nav bar through any linked group. Clicking a link label calls PerformClick,
    ''' which raises the item's LinkClicked only while the item is enabled. Changing the pane state
    ''' switches the control's width between ExpandedWidth and the narrower width it had before
    ''' expanding.
    ''' </summary>
    Public Enum NavPaneState
        Expanded = 0
        Collapsed = 1
    End Enum

    Public Enum NavBarViewKind
        [Default] = 0
        ExplorerBar = 1
        SideBar = 2
        NavigationPane = 3
    End Enum

    Public Enum NavBarGroupStyle
        [Default] = 0
        LargeIconsList = 1
        SmallIconsList = 2
        LargeIconsText = 3
        SmallIconsText = 4
        ControlContainer = 5
    End Enum

    Public Class NavBarLinkEventArgs
        Inherits EventArgs

        Private ReadOnly _link As NavBarItemLink

        Public Sub New(link As NavBarItemLink)
            _link = link
        End Sub

        Public ReadOnly Property Link As NavBarItemLink
            Get
                Return _link
            End Get
        End Property
    End Class

    Public Delegate Sub NavBarLinkEventHandler(sender As Object, e As NavBarLinkEventArgs)

    Public Class NavBarImageOptions
        Private _largeImageIndex As Integer = -1
        Private _smallImageIndex As Integer = -1
        Private _largeImage As Image
        Private _smallImage As Image

        Friend Event Changed As EventHandler

        Public Property LargeImageIndex As Integer
            Get
                Return _largeImageIndex
            End Get
            Set(value As Integer)
                _largeImageIndex = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SmallImageIndex As Integer
            Get
                Return _smallImageIndex
            End Get
            Set(value As Integer)
                _smallImageIndex = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property LargeImage As Image
            Get
                Return _largeImage
            End Get
            Set(value As Image)
                _largeImage = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _smallImage
            End Get
            Set(value As Image)
                _smallImage = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>Common part of groups and items: caption, hint, images; changes redraw the nav bar.</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public MustInherit Class NavElement
        Inherits Component

        Private _caption As String = ""
        Private _hint As String = ""
        Private _visible As Boolean = True
        Private ReadOnly _imageOptions As New NavBarImageOptions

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

        Public Property Hint As String
            Get
                Return _hint
            End Get
            Set(value As String)
                _hint = If(value, "")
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

        Public Property Name As String = ""
        Public Property Tag As Object

        Public ReadOnly Property ImageOptions As NavBarImageOptions
            Get
                Return _imageOptions
            End Get
        End Property

        Public Property LargeImage As Image
            Get
                Return _imageOptions.LargeImage
            End Get
            Set(value As Image)
                _imageOptions.LargeImage = value
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _imageOptions.SmallImage
            End Get
            Set(value As Image)
                _imageOptions.SmallImage = value
            End Set
        End Property

        Friend MustOverride ReadOnly Property OwnerNavBar As NavBarControl

        Protected Sub OnChanged()
            Dim nb As NavBarControl = OwnerNavBar
            If nb IsNot Nothing Then nb.RefreshView()
        End Sub

        Friend Function GetSmallImage(images As Object) As Image
            If _imageOptions.SmallImage IsNot Nothing Then Return _imageOptions.SmallImage
            Return ImageCollection.GetImage(images, _imageOptions.SmallImageIndex)
        End Function
    End Class

    Public Class NavBarItem
        Inherits NavElement

        Private ReadOnly _links As New List(Of NavBarItemLink)
        Private _enabled As Boolean = True

        Public Event LinkClicked As NavBarLinkEventHandler

        Public Sub New()
        End Sub

        Public Sub New(caption As String)
            Me.Caption = caption
        End Sub

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                OnChanged()
            End Set
        End Property

        ''' <summary>The links that show this item.</summary>
        Public ReadOnly Property Links As ReadOnlyCollection(Of NavBarItemLink)
            Get
                Return _links.AsReadOnly()
            End Get
        End Property

        Friend Property OwnerControl As NavBarControl

        Friend Overrides ReadOnly Property OwnerNavBar As NavBarControl
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl
                For Each l As NavBarItemLink In _links
                    If l.Group IsNot Nothing AndAlso l.Group.NavBar IsNot Nothing Then Return l.Group.NavBar
                Next
                Return Nothing
            End Get
        End Property

        Friend Sub AttachLink(link As NavBarItemLink)
            If Not _links.Contains(link) Then _links.Add(link)
        End Sub

        Friend Sub DetachLink(link As NavBarItemLink)
            _links.Remove(link)
        End Sub

        Friend Sub RaiseLinkClicked(link As NavBarItemLink)
            RaiseEvent LinkClicked(Me, New NavBarLinkEventArgs(link))
        End Sub
    End Class

    Public Class NavBarItemLink
        Private ReadOnly _item As NavBarItem

        Public Sub New(item As NavBarItem)
            If item Is Nothing Then Throw New ArgumentNullException(NameOf(item))
            _item = item
        End Sub

        Public ReadOnly Property Item As NavBarItem
            Get
                Return _item
            End Get
        End Property

        Public ReadOnly Property Caption As String
            Get
                Return _item.Caption
            End Get
        End Property

        Public ReadOnly Property Group As NavBarGroup
            Get
                Return OwnerGroup
            End Get
        End Property

        Friend Property OwnerGroup As NavBarGroup

        ''' <summary>Raises the item's LinkClicked for this link (nothing when the item is disabled).</summary>
        Public Sub PerformClick()
            If _item.Enabled Then _item.RaiseLinkClicked(Me)
        End Sub
    End Class

    Public Class NavBarItemLinkCollection
        Inherits OwnedCollection(Of NavBarItemLink, NavBarGroup)

        Friend Sub New(group As NavBarGroup)
            MyBase.New(group)
        End Sub

        Public Overloads Function Add(item As NavBarItem) As NavBarItemLink
            Dim link As New NavBarItemLink(item)
            Add(link)
            Return link
        End Function

        Protected Overrides Sub Attach(link As NavBarItemLink)
            link.OwnerGroup = Parent
            link.Item.AttachLink(link)
        End Sub

        Protected Overrides Sub Detach(link As NavBarItemLink)
            link.Item.DetachLink(link)
            link.OwnerGroup = Nothing
        End Sub

        Protected Overrides Sub OnChanged()
            Parent.NotifyChanged()
        End Sub
    End Class

    Public Class NavBarGroup
        Inherits NavElement

        Private ReadOnly _itemLinks As NavBarItemLinkCollection
        Private _expanded As Boolean

        Public Sub New()
            _itemLinks = New NavBarItemLinkCollection(Me)
        End Sub

        Public Sub New(caption As String)
            Me.New()
            Me.Caption = caption
        End Sub

        Public ReadOnly Property ItemLinks As NavBarItemLinkCollection
            Get
                Return _itemLinks
            End Get
        End Property

        ''' <summary>
        ''' Expanded only triggers a redraw, and this stub always shows just the active group's
        ''' links, whereas the real control's explorer bar view shows the links of every expanded
        ''' group.
        ''' </summary>
        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
                OnChanged()
            End Set
        End Property

        ''' <summary>
        ''' Stored only, since links are always drawn as small-image labels here, whereas the real
        ''' control lays out a group's links by this style, for example as large icons.
        ''' </summary>
        Public Property GroupStyle As NavBarGroupStyle = NavBarGroupStyle.Default

        Public ReadOnly Property NavBar As NavBarControl
            Get
                Return OwnerControl
            End Get
        End Property

        Friend Property OwnerControl As NavBarControl

        Friend Overrides ReadOnly Property OwnerNavBar As NavBarControl
            Get
                Return OwnerControl
            End Get
        End Property

        ''' <summary>Creates an item (added to the nav bar's Items) and links it into this group.</summary>
        Public Function AddItem() As NavBarItemLink
            Dim item As New NavBarItem()
            If OwnerControl IsNot Nothing Then OwnerControl.Items.Add(item)
            Return _itemLinks.Add(item)
        End Function

        Friend Sub NotifyChanged()
            OnChanged()
        End Sub
    End Class

    Public Class NavBarGroupCollection
        Inherits OwnedCollection(Of NavBarGroup, NavBarControl)

        Friend Sub New(owner As NavBarControl)
            MyBase.New(owner, Sub(g, o) g.OwnerControl = o, Sub(o) o.RefreshView())
        End Sub
    End Class

    Public Class NavItemCollection
        Inherits OwnedCollection(Of NavBarItem, NavBarControl)

        Friend Sub New(owner As NavBarControl)
            MyBase.New(owner, Sub(it, o) it.OwnerControl = o)
        End Sub
    End Class

    ''' <summary>What lies under a point of the nav bar: a link (and its group), a group, or nothing.</summary>
    Public Class NavBarHitInfo
        Friend Sub New(hitPoint As Point, group As NavBarGroup, link As NavBarItemLink)
            Me.HitPoint = hitPoint
            Me.Group = group
            Me.Link = link
        End Sub

        Public ReadOnly Property HitPoint As Point
        Public ReadOnly Property Group As NavBarGroup
        Public ReadOnly Property Link As NavBarItemLink

        Public ReadOnly Property InLink As Boolean
            Get
                Return Link IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property InGroup As Boolean
            Get
                Return Group IsNot Nothing
            End Get
        End Property
    End Class

    Public Class OptionsNavPane
        Private ReadOnly _owner As NavBarControl
        Private _state As NavPaneState = NavPaneState.Expanded
        Private _expandedWidth As Integer = 180

        Friend Sub New(owner As NavBarControl)
            _owner = owner
        End Sub

        Public Property ExpandButtonMode As ExpandButtonMode = ExpandButtonMode.Normal

        Public Property ExpandedWidth As Integer
            Get
                Return _expandedWidth
            End Get
            Set(value As Integer)
                _expandedWidth = value
            End Set
        End Property

        Public Property NavPaneState As NavPaneState
            Get
                Return _state
            End Get
            Set(value As NavPaneState)
                If value = _state Then Return
                _state = value
                _owner.OnPaneStateChanged()
            End Set
        End Property
    End Class

    Public Class NavBarControl
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly _groups As NavBarGroupCollection
        Private ReadOnly _items As NavItemCollection
        Private ReadOnly _optionsNavPane As OptionsNavPane
        Private ReadOnly _toolTip As New ToolTip
        Private _activeGroup As NavBarGroup
        Private _collapsedWidth As Integer = 35
        Private _initCount As Integer
        Private _retired As New List(Of Control)

        Public Sub New()
            _groups = New NavBarGroupCollection(Me)
            _items = New NavItemCollection(Me)
            _optionsNavPane = New OptionsNavPane(Me)
            BorderStyle = BorderStyle.FixedSingle
            RefreshView()
        End Sub

        Public ReadOnly Property Groups As NavBarGroupCollection
            Get
                Return _groups
            End Get
        End Property

        Public ReadOnly Property Items As NavItemCollection
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property OptionsNavPane As OptionsNavPane
            Get
                Return _optionsNavPane
            End Get
        End Property

        ''' <summary>The group whose links are shown; by default the first visible group.</summary>
        Public Property ActiveGroup As NavBarGroup
            Get
                If _activeGroup Is Nothing OrElse Not _groups.Contains(_activeGroup) Then
                    Return _groups.FirstOrDefault(Function(g) g.Visible)
                End If
                Return _activeGroup
            End Get
            Set(value As NavBarGroup)
                _activeGroup = value
                RefreshView()
            End Set
        End Property

        ''' <summary>
        ''' Never read here, because only SmallImages feeds the buttons and labels, whereas the real
        ''' control draws large images from this list in its large-icon styles.
        ''' </summary>
        Public Property LargeImages As Object
        Public Property SmallImages As Object
        Public Property ContentButtonHint As String
        ''' <summary>
        ''' Stored only, so the drawing never changes here, whereas in the real control this chooses
        ''' between the explorer bar, side bar and navigation pane views.
        ''' </summary>
        Public Property PaintStyleKind As NavBarViewKind = NavBarViewKind.Default

        Public Function CalcHitInfo(pt As Point) As NavBarHitInfo
            Dim c As Control = Me
            Dim local As Point = pt
            Do
                Dim hit As Control = Nothing
                For Each child As Control In c.Controls
                    If child.Bounds.Contains(local) Then
                        hit = child
                        Exit For
                    End If
                Next
                If hit Is Nothing Then Exit Do
                local = New Point(local.X - hit.Left, local.Y - hit.Top)
                c = hit
            Loop
            Dim link As NavBarItemLink = Nothing
            Dim group As NavBarGroup = Nothing
            While c IsNot Nothing AndAlso c IsNot Me
                If link Is Nothing AndAlso TypeOf c.Tag Is NavBarItemLink Then link = CType(c.Tag, NavBarItemLink)
                If group Is Nothing AndAlso TypeOf c.Tag Is NavBarGroup Then group = CType(c.Tag, NavBarGroup)
                c = c.Parent
            End While
            If link IsNot Nothing AndAlso group Is Nothing Then group = link.Group
            Return New NavBarHitInfo(pt, group, link)
        End Function

        Friend Sub OnPaneStateChanged()
            If _initCount = 0 Then
                If _optionsNavPane.NavPaneState = NavPaneState.Expanded Then
                    If Width < _optionsNavPane.ExpandedWidth Then _collapsedWidth = Width
                    Width = _optionsNavPane.ExpandedWidth
                Else
                    Width = _collapsedWidth
                End If
            End If
            RefreshView()
        End Sub

        ''' <summary>Rebuilds the child controls from the groups and links.</summary>
        Friend Sub RefreshView()
            If _initCount > 0 Then Return
            SuspendLayout()
            ' Controls of the previous view are disposed one rebuild later: the rebuild may run inside
            ' one of their own click handlers.
            For Each o As Control In _retired
                o.Dispose()
            Next
            _retired = New List(Of Control)(Controls.Cast(Of Control)())
            Controls.Clear()
            Dim expanded As Boolean = _optionsNavPane.NavPaneState = NavPaneState.Expanded
            Dim active As NavBarGroup = ActiveGroup
            ' When collapsed, only the toggle button remains, whereas the real navigation pane
            ' still shows its groups as icons in the narrow strip.
            If expanded AndAlso active IsNot Nothing Then
                Dim content As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .Tag = active}
                Dim linkControls As New List(Of Control)
                For Each link As NavBarItemLink In active.ItemLinks
                    If Not link.Item.Visible Then Continue For
                    linkControls.Add(CreateLinkLabel(link))
                Next
                linkControls.Reverse()
                content.Controls.AddRange(linkControls.ToArray())
                Controls.Add(content)
                Hook(content)
                Dim header As Button = CreateGroupButton(active)
                header.Dock = DockStyle.Top
                header.Font = New Font(Font, FontStyle.Bold)
                Controls.Add(header)
                For Each g As NavBarGroup In _groups
                    If g Is active OrElse Not g.Visible Then Continue For
                    Dim b As Button = CreateGroupButton(g)
                    b.Dock = DockStyle.Bottom
                    Controls.Add(b)
                Next
            End If
            Dim toggle As New Button With {.Dock = DockStyle.Top, .Height = 24, .FlatStyle = FlatStyle.Flat,
                                           .Text = If(expanded, "«", "»")}
            If Not String.IsNullOrEmpty(Text) Then _toolTip.SetToolTip(toggle, Text)
            AddHandler toggle.Click, Sub(s, e)
                                         _optionsNavPane.NavPaneState = If(expanded, NavPaneState.Collapsed, NavPaneState.Expanded)
                                     End Sub
            Controls.Add(toggle)
            Hook(toggle)
            ResumeLayout(True)
        End Sub

        Private Function CreateGroupButton(group As NavBarGroup) As Button
            Dim b As New Button With {.Text = group.Caption, .Tag = group, .Height = 26, .FlatStyle = FlatStyle.Flat,
                                      .TextAlign = ContentAlignment.MiddleLeft, .ImageAlign = ContentAlignment.MiddleLeft,
                                      .TextImageRelation = TextImageRelation.ImageBeforeText,
                                      .Image = group.GetSmallImage(SmallImages)}
            If group.Hint <> "" Then _toolTip.SetToolTip(b, group.Hint)
            Dim g As NavBarGroup = group
            AddHandler b.Click, Sub(s, e) ActiveGroup = g
            Hook(b)
            Return b
        End Function

        Private Function CreateLinkLabel(link As NavBarItemLink) As Label
            Dim lbl As New Label With {.Text = link.Caption, .Tag = link, .Dock = DockStyle.Top, .Height = 24, .AutoSize = False,
                                       .AutoEllipsis = True, .TextAlign = ContentAlignment.MiddleLeft,
                                       .ImageAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(20, 0, 0, 0),
                                       .Image = link.Item.GetSmallImage(SmallImages), .Enabled = link.Item.Enabled,
                                       .Cursor = Cursors.Hand, .ForeColor = SystemColors.HotTrack}
            If lbl.Image IsNot Nothing AndAlso (lbl.Image.Width > 16 OrElse lbl.Image.Height > 16) Then
                lbl.Image = New Bitmap(lbl.Image, New Size(16, 16))
            End If
            If link.Item.Hint <> "" Then _toolTip.SetToolTip(lbl, link.Item.Hint)
            Dim l As NavBarItemLink = link
            AddHandler lbl.MouseClick, Sub(s, e)
                                           If e.Button = MouseButtons.Left Then l.PerformClick()
                                       End Sub
            Hook(lbl)
            Return lbl
        End Function

        ''' <summary>Mouse-up on a child is raised as the nav bar's own MouseUp, in nav bar coordinates.</summary>
        Private Sub Hook(c As Control)
            AddHandler c.MouseUp, Sub(s, e)
                                      Dim src As Control = CType(s, Control)
                                      Dim p As Point = PointToClient(src.PointToScreen(e.Location))
                                      OnMouseUp(New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta))
                                  End Sub
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initCount > 0 Then _initCount -= 1
            If _initCount > 0 Then Return
            If _optionsNavPane.NavPaneState = NavPaneState.Collapsed Then _collapsedWidth = Width
            RefreshView()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                _toolTip.Dispose()
                For Each o As Control In _retired
                    o.Dispose()
                Next
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
