' DevExpress stand-in, not the real library.
' DevExpress.Utils: DefaultBoolean, appearance holders, image collections and super tooltips.
Imports System.Collections.ObjectModel

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    ''' <summary>Colours, font and image of a control; applied to the owner when the matching Use flag is set.</summary>
    Public Class AppearanceObject
        Private _backColor As Color = Color.Empty
        Private _foreColor As Color = Color.Empty
        Private _font As Font
        Private _image As Image
        Private ReadOnly _options As AppearanceOptions

        Public Event Changed As EventHandler

        Public Sub New()
            _options = New AppearanceOptions(Me)
        End Sub

        Public ReadOnly Property Options As AppearanceOptions
            Get
                Return _options
            End Get
        End Property

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                OnChanged()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value
                OnChanged()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                OnChanged()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                OnChanged()
            End Set
        End Property

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Copies the values whose Use flag is set onto a control.</summary>
        Friend Sub ApplyTo(target As Control)
            If _options.UseBackColor AndAlso Not _backColor.IsEmpty Then target.BackColor = _backColor
            If _options.UseForeColor AndAlso Not _foreColor.IsEmpty Then target.ForeColor = _foreColor
            If _options.UseFont AndAlso _font IsNot Nothing Then target.Font = _font
        End Sub
    End Class

    Public Class AppearanceOptions
        Private ReadOnly _owner As AppearanceObject
        Private _useBackColor, _useForeColor, _useFont, _useImage, _useTextOptions As Boolean

        Friend Sub New(owner As AppearanceObject)
            _owner = owner
        End Sub

        Public Property UseBackColor As Boolean
            Get
                Return _useBackColor
            End Get
            Set(value As Boolean)
                _useBackColor = value
                _owner.OnChanged()
            End Set
        End Property

        Public Property UseForeColor As Boolean
            Get
                Return _useForeColor
            End Get
            Set(value As Boolean)
                _useForeColor = value
                _owner.OnChanged()
            End Set
        End Property

        Public Property UseFont As Boolean
            Get
                Return _useFont
            End Get
            Set(value As Boolean)
                _useFont = value
                _owner.OnChanged()
            End Set
        End Property

        Public Property UseImage As Boolean
            Get
                Return _useImage
            End Get
            Set(value As Boolean)
                _useImage = value
                _owner.OnChanged()
            End Set
        End Property

        Public Property UseTextOptions As Boolean
            Get
                Return _useTextOptions
            End Get
            Set(value As Boolean)
                _useTextOptions = value
                _owner.OnChanged()
            End Set
        End Property
    End Class

    ''' <summary>An image given directly or by index into an image list.</summary>
    Public Class ImageOptions
        Private _image As Image
        Private _imageIndex As Integer = -1

        Public Event Changed As EventHandler

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                OnChanged()
            End Set
        End Property

        Public Property ImageIndex As Integer
            Get
                Return _imageIndex
            End Get
            Set(value As Integer)
                _imageIndex = value
                OnChanged()
            End Set
        End Property

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Serialized image list that designers read from resources into ImageCollection.ImageStream.</summary>
    <Serializable>
    Public Class ImageCollectionStreamer
        Private ReadOnly _images As New List(Of Image)

        Public Sub New()
        End Sub

        Public Sub New(images As IEnumerable(Of Image))
            If images IsNot Nothing Then _images.AddRange(images)
        End Sub

        Public ReadOnly Property Images As List(Of Image)
            Get
                Return _images
            End Get
        End Property
    End Class

    ''' <summary>Images of an ImageCollection with their key names.</summary>
    Public Class ImageCollectionImages
        Implements IEnumerable(Of Image)

        Private ReadOnly _owner As ImageCollection
        Private ReadOnly _images As New List(Of Image)
        Private ReadOnly _keys As New List(Of String)

        Friend Sub New(owner As ImageCollection)
            _owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _images.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Image
            Get
                Return _images(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(key As String) As Image
            Get
                Dim i As Integer = _keys.IndexOf(key)
                Return If(i >= 0, _images(i), Nothing)
            End Get
        End Property

        Public ReadOnly Property Keys As List(Of String)
            Get
                Return New List(Of String)(_keys)
            End Get
        End Property

        Public Function Add(image As Image) As Integer
            Return Add(image, "")
        End Function

        Public Function Add(image As Image, key As String) As Integer
            _images.Add(image)
            _keys.Add(If(key, ""))
            Return _images.Count - 1
        End Function

        ''' <summary>
        ''' Names the image at index. When the stream held fewer images (placeholder resources), blank
        ''' images of ImageSize fill the gap so the designer's indices stay valid.
        ''' </summary>
        Public Sub SetKeyName(index As Integer, name As String)
            While _images.Count <= index
                Add(New Bitmap(Math.Max(1, _owner.ImageSize.Width), Math.Max(1, _owner.ImageSize.Height)))
            End While
            _keys(index) = If(name, "")
        End Sub

        Public Function IndexOf(image As Image) As Integer
            Return _images.IndexOf(image)
        End Function

        Public Sub Clear()
            _images.Clear()
            _keys.Clear()
        End Sub

        Public Sub RemoveAt(index As Integer)
            _images.RemoveAt(index)
            _keys.RemoveAt(index)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Image) Implements IEnumerable(Of Image).GetEnumerator
            Return _images.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _images.GetEnumerator()
        End Function
    End Class

    ''' <summary>A list of images used by menus, nav bars and ribbons through image indices.</summary>
    <ToolboxItem(False)>
    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly _images As ImageCollectionImages
        Private _imageSize As New Size(16, 16)

        Public Sub New()
            _images = New ImageCollectionImages(Me)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property ImageSize As Size
            Get
                Return _imageSize
            End Get
            Set(value As Size)
                _imageSize = value
            End Set
        End Property

        Public ReadOnly Property Images As ImageCollectionImages
            Get
                Return _images
            End Get
        End Property

        ''' <summary>Reading gives the current images; writing a streamer replaces them, Nothing keeps them.</summary>
        Public Property ImageStream As ImageCollectionStreamer
            Get
                Return New ImageCollectionStreamer(_images)
            End Get
            Set(value As ImageCollectionStreamer)
                If value Is Nothing Then Return
                _images.Clear()
                For Each img As Image In value.Images
                    _images.Add(img)
                Next
            End Set
        End Property

        Public Sub AddImage(image As Image)
            _images.Add(image)
        End Sub

        Public Sub AddImage(image As Image, key As String)
            _images.Add(image, key)
        End Sub

        ''' <summary>
        ''' Both ISupportInitialize methods are empty in this stub, so images set between BeginInit
        ''' and EndInit take effect immediately.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>The image at index of an ImageCollection (or ImageList) given as Object; Nothing when out of range.</summary>
        Friend Shared Function GetImage(images As Object, index As Integer) As Image
            If index < 0 OrElse images Is Nothing Then Return Nothing
            Dim ic As ImageCollection = TryCast(images, ImageCollection)
            If ic IsNot Nothing Then Return If(index < ic.Images.Count, ic.Images(index), Nothing)
            Dim il As ImageList = TryCast(images, ImageList)
            If il IsNot Nothing Then Return If(index < il.Images.Count, il.Images(index), Nothing)
            Return Nothing
        End Function
    End Class

    Public MustInherit Class BaseToolTipItem
        Public Property LeftIndent As Integer
    End Class

    Public Class ToolTipItem
        Inherits BaseToolTipItem
        Public Property Text As String = ""
        Public Property Image As Image
    End Class

    Public Class ToolTipTitleItem
        Inherits ToolTipItem
    End Class

    Public Class ToolTipSeparatorItem
        Inherits BaseToolTipItem
    End Class

    Public Class ToolTipItemCollection
        Inherits Collection(Of BaseToolTipItem)
    End Class

    Public Class ToolTipSetupItem
        Public Property Text As String = ""
        Public Property Image As Image
    End Class

    Public Class SuperToolTipSetupArgs
        Public ReadOnly Property Title As New ToolTipSetupItem
        Public ReadOnly Property Contents As New ToolTipSetupItem
        Public ReadOnly Property Footer As New ToolTipSetupItem
        Public Property ShowFooterSeparator As Boolean
        ''' <summary>
        ''' Setup and GetText ignore this flag, so markup in the texts is kept as plain characters;
        ''' DevExpress uses it to decide whether tooltip text is rendered as HTML.
        ''' </summary>
        Public Property AllowHtmlText As DefaultBoolean = DefaultBoolean.Default
    End Class

    ''' <summary>Rich tooltip; shown here as plain text, one line per item.</summary>
    Public Class SuperToolTip
        Private ReadOnly _items As New ToolTipItemCollection

        Public ReadOnly Property Items As ToolTipItemCollection
            Get
                Return _items
            End Get
        End Property

        Public Sub Setup(args As SuperToolTipSetupArgs)
            _items.Clear()
            If args Is Nothing Then Return
            If Not String.IsNullOrEmpty(args.Title.Text) Then _items.Add(New ToolTipTitleItem With {.Text = args.Title.Text, .Image = args.Title.Image})
            If Not String.IsNullOrEmpty(args.Contents.Text) Then _items.Add(New ToolTipItem With {.Text = args.Contents.Text, .Image = args.Contents.Image})
            If args.ShowFooterSeparator Then _items.Add(New ToolTipSeparatorItem)
            If Not String.IsNullOrEmpty(args.Footer.Text) Then _items.Add(New ToolTipTitleItem With {.Text = args.Footer.Text, .Image = args.Footer.Image})
        End Sub

        ''' <summary>The item texts joined by line breaks (a separator gives an empty line).</summary>
        Public Function GetText() As String
            Dim lines As New List(Of String)
            For Each it As BaseToolTipItem In _items
                Dim ti As ToolTipItem = TryCast(it, ToolTipItem)
                If ti IsNot Nothing Then
                    If Not String.IsNullOrEmpty(ti.Text) Then lines.Add(ti.Text)
                ElseIf lines.Count > 0 Then
                    lines.Add("")
                End If
            Next
            Return String.Join(vbCrLf, lines).Trim()
        End Function

        Public Overrides Function ToString() As String
            Return GetText()
        End Function
    End Class

    ''' <summary>Collection(Of T) with the AddRange the designers call.</summary>
    Public Class RangeCollection(Of T)
        Inherits Collection(Of T)

        Public Sub AddRange(items As T())
            For Each it As T In items
                Add(it)
            Next
        End Sub
    End Class

    ''' <summary>Collection whose items belong to an owner: Attach on insert or set, Detach on remove, set or clear, then OnChanged tells the owner.
    ''' By default Attach and Detach call setOwner with the owner or Nothing, and OnChanged calls changed.</summary>
    Public MustInherit Class OwnedCollection(Of TItem, TOwner)
        Inherits RangeCollection(Of TItem)

        Private ReadOnly _parent As TOwner
        Private ReadOnly _setOwner As Action(Of TItem, TOwner)
        Private ReadOnly _changed As Action(Of TOwner)

        Protected Sub New(parent As TOwner, Optional setOwner As Action(Of TItem, TOwner) = Nothing, Optional changed As Action(Of TOwner) = Nothing)
            _parent = parent
            _setOwner = setOwner
            _changed = changed
        End Sub

        Friend ReadOnly Property Parent As TOwner
            Get
                Return _parent
            End Get
        End Property

        Protected Overridable Sub Attach(item As TItem)
            _setOwner(item, _parent)
        End Sub

        Protected Overridable Sub Detach(item As TItem)
            _setOwner(item, Nothing)
        End Sub

        Protected Overridable Sub OnChanged()
            If _changed IsNot Nothing Then _changed(_parent)
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As TItem)
            Attach(item)
            MyBase.InsertItem(index, item)
            OnChanged()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As TItem)
            Detach(Me(index))
            Attach(item)
            MyBase.SetItem(index, item)
            OnChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Detach(Me(index))
            MyBase.RemoveItem(index)
            OnChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each it As TItem In Me
                Detach(it)
            Next
            MyBase.ClearItems()
            OnChanged()
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Controls
    Public Enum ExpandButtonMode
        Normal = 0
        Inverted = 1
    End Enum
End Namespace
