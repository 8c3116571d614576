' DevExpress stand-in, not the real library.
' DevExpress.XtraEditors: XtraForm on Form, editors and containers on the plain WinForms controls.
Imports System.Collections.ObjectModel
Imports DevExpress.Utils
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>Form icon settings of an XtraForm, passed on to the Form.</summary>
    Public Class FormIconOptions
        Private ReadOnly _form As Form

        Friend Sub New(form As Form)
            _form = form
        End Sub

        Public Property Icon As Icon
            Get
                Return _form.Icon
            End Get
            Set(value As Icon)
                If value IsNot Nothing Then _form.Icon = value
            End Set
        End Property

        Public Property ShowIcon As Boolean
            Get
                Return _form.ShowIcon
            End Get
            Set(value As Boolean)
                _form.ShowIcon = value
            End Set
        End Property

        ''' <summary>
        ''' Image is only stored and never reaches the form in this stub, unlike DevExpress, where
        ''' IconOptions.Image is shown as the form's icon.
        ''' </summary>
        Public Property Image As Image
    End Class

    Public Class XtraForm
        Inherits Form

        Private ReadOnly _iconOptions As FormIconOptions
        Private ReadOnly _appearance As New AppearanceObject
        Private ReadOnly _lookAndFeel As New UserLookAndFeel

        Public Sub New()
            _iconOptions = New FormIconOptions(Me)
            AddHandler _appearance.Changed, Sub(s, e) _appearance.ApplyTo(Me)
        End Sub

        Public ReadOnly Property IconOptions As FormIconOptions
            Get
                Return _iconOptions
            End Get
        End Property

        Public ReadOnly Property Appearance As AppearanceObject
            Get
                Return _appearance
            End Get
        End Property

        Public ReadOnly Property LookAndFeel As UserLookAndFeel
            Get
                Return _lookAndFeel
            End Get
        End Property

        ''' <summary>Background image (shown by an MDI parent behind its children).</summary>
        Public Property BackgroundImageStore As Image
            Get
                Return BackgroundImage
            End Get
            Set(value As Image)
                BackgroundImage = value
            End Set
        End Property

        Public Property BackgroundImageLayoutStore As ImageLayout
            Get
                Return BackgroundImageLayout
            End Get
            Set(value As ImageLayout)
                BackgroundImageLayout = value
            End Set
        End Property
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly _appearance As New AppearanceObject
        Private ReadOnly _lookAndFeel As New UserLookAndFeel
        Private _borderStyle As BorderStyles = BorderStyles.Default

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            AddHandler _appearance.Changed, Sub(s, e) _appearance.ApplyTo(Me)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject
            Get
                Return _appearance
            End Get
        End Property

        Public ReadOnly Property LookAndFeel As UserLookAndFeel
            Get
                Return _lookAndFeel
            End Get
        End Property

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyles)
                _borderStyle = value
                ' Every style but NoBorder gives the same single-line border in this stub, unlike
                ' DevExpress, which draws each BorderStyles value in its own way.
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class XtraScrollableControl
        Inherits Panel

        Private ReadOnly _appearance As New AppearanceObject

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            AutoScroll = True
            AddHandler _appearance.Changed, Sub(s, e) _appearance.ApplyTo(Me)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject
            Get
                Return _appearance
            End Get
        End Property
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize

        ''' <summary>
        ''' Nothing ties this object to the group box, so its settings have no effect in this stub,
        ''' unlike DevExpress, where they style the group's caption.
        ''' </summary>
        Private ReadOnly _appearanceCaption As New AppearanceObject

        Public ReadOnly Property AppearanceCaption As AppearanceObject
            Get
                Return _appearanceCaption
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button

        Private ReadOnly _appearance As New AppearanceObject

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            AddHandler _appearance.Changed, Sub(s, e) _appearance.ApplyTo(Me)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject
            Get
                Return _appearance
            End Get
        End Property
    End Class

    Public Class LabelControl
        Inherits Label

        Private ReadOnly _appearance As New AppearanceObject

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            AutoSize = True
            AddHandler _appearance.Changed, Sub(s, e) _appearance.ApplyTo(Me)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject
            Get
                Return _appearance
            End Get
        End Property
    End Class

    ''' <summary>Text editor on a TextBox; Properties.MaxLength is the TextBox's MaxLength.</summary>
    Public Class TextEdit
        Inherits TextBox

        Private ReadOnly _properties As RepositoryItemTextEdit

        Public Sub New()
            _properties = New RepositoryItemTextEdit()
            _properties.OwnerTextBox = Me
        End Sub

        Public ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return _properties
            End Get
        End Property

        ''' <summary>The edited value: the text; Nothing or DBNull give an empty text.</summary>
        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                ' The value is kept only as text, so reading EditValue back gives a string ("" for
                ' Nothing or DBNull), unlike DevExpress, which returns the object that was set.
                Text = If(value Is Nothing OrElse TypeOf value Is DBNull, "", value.ToString())
            End Set
        End Property
    End Class

    ''' <summary>Progress bar on a ProgressBar; Properties.Minimum/Maximum/Step are the bar's.</summary>
    Public Class ProgressBarControl
        Inherits ProgressBar

        Private ReadOnly _properties As RepositoryItemProgressBar

        Public Sub New()
            _properties = New RepositoryItemProgressBar()
            _properties.OwnerBar = Me
        End Sub

        Public ReadOnly Property Properties As RepositoryItemProgressBar
            Get
                Return _properties
            End Get
        End Property

        ''' <summary>Current value, kept between Minimum and Maximum.</summary>
        Public Property Position As Integer
            Get
                Return Value
            End Get
            Set(v As Integer)
                Value = Math.Max(Minimum, Math.Min(Maximum, v))
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(v As Object)
                Dim n As Integer
                If v IsNot Nothing AndAlso Integer.TryParse(v.ToString(), n) Then Position = n
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        [Default] = 0
        NoBorder = 1
        Simple = 2
        Flat = 3
        HotFlat = 4
        UltraFlat = 5
        Style3D = 6
        Office2003 = 7
    End Enum

    Public Enum ButtonPredefines
        Ellipsis = 0
        Glyph = 1
        Close = 2
        Right = 3
        Left = 4
        Up = 5
        Down = 6
        OK = 7
        Plus = 8
        Minus = 9
        Combo = 10
        Delete = 11
        Search = 12
        Clear = 13
    End Enum

    Public Class EditorButton
        Public Sub New()
        End Sub

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        Public Property Kind As ButtonPredefines = ButtonPredefines.Ellipsis
        Public Property Caption As String = ""
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Tag As Object
    End Class

    Public Class EditorButtonCollection
        Inherits RangeCollection(Of EditorButton)
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Editor settings shared by a grid column or bar item; Click is raised by the control that shows it.</summary>
    <ToolboxItem(False)>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String = ""
        Public Property AutoHeight As Boolean = True
        Public Property NullText As String = ""
        Public Property Tag As Object

        Public Event Click As EventHandler

        Friend Sub RaiseClick(sender As Object)
            RaiseEvent Click(sender, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem

        Private _maxLength As Integer

        Friend Property OwnerTextBox As TextBox

        Public Property MaxLength As Integer
            Get
                Return If(OwnerTextBox IsNot Nothing, OwnerTextBox.MaxLength, _maxLength)
            End Get
            Set(value As Integer)
                _maxLength = value
                ' Zero or less caps the TextBox at 32767 characters in this stub, unlike
                ' DevExpress, where a MaxLength of 0 means no limit.
                If OwnerTextBox IsNot Nothing Then OwnerTextBox.MaxLength = If(value <= 0, 32767, value)
            End Set
        End Property
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit

        Private ReadOnly _buttons As New EditorButtonCollection

        Public ReadOnly Property Buttons As EditorButtonCollection
            Get
                Return _buttons
            End Get
        End Property

        Public Property ButtonsStyle As BorderStyles = BorderStyles.Default
    End Class

    ''' <summary>Hyperlink cell editor; a grid shows it as a link and raises Click when the link is clicked.</summary>
    Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemButtonEdit
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        Private _minimum As Integer
        Private _maximum As Integer = 100
        Private _step As Integer = 10

        Friend Property OwnerBar As ProgressBar

        Public Property Minimum As Integer
            Get
                Return If(OwnerBar IsNot Nothing, OwnerBar.Minimum, _minimum)
            End Get
            Set(value As Integer)
                _minimum = value
                If OwnerBar IsNot Nothing Then OwnerBar.Minimum = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return If(OwnerBar IsNot Nothing, OwnerBar.Maximum, _maximum)
            End Get
            Set(value As Integer)
                _maximum = value
                If OwnerBar IsNot Nothing Then OwnerBar.Maximum = value
            End Set
        End Property

        Public Property [Step] As Integer
            Get
                Return If(OwnerBar IsNot Nothing, OwnerBar.Step, _step)
            End Get
            Set(value As Integer)
                _step = value
                If OwnerBar IsNot Nothing Then OwnerBar.Step = value
            End Set
        End Property

        ''' <summary>
        ''' ShowTitle is only stored and no text is drawn on the bar in this stub, unlike
        ''' DevExpress, which shows a title on the bar when it is True.
        ''' </summary>
        Public Property ShowTitle As Boolean
    End Class

    Public Class RepositoryItemCollection
        Inherits RangeCollection(Of RepositoryItem)
    End Class

End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider

    Public Enum ErrorType
        None = 0
        [Default] = 1
        Information = 2
        Warning = 3
        Critical = 4
    End Enum

    ''' <summary>Error provider on the WinForms ErrorProvider.</summary>
    Public Class DXErrorProvider
        Inherits ErrorProvider

        Public Sub New()
        End Sub

        Public Sub New(parentControl As ContainerControl)
            MyBase.New(parentControl)
        End Sub

        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub

        ''' <summary>
        ''' errorType is ignored, so every error shows the same ErrorProvider icon in this stub,
        ''' unlike DevExpress, which picks the icon by ErrorType.
        ''' </summary>
        Public Overloads Sub SetError(control As Control, errorText As String, errorType As ErrorType)
            MyBase.SetError(control, errorText)
        End Sub
    End Class

End Namespace
