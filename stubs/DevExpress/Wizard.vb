' DevExpress stand-in, not the real library.
' DevExpress.XtraWizard: the wizard is a Panel with a header (page title and description), the
' selected page (each page is a Panel) and Back / Next (Finish on the last page) / Cancel buttons.
' Leaving a page raises its PageValidating; when e.Valid is False the wizard stays (showing
' e.ErrorText, if any, in a message box). Finish and Cancel close the hosting form unless cancelled.
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraWizard

    Public Enum Direction
        Forward = 0
        Backward = 1
    End Enum

    Public Class WizardPageValidatingEventArgs
        Inherits EventArgs

        Public Sub New(page As BaseWizardPage, direction As Direction)
            Me.Page = page
            Me.Direction = direction
        End Sub

        Public ReadOnly Property Page As BaseWizardPage
        Public ReadOnly Property Direction As Direction
        Public Property Valid As Boolean = True
        Public Property ErrorText As String = ""
    End Class

    Public Delegate Sub WizardPageValidatingEventHandler(sender As Object, e As WizardPageValidatingEventArgs)

    Public Class WizardPageChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(prevPage As BaseWizardPage, page As BaseWizardPage, direction As Direction)
            Me.PrevPage = prevPage
            Me.Page = page
            Me.Direction = direction
        End Sub

        Public ReadOnly Property PrevPage As BaseWizardPage
        Public Property Page As BaseWizardPage
        Public ReadOnly Property Direction As Direction
    End Class

    Public Delegate Sub WizardPageChangingEventHandler(sender As Object, e As WizardPageChangingEventArgs)

    Public Class WizardPageChangedEventArgs
        Inherits EventArgs

        Public Sub New(prevPage As BaseWizardPage, page As BaseWizardPage, direction As Direction)
            Me.PrevPage = prevPage
            Me.Page = page
            Me.Direction = direction
        End Sub

        Public ReadOnly Property PrevPage As BaseWizardPage
        Public ReadOnly Property Page As BaseWizardPage
        Public ReadOnly Property Direction As Direction
    End Class

    Public Delegate Sub WizardPageChangedEventHandler(sender As Object, e As WizardPageChangedEventArgs)

    Public Class WizardCommandButtonClickEventArgs
        Inherits EventArgs

        Public Sub New(page As BaseWizardPage)
            Me.Page = page
        End Sub

        Public ReadOnly Property Page As BaseWizardPage
        Public Property Handled As Boolean
    End Class

    Public Delegate Sub WizardCommandButtonClickEventHandler(sender As Object, e As WizardCommandButtonClickEventArgs)

    ''' <summary>A wizard page (a Panel). Visible = False leaves the page out of the navigation.</summary>
    <ToolboxItem(False)>
    Public Class BaseWizardPage
        Inherits Panel

        Private _visible As Boolean = True

        Public Event PageValidating As WizardPageValidatingEventHandler

        Public Sub New()
            MyBase.Visible = False
        End Sub

        ''' <summary>Whether the wizard shows this page when paging (not whether it is on screen now).</summary>
        Public Shadows Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
            End Set
        End Property

        Public ReadOnly Property Owner As WizardControl
            Get
                Return TryCast(Parent, WizardControl)
            End Get
        End Property

        Friend Sub SetDisplayed(shown As Boolean)
            MyBase.Visible = shown
        End Sub

        Friend Function RaiseValidating(direction As Direction) As WizardPageValidatingEventArgs
            Dim e As New WizardPageValidatingEventArgs(Me, direction)
            RaiseEvent PageValidating(Me, e)
            Return e
        End Function

        ''' <summary>Header line shown above an interior page.</summary>
        Friend Overridable ReadOnly Property ShowsHeader As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class WizardPage
        Inherits BaseWizardPage

        Public Property DescriptionText As String = ""
    End Class

    ''' <summary>First or last page: shows its title, introduction and proceed texts itself (no header).</summary>
    Public MustInherit Class ExteriorWizardPage
        Inherits BaseWizardPage

        Private ReadOnly _title As Label
        Private ReadOnly _intro As Label
        Private ReadOnly _proceed As Label

        Protected Sub New()
            _proceed = New Label With {.Dock = DockStyle.Bottom, .Height = 30, .AutoSize = False}
            _intro = New Label With {.Dock = DockStyle.Top, .Height = 80, .AutoSize = False}
            _title = New Label With {.Dock = DockStyle.Top, .Height = 44, .AutoSize = False}
            _title.Font = New Font(_title.Font.FontFamily, 14.0!, FontStyle.Bold)
            Padding = New Padding(24, 16, 24, 16)
            Controls.Add(_proceed)
            Controls.Add(_intro)
            Controls.Add(_title)
        End Sub

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                _title.Text = value
            End Set
        End Property

        Public Property ProceedText As String
            Get
                Return _proceed.Text
            End Get
            Set(value As String)
                _proceed.Text = value
            End Set
        End Property

        Protected ReadOnly Property BodyLabel As Label
            Get
                Return _intro
            End Get
        End Property

        Friend Overrides ReadOnly Property ShowsHeader As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class WelcomeWizardPage
        Inherits ExteriorWizardPage

        Public Sub New()
            Text = "Welcome to the Wizard"
            ProceedText = "To continue, click Next"
        End Sub

        Public Property IntroductionText As String
            Get
                Return BodyLabel.Text
            End Get
            Set(value As String)
                BodyLabel.Text = value
            End Set
        End Property
    End Class

    Public Class CompletionWizardPage
        Inherits ExteriorWizardPage

        Public Sub New()
            Text = "Completing the Wizard"
            FinishText = "You have successfully completed the Wizard"
            ProceedText = "To close this wizard, click Finish"
        End Sub

        Public Property FinishText As String
            Get
                Return BodyLabel.Text
            End Get
            Set(value As String)
                BodyLabel.Text = value
            End Set
        End Property
    End Class

    Public Class WizardPageCollection
        Inherits DevExpress.Utils.RangeCollection(Of BaseWizardPage)

        Private ReadOnly _owner As WizardControl

        Friend Sub New(owner As WizardControl)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, page As BaseWizardPage)
            MyBase.InsertItem(index, page)
            If Not _owner.Controls.Contains(page) Then _owner.Controls.Add(page)
            _owner.UpdateView()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _owner.UpdateView()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.UpdateView()
        End Sub
    End Class

    Public Class WizardControl
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly _pages As WizardPageCollection
        Private ReadOnly _header As Panel
        Private ReadOnly _headerTitle As Label
        Private ReadOnly _headerDescription As Label
        Private ReadOnly _headerPicture As PictureBox
        Private ReadOnly _footer As Panel
        Private ReadOnly _backButton As Button
        Private ReadOnly _nextButton As Button
        Private ReadOnly _cancelButton As Button
        Private _selectedPage As BaseWizardPage
        Private _previousText As String = "< &Back"
        Private _nextText As String = "&Next >"
        Private _finishText As String = "&Finish"
        Private _cancelText As String = "Cancel"
        Private _initCount As Integer

        Public Event SelectedPageChanging As WizardPageChangingEventHandler
        Public Event SelectedPageChanged As WizardPageChangedEventHandler
        Public Event NextClick As WizardCommandButtonClickEventHandler
        Public Event PrevClick As WizardCommandButtonClickEventHandler
        Public Event FinishClick As CancelEventHandler
        Public Event CancelClick As CancelEventHandler

        Public Sub New()
            _pages = New WizardPageCollection(Me)

            _headerPicture = New PictureBox With {.Dock = DockStyle.Right, .Width = 64, .SizeMode = PictureBoxSizeMode.Zoom}
            _headerDescription = New Label With {.Dock = DockStyle.Fill, .AutoSize = False, .Padding = New Padding(24, 2, 0, 0)}
            _headerTitle = New Label With {.Dock = DockStyle.Top, .Height = 24, .AutoSize = False, .Padding = New Padding(8, 6, 0, 0)}
            _headerTitle.Font = New Font(_headerTitle.Font, FontStyle.Bold)
            _header = New Panel With {.Dock = DockStyle.Top, .Height = 64, .BackColor = SystemColors.Window}
            _header.Controls.Add(_headerDescription)
            _header.Controls.Add(_headerPicture)
            _header.Controls.Add(_headerTitle)

            _cancelButton = New Button With {.Size = New Size(88, 26), .Anchor = AnchorStyles.Right Or AnchorStyles.Top}
            _nextButton = New Button With {.Size = New Size(88, 26), .Anchor = AnchorStyles.Right Or AnchorStyles.Top}
            _backButton = New Button With {.Size = New Size(88, 26), .Anchor = AnchorStyles.Right Or AnchorStyles.Top}
            _footer = New Panel With {.Dock = DockStyle.Bottom, .Height = 44}
            _footer.Controls.Add(_cancelButton)
            _footer.Controls.Add(_nextButton)
            _footer.Controls.Add(_backButton)
            AddHandler _footer.Resize, Sub(s, e) PlaceButtons()
            AddHandler _backButton.Click, Sub(s, e) Back()
            AddHandler _nextButton.Click, Sub(s, e) [Next]()
            AddHandler _cancelButton.Click, Sub(s, e) Cancel()

            Controls.Add(_footer)
            Controls.Add(_header)
            PlaceButtons()
            UpdateView()
        End Sub

        Public ReadOnly Property Pages As WizardPageCollection
            Get
                Return _pages
            End Get
        End Property

        Public Property PreviousText As String
            Get
                Return _previousText
            End Get
            Set(value As String)
                _previousText = value
                UpdateView()
            End Set
        End Property

        Public Property NextText As String
            Get
                Return _nextText
            End Get
            Set(value As String)
                _nextText = value
                UpdateView()
            End Set
        End Property

        Public Property FinishText As String
            Get
                Return _finishText
            End Get
            Set(value As String)
                _finishText = value
                UpdateView()
            End Set
        End Property

        Public Property CancelText As String
            Get
                Return _cancelText
            End Get
            Set(value As String)
                _cancelText = value
                UpdateView()
            End Set
        End Property

        ''' <summary>
        ''' HelpText is only stored. This stub never builds or shows a Help button, whereas the
        ''' DevExpress wizard can show a Help button that carries this text.
        ''' </summary>
        Public Property HelpText As String = "&Help"

        Public Property HeaderImage As Image
            Get
                Return _headerPicture.Image
            End Get
            Set(value As Image)
                _headerPicture.Image = value
            End Set
        End Property

        ''' <summary>
        ''' Image and ImageLayout are only stored and are never drawn in this stub. DevExpress draws
        ''' the wizard's image on its welcome and completion pages, arranged according to
        ''' ImageLayout.
        ''' </summary>
        Public Property Image As Image
        Public Property ImageLayout As ImageLayout = ImageLayout.None

        ''' <summary>The page shown; setting it pages there without validation.</summary>
        Public Property SelectedPage As BaseWizardPage
            Get
                Return _selectedPage
            End Get
            Set(value As BaseWizardPage)
                If value Is _selectedPage Then Return
                Dim dir As Direction = If(_pages.IndexOf(value) < _pages.IndexOf(_selectedPage), Direction.Backward, Direction.Forward)
                ChangePage(value, dir)
            End Set
        End Property

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim page As BaseWizardPage = TryCast(e.Control, BaseWizardPage)
            If page IsNot Nothing Then
                page.Dock = DockStyle.Fill
                page.BringToFront()
                page.SetDisplayed(page Is _selectedPage)
            End If
        End Sub

        ''' <summary>Next button: validate this page, then go to the next visible page, or finish on the last one.</summary>
        Private Sub [Next]()
            Dim current As BaseWizardPage = _selectedPage
            If current Is Nothing Then Return
            Dim cmd As New WizardCommandButtonClickEventArgs(current)
            RaiseEvent NextClick(Me, cmd)
            If cmd.Handled OrElse IsDisposed Then Return
            If Not ValidatePage(current, Direction.Forward) Then Return
            Dim target As BaseWizardPage = FindVisible(_pages.IndexOf(current) + 1, 1)
            If target Is Nothing Then
                Dim e As New CancelEventArgs
                RaiseEvent FinishClick(Me, e)
                If Not e.Cancel AndAlso Not IsDisposed Then CloseHost()
            Else
                ChangePage(target, Direction.Forward)
            End If
        End Sub

        Private Sub Back()
            Dim current As BaseWizardPage = _selectedPage
            If current Is Nothing Then Return
            Dim cmd As New WizardCommandButtonClickEventArgs(current)
            RaiseEvent PrevClick(Me, cmd)
            If cmd.Handled OrElse IsDisposed Then Return
            If Not ValidatePage(current, Direction.Backward) Then Return
            Dim target As BaseWizardPage = FindVisible(_pages.IndexOf(current) - 1, -1)
            If target IsNot Nothing Then ChangePage(target, Direction.Backward)
        End Sub

        Private Sub Cancel()
            Dim e As New CancelEventArgs
            RaiseEvent CancelClick(Me, e)
            If Not e.Cancel AndAlso Not IsDisposed Then CloseHost()
        End Sub

        Private Sub CloseHost()
            Dim host As Form = FindForm()
            If host IsNot Nothing Then host.Close()
        End Sub

        ''' <summary>Raises PageValidating; False (after showing ErrorText) keeps the wizard on the page.</summary>
        Private Function ValidatePage(page As BaseWizardPage, dir As Direction) As Boolean
            Dim e As WizardPageValidatingEventArgs = page.RaiseValidating(dir)
            If IsDisposed Then Return False
            If Not e.Valid Then
                If Not String.IsNullOrEmpty(e.ErrorText) Then MessageBox.Show(e.ErrorText, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Return True
        End Function

        Private Function FindVisible(start As Integer, stepBy As Integer) As BaseWizardPage
            Dim i As Integer = start
            While i >= 0 AndAlso i < _pages.Count
                If _pages(i).Visible Then Return _pages(i)
                i += stepBy
            End While
            Return Nothing
        End Function

        Private Sub ChangePage(target As BaseWizardPage, dir As Direction)
            Dim prev As BaseWizardPage = _selectedPage
            Dim changing As New WizardPageChangingEventArgs(prev, target, dir)
            RaiseEvent SelectedPageChanging(Me, changing)
            If changing.Cancel OrElse IsDisposed Then Return
            _selectedPage = changing.Page
            UpdateView()
            RaiseEvent SelectedPageChanged(Me, New WizardPageChangedEventArgs(prev, _selectedPage, dir))
        End Sub

        ''' <summary>Shows the selected page (the first visible one when none) and sets header and buttons.</summary>
        Friend Sub UpdateView()
            If _initCount > 0 OrElse _pages Is Nothing OrElse _nextButton Is Nothing Then Return
            If _selectedPage Is Nothing OrElse Not _pages.Contains(_selectedPage) Then _selectedPage = FindVisible(0, 1)
            For Each c As Control In Controls
                Dim p As BaseWizardPage = TryCast(c, BaseWizardPage)
                If p IsNot Nothing Then p.SetDisplayed(p Is _selectedPage)
            Next
            Dim index As Integer = _pages.IndexOf(_selectedPage)
            Dim isLast As Boolean = _selectedPage IsNot Nothing AndAlso FindVisible(index + 1, 1) Is Nothing
            _header.Visible = _selectedPage IsNot Nothing AndAlso _selectedPage.ShowsHeader
            If _selectedPage IsNot Nothing Then
                _headerTitle.Text = _selectedPage.Text
                Dim wp As WizardPage = TryCast(_selectedPage, WizardPage)
                _headerDescription.Text = If(wp IsNot Nothing, wp.DescriptionText, "")
            End If
            _backButton.Text = _previousText
            _nextButton.Text = If(isLast, _finishText, _nextText)
            _cancelButton.Text = _cancelText
            _backButton.Enabled = _selectedPage IsNot Nothing AndAlso FindVisible(index - 1, -1) IsNot Nothing
            _nextButton.Enabled = _selectedPage IsNot Nothing
        End Sub

        Private Sub PlaceButtons()
            Dim x As Integer = _footer.ClientSize.Width - 10
            For Each b As Button In New Button() {_cancelButton, _nextButton, _backButton}
                x -= b.Width
                b.Location = New Point(x, 9)
                x -= If(b Is _cancelButton, 12, 4)
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initCount > 0 Then _initCount -= 1
            UpdateView()
        End Sub
    End Class

End Namespace
