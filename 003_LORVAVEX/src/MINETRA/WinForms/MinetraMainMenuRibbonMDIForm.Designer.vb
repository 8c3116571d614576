Namespace MINETRA.WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MinetraMainMenuRibbonMDIForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.MainApplicationMenu = New DevExpress.XtraBars.Ribbon.ApplicationMenu(Me.components)
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SmallImageStatus = New DevExpress.Utils.ImageCollection(Me.components)
        Me.MainDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.MainAlertControl = New DevExpress.XtraBars.Alerter.AlertControl(Me.components)
        Me.MainRibbonStatusBar = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.blblForma = New DevExpress.XtraBars.BarStaticItem()
        Me.blblVersion = New DevExpress.XtraBars.BarStaticItem()
        Me.blblUsuario = New DevExpress.XtraBars.BarStaticItem()
        Me.blblProyecto = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgramMessageBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.MailboxBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.FlagsBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ProgressBarEditItem = New DevExpress.XtraBars.BarEditItem()
        Me.ProgressRepositoryItemProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.AlertBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.ActualTimeBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
        Me.XtraMinetraToolBar1 = New LORVAVEX.MINETRA.WinForms.XtraMinetraToolBar()
        Me.ClockTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonDropDownControl = Me.MainApplicationMenu
        Me.RibbonControl.Images = Me.SmallImageStatus
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.blblForma, Me.blblVersion, Me.blblUsuario, Me.blblProyecto, Me.ProgramMessageBarStaticItem, Me.MailboxBarStaticItem, Me.FlagsBarStaticItem, Me.ProgressBarEditItem, Me.AlertBarStaticItem, Me.ActualTimeBarStaticItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Name = "RibbonControl"
        Me.RibbonControl.StatusBar = Me.MainRibbonStatusBar
        '
        'MainApplicationMenu
        '
        Me.MainApplicationMenu.Name = "MainApplicationMenu"
        Me.MainApplicationMenu.Ribbon = Me.RibbonControl
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageSize = New System.Drawing.Size(16, 16)
        '
        'MainDefaultLookAndFeel
        '
        Me.MainDefaultLookAndFeel.LookAndFeel.SkinName = "DevExpress Style"
        '
        'MainRibbonStatusBar
        '
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.blblForma)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.blblVersion)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.blblUsuario)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.blblProyecto)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.ProgramMessageBarStaticItem)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.MailboxBarStaticItem)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.FlagsBarStaticItem)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.ProgressBarEditItem)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.AlertBarStaticItem)
        Me.MainRibbonStatusBar.ItemLinks.Add(Me.ActualTimeBarStaticItem)
        Me.MainRibbonStatusBar.Name = "MainRibbonStatusBar"
        '
        'blblForma
        '
        Me.blblForma.Id = 1
        Me.blblForma.ImageOptions.ImageIndex = 2
        Me.blblForma.Name = "blblForma"
        '
        'blblVersion
        '
        Me.blblVersion.Id = 2
        Me.blblVersion.ImageOptions.ImageIndex = 1
        Me.blblVersion.Name = "blblVersion"
        '
        'blblUsuario
        '
        Me.blblUsuario.Id = 3
        Me.blblUsuario.ImageOptions.ImageIndex = 0
        Me.blblUsuario.Name = "blblUsuario"
        '
        'blblProyecto
        '
        Me.blblProyecto.Id = 4
        Me.blblProyecto.Name = "blblProyecto"
        '
        'ProgramMessageBarStaticItem
        '
        Me.ProgramMessageBarStaticItem.Id = 5
        Me.ProgramMessageBarStaticItem.ImageOptions.ImageIndex = 4
        Me.ProgramMessageBarStaticItem.Name = "ProgramMessageBarStaticItem"
        '
        'MailboxBarStaticItem
        '
        Me.MailboxBarStaticItem.Id = 6
        Me.MailboxBarStaticItem.ImageOptions.ImageIndex = 5
        Me.MailboxBarStaticItem.Name = "MailboxBarStaticItem"
        Me.MailboxBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'FlagsBarStaticItem
        '
        Me.FlagsBarStaticItem.Id = 7
        Me.FlagsBarStaticItem.ImageOptions.ImageIndex = 6
        Me.FlagsBarStaticItem.Name = "FlagsBarStaticItem"
        Me.FlagsBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ProgressBarEditItem
        '
        Me.ProgressBarEditItem.Edit = Me.ProgressRepositoryItemProgressBar
        Me.ProgressBarEditItem.EditWidth = 120
        Me.ProgressBarEditItem.Id = 8
        Me.ProgressBarEditItem.Name = "ProgressBarEditItem"
        Me.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ProgressRepositoryItemProgressBar
        '
        Me.ProgressRepositoryItemProgressBar.Name = "ProgressRepositoryItemProgressBar"
        '
        'AlertBarStaticItem
        '
        Me.AlertBarStaticItem.Caption = "Alertas pendientes"
        Me.AlertBarStaticItem.Hint = "Mostrar las alertas pendientes"
        Me.AlertBarStaticItem.Id = 9
        Me.AlertBarStaticItem.ImageOptions.ImageIndex = 3
        Me.AlertBarStaticItem.Name = "AlertBarStaticItem"
        Me.AlertBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ActualTimeBarStaticItem
        '
        Me.ActualTimeBarStaticItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ActualTimeBarStaticItem.Id = 10
        Me.ActualTimeBarStaticItem.Name = "ActualTimeBarStaticItem"
        '
        'XtraMinetraToolBar1
        '
        Me.XtraMinetraToolBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.XtraMinetraToolBar1.Name = "XtraMinetraToolBar1"
        Me.XtraMinetraToolBar1.TabIndex = 2
        '
        'ClockTimer
        '
        Me.ClockTimer.Interval = 1000
        '
        'MinetraMainMenuRibbonMDIForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(902, 420)
        Me.IsMdiContainer = True
        Me.Controls.Add(Me.XtraMinetraToolBar1)
        Me.Controls.Add(Me.RibbonControl)
        Me.Controls.Add(Me.MainRibbonStatusBar)
        Me.KeyPreview = True
        Me.Name = "MinetraMainMenuRibbonMDIForm"
        Me.Ribbon = Me.RibbonControl
        Me.StatusBar = Me.MainRibbonStatusBar
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Friend WithEvents MainApplicationMenu As DevExpress.XtraBars.Ribbon.ApplicationMenu
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents SmallImageStatus As DevExpress.Utils.ImageCollection
    Friend WithEvents MainDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents MainAlertControl As DevExpress.XtraBars.Alerter.AlertControl
    Friend WithEvents MainRibbonStatusBar As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Friend WithEvents blblForma As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents blblVersion As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents blblUsuario As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents blblProyecto As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ProgramMessageBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents MailboxBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents FlagsBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ProgressBarEditItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents ProgressRepositoryItemProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents AlertBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ActualTimeBarStaticItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents XtraMinetraToolBar1 As LORVAVEX.MINETRA.WinForms.XtraMinetraToolBar
    Friend WithEvents ClockTimer As System.Windows.Forms.Timer
End Class
End Namespace
