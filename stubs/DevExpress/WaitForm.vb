' DevExpress stand-in, not the real library.
' DevExpress.XtraWaitForm: ProgressPanel is a Panel with a running marquee bar, a caption and a
' description.
Imports DevExpress.Utils
Imports DevExpress.LookAndFeel

Namespace DevExpress.XtraWaitForm

    Public Class ProgressPanel
        Inherits Panel

        Private ReadOnly _appearance As New AppearanceObject
        Private ReadOnly _appearanceCaption As New AppearanceObject
        Private ReadOnly _appearanceDescription As New AppearanceObject
        ''' <summary>
        ''' The panel only hands this look-and-feel object out through the LookAndFeel property and
        ''' never reads it, so skin or style settings made on it change nothing in this stub.
        ''' DevExpress paints the ProgressPanel according to its look-and-feel.
        ''' </summary>
        Private ReadOnly _lookAndFeel As New UserLookAndFeel
        Private ReadOnly _caption As Label
        Private ReadOnly _description As Label
        Private ReadOnly _bar As ProgressBar

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            _bar = New ProgressBar With {.Style = ProgressBarStyle.Marquee, .Dock = DockStyle.Left, .Width = 40, .MarqueeAnimationSpeed = 40}
            _description = New Label With {.Dock = DockStyle.Fill, .AutoSize = False, .Padding = New Padding(6, 0, 0, 0)}
            _caption = New Label With {.Dock = DockStyle.Top, .AutoSize = False, .Height = 26, .Padding = New Padding(6, 4, 0, 0),
                                       .Text = "Please Wait"}
            _caption.Font = New Font(_caption.Font, FontStyle.Bold)
            _description.Text = "Loading ..."
            Controls.Add(_description)
            Controls.Add(_caption)
            Controls.Add(_bar)
            Size = New Size(246, 66)
            AddHandler _appearance.Changed, Sub(s, e) _appearance.ApplyTo(Me)
            AddHandler _appearanceCaption.Changed, Sub(s, e) _appearanceCaption.ApplyTo(_caption)
            AddHandler _appearanceDescription.Changed, Sub(s, e) _appearanceDescription.ApplyTo(_description)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject
            Get
                Return _appearance
            End Get
        End Property

        Public ReadOnly Property AppearanceCaption As AppearanceObject
            Get
                Return _appearanceCaption
            End Get
        End Property

        Public ReadOnly Property AppearanceDescription As AppearanceObject
            Get
                Return _appearanceDescription
            End Get
        End Property

        Public ReadOnly Property LookAndFeel As UserLookAndFeel
            Get
                Return _lookAndFeel
            End Get
        End Property

        Public Property Caption As String
            Get
                Return _caption.Text
            End Get
            Set(value As String)
                _caption.Text = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _description.Text
            End Get
            Set(value As String)
                _description.Text = value
            End Set
        End Property
    End Class

End Namespace
