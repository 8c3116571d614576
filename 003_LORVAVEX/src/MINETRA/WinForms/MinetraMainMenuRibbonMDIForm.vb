Imports System.IO
Imports System.Reflection
Imports DevExpress.XtraBars

Namespace MINETRA.WinForms
    ''' <summary>
    ''' Base of the program's main MDI windows: the ribbon with its application menu and image
    ''' collections, the status bar (form, version, user, project, messages, progress, pending alerts,
    ''' clock), the pop-up alerts, the side toolbar and the re-entrancy guard bEnableEvents. The
    ''' deriving window builds the menus and handles the keys.
    ''' </summary>
    Partial Public Class MinetraMainMenuRibbonMDIForm

        ''' <summary>Re-entrancy guard of the handlers: cleared while one runs, so events its work raises are ignored.</summary>
        Public bEnableEvents As Boolean = True

        Private m_AlertControl As Global.LORVAVEX.MINETRA.WinForms.eBOOK.Controls.CTRL_Alertas

        ''' <summary>Raised when the user asks for the pending alerts (the status bar indicator).</summary>
        Public Event ActivateControl()

        ''' <summary>The alert list the window shows in place of the status bar indicator.</summary>
        Public Property AlertControl As Global.LORVAVEX.MINETRA.WinForms.eBOOK.Controls.CTRL_Alertas
            Get
                Return m_AlertControl
            End Get
            Set(ByVal value As Global.LORVAVEX.MINETRA.WinForms.eBOOK.Controls.CTRL_Alertas)
                m_AlertControl = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ArrangeMdiClient()
            RecognizeUser()
            ShowTime()
            ClockTimer.Enabled = True
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' Docked controls are laid out from the last to the first, so the MDI area (docked Fill) goes
        ''' after every bar, and before the floating controls so that they are drawn over it.
        ''' </summary>
        Private Sub ArrangeMdiClient()
            Dim client As MdiClient = Controls.OfType(Of MdiClient)().FirstOrDefault()
            If client Is Nothing Then Return
            Dim others As List(Of Control) = Controls.Cast(Of Control)().Where(Function(c) c IsNot client).ToList()
            Dim order As New List(Of Control)(others.Where(Function(c) c.Dock = DockStyle.None))
            order.Add(client)
            order.AddRange(others.Where(Function(c) c.Dock <> DockStyle.None))
            For i As Integer = 0 To order.Count - 1
                Controls.SetChildIndex(order(i), i)
            Next
        End Sub

        ''' <summary>Shows the message in the status bar ("" clears it).</summary>
        Public Sub SetProgramMessage(ByVal message As String)
            ProgramMessageBarStaticItem.Caption = If(message, "")
            MainRibbonStatusBar.Update()
        End Sub

        ''' <summary>Shows the signed-in user, the project and the program version in the status bar.</summary>
        Public Sub RecognizeUser()
            Dim user As PROCNASA.Classes.CLS_USUARIO = PROCNASA.GLOBAL.gUsuario
            Dim config As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG
            blblUsuario.Caption = If(user Is Nothing, "", $"{user.Login} - {user.Nombre}")
            blblProyecto.Caption = If(config Is Nothing, "", $"Proyecto: {config.ProjectName}")
            blblVersion.Caption = $"Versión {Me.GetType.Assembly.GetName.Version}"
        End Sub

        ''' <summary>
        ''' Makes the current CONFIG (just switched, perhaps not saved yet) the one in use: the working
        ''' connection strings are taken from it and the status bar is refreshed. CONFIG is not read
        ''' again from its file.
        ''' </summary>
        Public Sub ReloadConfiguration()
            Dim config As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG
            If config Is Nothing Then Return
            config.CONN_STRING_SIST = config.EstuderConnectionString
            config.CONN_STRING_PASS = config.PassConnectionString
            config.CONN_STRING_BOOK = config.SystemConnectionString
            RecognizeUser()
        End Sub

        ''' <summary>Shows the window's image (Appearance.Image, when UseImage is set) centred in the MDI area.</summary>
        Public Sub GetCenterPanelImage()
            BackgroundImage = If(Appearance.Options.UseImage, Appearance.Image, Nothing)
            BackgroundImageLayout = ImageLayout.Center
        End Sub

        ''' <summary>
        ''' After the alert list has acted: the list stays only while it is meant to be shown, and the
        ''' status bar indicator comes back while alerts are pending and the list is hidden.
        ''' </summary>
        Public Sub ActivateButtons()
            If AlertControl Is Nothing Then
                AlertBarStaticItem.Visibility = BarItemVisibility.Never
                Return
            End If
            If Not AlertControl.controlIsVisible Then AlertControl.Visible = False
            Dim Pending As Boolean = AlertControl.Alertas IsNot Nothing AndAlso AlertControl.Alertas.Count > 0
            AlertBarStaticItem.Visibility = If(Pending AndAlso Not AlertControl.Visible, BarItemVisibility.Always, BarItemVisibility.Never)
        End Sub

        Private Sub AlertBarStaticItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AlertBarStaticItem.ItemClick
            RaiseEvent ActivateControl()
        End Sub

        Private Sub ClockTimer_Tick(sender As Object, e As EventArgs) Handles ClockTimer.Tick
            ShowTime()
        End Sub

        Private Sub ShowTime()
            Dim text As String = Now.ToString("dd/MM/yyyy HH:mm")
            If ActualTimeBarStaticItem.Caption <> text Then ActualTimeBarStaticItem.Caption = text
        End Sub

        ''' <summary>
        ''' The assembly version of the program file (a path relative to the working folder or to this
        ''' program's folder); "" when there is no such file or it has no version.
        ''' </summary>
        Public Function GetAssemblyVersion(ByVal fileName As String) As String
            If String.IsNullOrWhiteSpace(fileName) Then Return ""
            Dim candidates As New List(Of String)
            If Path.IsPathRooted(fileName) Then
                candidates.Add(fileName)
            Else
                candidates.Add(Path.Combine(Environment.CurrentDirectory, fileName))
                candidates.Add(Path.Combine(Path.GetDirectoryName(Me.GetType.Assembly.Location), fileName))
            End If
            Dim found As String = candidates.FirstOrDefault(Function(f) File.Exists(f))
            If found Is Nothing Then Return ""
            Try
                Return AssemblyName.GetAssemblyName(found).Version.ToString
            Catch ex As Exception
                Return If(FileVersionInfo.GetVersionInfo(found).FileVersion, "")
            End Try
        End Function
    End Class
End Namespace
