' DevExpress stand-in, not the real library.
' DevExpress.XtraBars.Alerter: AlertControl.Show opens a small borderless topmost window near the
' owner's bottom right corner; clicking it raises AlertClick. It closes itself after AutoFormDelay
' unless its pin button is down.
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraBars.Alerter

    Public Class AlertInfo
        Public Sub New(caption As String, text As String)
            Me.Caption = caption
            Me.Text = text
        End Sub

        Public Sub New(caption As String, text As String, image As Image)
            Me.New(caption, text)
            Me.Image = image
        End Sub

        Public Property Caption As String
        Public Property Text As String
        Public Property Image As Image
        Public Property Tag As Object
    End Class

    Public Class AlertButton
        Public Sub New()
        End Sub

        Public Sub New(image As Image)
            Me.Image = image
        End Sub

        Public Property Name As String = ""
        Public Property Hint As String = ""
        Public Property Image As Image
        Public Property Down As Boolean

        Public Sub SetDown(down As Boolean)
            Me.Down = down
        End Sub
    End Class

    ''' <summary>Custom buttons plus the predefined pin button.</summary>
    Public Class AlertButtonCollection
        Inherits DevExpress.Utils.RangeCollection(Of AlertButton)

        Private ReadOnly _pin As New AlertButton With {.Name = "Pin", .Hint = "Pin"}

        Public ReadOnly Property PinButton As AlertButton
            Get
                Return _pin
            End Get
        End Property
    End Class

    Public Class AlertClickEventArgs
        Inherits EventArgs

        Public Sub New(info As AlertInfo, alertForm As AlertForm)
            Me.Info = info
            Me.AlertForm = alertForm
        End Sub

        Public ReadOnly Property Info As AlertInfo
        Public ReadOnly Property AlertForm As AlertForm
    End Class

    Public Delegate Sub AlertClickEventHandler(sender As Object, e As AlertClickEventArgs)

    Public Class AlertFormLoadEventArgs
        Inherits EventArgs

        Public Sub New(alertForm As AlertForm)
            Me.AlertForm = alertForm
        End Sub

        Public ReadOnly Property AlertForm As AlertForm

        Public ReadOnly Property Buttons As AlertButtonCollection
            Get
                Return AlertForm.Buttons
            End Get
        End Property
    End Class

    Public Delegate Sub AlertFormLoadEventHandler(sender As Object, e As AlertFormLoadEventArgs)

    ''' <summary>The alert window: caption, text, pin and close buttons; a click anywhere else raises AlertClick.</summary>
    Public Class AlertForm
        Inherits Form

        Private ReadOnly _control As AlertControl
        Private ReadOnly _info As AlertInfo
        Private ReadOnly _buttons As New AlertButtonCollection
        Private ReadOnly _timer As New Timer
        Private ReadOnly _pin As Label

        Friend Sub New(control As AlertControl, info As AlertInfo)
            _control = control
            _info = info
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            TopMost = True
            StartPosition = FormStartPosition.Manual
            BackColor = SystemColors.Info
            ForeColor = SystemColors.InfoText
            Padding = New Padding(8)
            Width = 280

            Dim caption As New Label With {.Text = If(info.Caption, ""), .Dock = DockStyle.Top, .AutoSize = False, .Height = 20,
                                           .Font = New Font(Font, FontStyle.Bold)}
            Dim body As New Label With {.Text = If(info.Text, ""), .Dock = DockStyle.Fill, .AutoSize = False}
            Dim buttonsPanel As New FlowLayoutPanel With {.Dock = DockStyle.Right, .Width = 52, .FlowDirection = FlowDirection.RightToLeft}
            Dim closeButton As New Label With {.Text = "x", .Size = New Size(18, 18), .BorderStyle = BorderStyle.FixedSingle,
                                               .TextAlign = ContentAlignment.MiddleCenter, .Margin = New Padding(2), .Cursor = Cursors.Hand}
            _pin = New Label With {.Text = "o", .Size = New Size(18, 18), .BorderStyle = BorderStyle.FixedSingle,
                                   .TextAlign = ContentAlignment.MiddleCenter, .Margin = New Padding(2), .Cursor = Cursors.Hand}
            buttonsPanel.Controls.Add(closeButton)
            buttonsPanel.Controls.Add(_pin)
            Controls.Add(body)
            Controls.Add(buttonsPanel)
            Controls.Add(caption)

            Dim textHeight As Integer = TextRenderer.MeasureText(body.Text, body.Font, New Size(Width - 80, 0), TextFormatFlags.WordBreak).Height
            Height = Math.Max(70, Math.Min(300, textHeight + caption.Height + Padding.Vertical + 8))

            AddHandler closeButton.Click, Sub(s, e) Close()
            AddHandler _pin.Click, Sub(s, e)
                                       _buttons.PinButton.SetDown(Not _buttons.PinButton.Down)
                                       Invalidate()
                                   End Sub
            For Each c As Control In New Control() {Me, caption, body}
                AddHandler c.Click, Sub(s, e) _control.OnAlertClick(Me)
                c.Cursor = Cursors.Hand
            Next

            _timer.Interval = Math.Max(1, control.AutoFormDelay)
            AddHandler _timer.Tick, AddressOf Timer_Tick
        End Sub

        Public ReadOnly Property Info As AlertInfo
            Get
                Return _info
            End Get
        End Property

        Public ReadOnly Property Buttons As AlertButtonCollection
            Get
                Return _buttons
            End Get
        End Property

        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            _control.OnFormLoad(Me)
            _timer.Start()
        End Sub

        Private Sub Timer_Tick(sender As Object, e As EventArgs)
            If _buttons.PinButton.Down Then Return
            _timer.Stop()
            Close()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            _pin.BackColor = If(_buttons.PinButton.Down, SystemColors.Highlight, BackColor)
            _pin.ForeColor = If(_buttons.PinButton.Down, SystemColors.HighlightText, ForeColor)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            _timer.Stop()
            _control.OnFormClosed(Me)
            MyBase.OnFormClosed(e)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    <ToolboxItem(False)>
    Public Class AlertControl
        Inherits Component

        Private ReadOnly _buttons As New AlertButtonCollection
        Private ReadOnly _forms As New List(Of AlertForm)

        Public Event AlertClick As AlertClickEventHandler
        Public Event FormLoad As AlertFormLoadEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Buttons As AlertButtonCollection
            Get
                Return _buttons
            End Get
        End Property

        ''' <summary>
        ''' Only stored, never read: the alert's height is always fitted to its text, between 70 and
        ''' 300 pixels, whatever this holds. In DevExpress this switch decides whether the alert
        ''' window's height adjusts to its text.
        ''' </summary>
        Public Property AutoHeight As Boolean
        ''' <summary>Milliseconds an unpinned alert stays open.</summary>
        Public Property AutoFormDelay As Integer = 7000

        ''' <summary>The alert windows now open.</summary>
        Public ReadOnly Property AlertFormList As List(Of AlertForm)
            Get
                Return New List(Of AlertForm)(_forms)
            End Get
        End Property

        Public Sub Show(owner As Form, caption As String, text As String)
            Show(owner, New AlertInfo(caption, text))
        End Sub

        ''' <summary>Opens an alert window above the owner's bottom right corner (the screen's when no owner), stacked over open ones.</summary>
        Public Sub Show(owner As Form, info As AlertInfo)
            Dim frm As New AlertForm(Me, info)
            ' The stub anchors the alert to the owner's bounds when the owner is visible and not
            ' minimized. It falls back to the primary screen's working area only otherwise.
            ' DevExpress places alert windows by its FormLocation setting, relative to the screen.
            Dim area As Rectangle = If(owner IsNot Nothing AndAlso owner.Visible AndAlso owner.WindowState <> FormWindowState.Minimized,
                                       owner.Bounds, Screen.PrimaryScreen.WorkingArea)
            Dim bottom As Integer = area.Bottom - 10
            For Each open As AlertForm In _forms
                bottom = Math.Min(bottom, open.Top - 4)
            Next
            frm.Location = New Point(area.Right - frm.Width - 10, bottom - frm.Height)
            _forms.Add(frm)
            ' The window appears at once. This stub has no showing effect, while DevExpress
            ' animates alert windows as its FormShowingEffect setting says.
            If owner IsNot Nothing AndAlso owner.Visible Then frm.Show(owner) Else frm.Show()
        End Sub

        Friend Sub OnAlertClick(frm As AlertForm)
            RaiseEvent AlertClick(Me, New AlertClickEventArgs(frm.Info, frm))
        End Sub

        Friend Sub OnFormLoad(frm As AlertForm)
            RaiseEvent FormLoad(Me, New AlertFormLoadEventArgs(frm))
        End Sub

        Friend Sub OnFormClosed(frm As AlertForm)
            _forms.Remove(frm)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                For Each frm As AlertForm In _forms.ToList()
                    frm.Close()
                Next
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
