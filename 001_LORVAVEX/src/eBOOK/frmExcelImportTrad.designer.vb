Imports System.ComponentModel
Namespace eBOOK
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExcelImportTrad
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExcelImportTrad))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.Paso1WizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupBox15 = New DevExpress.XtraEditors.GroupControl()
        Me.grpAction = New DevExpress.XtraEditors.GroupControl()
        Me.chkApplyZap = New System.Windows.Forms.CheckBox()
        Me.txtBook = New System.Windows.Forms.TextBox()
        Me.lblBook = New System.Windows.Forms.Label()
        Me.rdoUpdateBook = New System.Windows.Forms.RadioButton()
        Me.rdoNewBook = New System.Windows.Forms.RadioButton()
        Me.GroupBox17 = New DevExpress.XtraEditors.GroupControl()
        Me.btnViewFile = New DevExpress.XtraEditors.SimpleButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.Paso2WizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupBox5 = New DevExpress.XtraEditors.GroupControl()
        Me.lstSheet = New System.Windows.Forms.ListBox()
        Me.Paso3WizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.btnCalcs = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox9 = New DevExpress.XtraEditors.GroupControl()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.GroupBox8 = New DevExpress.XtraEditors.GroupControl()
        Me.DataGrid2 = New System.Windows.Forms.DataGrid()
        Me.Paso4WizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.GroupBox12 = New DevExpress.XtraEditors.GroupControl()
        Me.chkKeepOriginal = New System.Windows.Forms.CheckBox()
        Me.lblBookName = New System.Windows.Forms.Label()
        Me.txtBookName = New System.Windows.Forms.TextBox()
        Me.WizardPage4 = New DevExpress.XtraWizard.WizardPage()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.Paso1WizardPage.SuspendLayout()
        CType(Me.GroupBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox15.SuspendLayout()
        CType(Me.grpAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAction.SuspendLayout()
        CType(Me.GroupBox17, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox17.SuspendLayout()
        Me.Paso2WizardPage.SuspendLayout()
        CType(Me.GroupBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.Paso3WizardPage.SuspendLayout()
        CType(Me.GroupBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Paso4WizardPage.SuspendLayout()
        CType(Me.GroupBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox12.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(774, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.WizardControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(774, 464)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem3, Me.MenuItem4})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Clave"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Fecha"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "Numero"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "Texto"
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6})
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "Incluir"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "No Incluir"
        '
        'WizardControl1
        '
        Me.WizardControl1.CancelText = "Cancelar"
        Me.WizardControl1.Controls.Add(Me.WelcomeWizardPage1)
        Me.WizardControl1.Controls.Add(Me.Paso1WizardPage)
        Me.WizardControl1.Controls.Add(Me.CompletionWizardPage1)
        Me.WizardControl1.Controls.Add(Me.Paso2WizardPage)
        Me.WizardControl1.Controls.Add(Me.Paso3WizardPage)
        Me.WizardControl1.Controls.Add(Me.Paso4WizardPage)
        Me.WizardControl1.Controls.Add(Me.WizardPage4)
        Me.WizardControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl1.FinishText = "&Finalizar"
        Me.WizardControl1.HeaderImage = CType(resources.GetObject("WizardControl1.HeaderImage"), System.Drawing.Image)
        Me.WizardControl1.HelpText = "&Ayuda"
        Me.WizardControl1.Image = CType(resources.GetObject("WizardControl1.Image"), System.Drawing.Image)
        Me.WizardControl1.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.WizardControl1.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.NextText = "&Siguiente >"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.Paso1WizardPage, Me.Paso2WizardPage, Me.Paso3WizardPage, Me.Paso4WizardPage, Me.WizardPage4, Me.CompletionWizardPage1})
        Me.WizardControl1.PreviousText = "< &Atras"
        Me.WizardControl1.Size = New System.Drawing.Size(774, 464)
        Me.WizardControl1.Text = "Asistente de importación de Excel o DBF"
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.IntroductionText = "El siguiente asistente le guiara de una forma fácil e intuitiva a configurar un book virtual con un origen de datos de Excel o Dbf."
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.ProceedText = "Para continuar presione Siguiente."
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(557, 331)
        Me.WelcomeWizardPage1.Text = "Bienvenido al asistente de importacion de Excel o dbf."
        '
        'Paso1WizardPage
        '
        Me.Paso1WizardPage.Controls.Add(Me.GroupBox15)
        Me.Paso1WizardPage.DescriptionText = "Seleccione una de las siguientes formas de importacion disponibles."
        Me.Paso1WizardPage.Name = "Paso1WizardPage"
        Me.Paso1WizardPage.Size = New System.Drawing.Size(742, 319)
        Me.Paso1WizardPage.Text = "Seleccione el modo de importacion."
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.grpAction)
        Me.GroupBox15.Controls.Add(Me.GroupBox17)
        Me.GroupBox15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox15.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(742, 319)
        Me.GroupBox15.TabIndex = 21
        Me.GroupBox15.Text = "Seleccione Modo de Importacion"
        '
        'grpAction
        '
        Me.grpAction.Controls.Add(Me.chkApplyZap)
        Me.grpAction.Controls.Add(Me.txtBook)
        Me.grpAction.Controls.Add(Me.lblBook)
        Me.grpAction.Controls.Add(Me.rdoUpdateBook)
        Me.grpAction.Controls.Add(Me.rdoNewBook)
        Me.grpAction.Location = New System.Drawing.Point(12, 28)
        Me.grpAction.Name = "grpAction"
        Me.grpAction.Size = New System.Drawing.Size(713, 158)
        Me.grpAction.TabIndex = 2
        Me.grpAction.Text = "Seleccione accion a realizar"
        '
        'chkApplyZap
        '
        Me.chkApplyZap.Enabled = False
        Me.chkApplyZap.Location = New System.Drawing.Point(131, 101)
        Me.chkApplyZap.Name = "chkApplyZap"
        Me.chkApplyZap.Size = New System.Drawing.Size(456, 24)
        Me.chkApplyZap.TabIndex = 13
        Me.chkApplyZap.Text = "Eliminar informacion existente en book antes de realizar importacion"
        '
        'txtBook
        '
        Me.txtBook.Location = New System.Drawing.Point(352, 52)
        Me.txtBook.MaxLength = 50
        Me.txtBook.Name = "txtBook"
        Me.txtBook.Size = New System.Drawing.Size(328, 21)
        Me.txtBook.TabIndex = 11
        '
        'lblBook
        '
        Me.lblBook.AutoSize = True
        Me.lblBook.Location = New System.Drawing.Point(240, 54)
        Me.lblBook.Name = "lblBook"
        Me.lblBook.Size = New System.Drawing.Size(92, 13)
        Me.lblBook.TabIndex = 12
        Me.lblBook.Text = "Book a actualizar:"
        Me.lblBook.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'rdoUpdateBook
        '
        Me.rdoUpdateBook.Location = New System.Drawing.Point(20, 50)
        Me.rdoUpdateBook.Name = "rdoUpdateBook"
        Me.rdoUpdateBook.Size = New System.Drawing.Size(189, 24)
        Me.rdoUpdateBook.TabIndex = 1
        Me.rdoUpdateBook.Text = "Actualizar book existente"
        '
        'rdoNewBook
        '
        Me.rdoNewBook.Checked = True
        Me.rdoNewBook.Location = New System.Drawing.Point(20, 23)
        Me.rdoNewBook.Name = "rdoNewBook"
        Me.rdoNewBook.Size = New System.Drawing.Size(158, 24)
        Me.rdoNewBook.TabIndex = 0
        Me.rdoNewBook.TabStop = True
        Me.rdoNewBook.Text = "Crear nuevo book"
        '
        'GroupBox17
        '
        Me.GroupBox17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.GroupBox17.Controls.Add(Me.btnViewFile)
        Me.GroupBox17.Controls.Add(Me.Label12)
        Me.GroupBox17.Controls.Add(Me.txtFileName)
        Me.GroupBox17.Controls.Add(Me.btnBrowse)
        Me.GroupBox17.Location = New System.Drawing.Point(11, 192)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(714, 105)
        Me.GroupBox17.TabIndex = 6
        Me.GroupBox17.Text = "Archivo a importar"
        '
        'btnViewFile
        '
        Me.btnViewFile.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnViewFile.Appearance.Options.UseFont = True
        Me.btnViewFile.Enabled = False
        Me.btnViewFile.Location = New System.Drawing.Point(564, 60)
        Me.btnViewFile.Name = "btnViewFile"
        Me.btnViewFile.Size = New System.Drawing.Size(92, 24)
        Me.btnViewFile.TabIndex = 7
        Me.btnViewFile.Text = "Abrir archivo"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(90, 32)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Archivo:"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(149, 31)
        Me.txtFileName.MaxLength = 250
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(411, 21)
        Me.txtFileName.TabIndex = 0
        '
        'btnBrowse
        '
        Me.btnBrowse.Appearance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.Appearance.Options.UseFont = True
        Me.btnBrowse.Location = New System.Drawing.Point(564, 29)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(92, 24)
        Me.btnBrowse.TabIndex = 0
        Me.btnBrowse.Text = "Examinar..."
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(557, 331)
        '
        'Paso2WizardPage
        '
        Me.Paso2WizardPage.Controls.Add(Me.GroupBox5)
        Me.Paso2WizardPage.DescriptionText = "De la siguiente lista seleccione el Libro de Excel que desea utilizar."
        Me.Paso2WizardPage.Name = "Paso2WizardPage"
        Me.Paso2WizardPage.Size = New System.Drawing.Size(742, 319)
        Me.Paso2WizardPage.Text = "Seleccione la hoja de trabajo a importar."
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lstSheet)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(742, 319)
        Me.GroupBox5.TabIndex = 16
        Me.GroupBox5.Text = "Hoja de trabajo a importar"
        '
        'lstSheet
        '
        Me.lstSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSheet.Items.AddRange(New Object() {"HOJA1", "HOJA2"})
        Me.lstSheet.Location = New System.Drawing.Point(2, 21)
        Me.lstSheet.Name = "lstSheet"
        Me.lstSheet.Size = New System.Drawing.Size(738, 296)
        Me.lstSheet.TabIndex = 0
        '
        'Paso3WizardPage
        '
        Me.Paso3WizardPage.Controls.Add(Me.btnCalcs)
        Me.Paso3WizardPage.Controls.Add(Me.GroupBox9)
        Me.Paso3WizardPage.Controls.Add(Me.GroupBox8)
        Me.Paso3WizardPage.DescriptionText = "Defina informacion solicitada."
        Me.Paso3WizardPage.Name = "Paso3WizardPage"
        Me.Paso3WizardPage.Size = New System.Drawing.Size(742, 319)
        Me.Paso3WizardPage.Text = "Defina columnas y tipos de datos."
        '
        'btnCalcs
        '
        Me.btnCalcs.Appearance.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalcs.Appearance.Options.UseFont = True
        Me.btnCalcs.Location = New System.Drawing.Point(615, 287)
        Me.btnCalcs.Name = "btnCalcs"
        Me.btnCalcs.Size = New System.Drawing.Size(124, 32)
        Me.btnCalcs.TabIndex = 23
        Me.btnCalcs.Text = "Calcular Cifra Control"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.DataGrid1)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox9.Location = New System.Drawing.Point(0, 137)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(742, 137)
        Me.GroupBox9.TabIndex = 22
        Me.GroupBox9.Text = "Datos en la Hoja de Trabajo"
        '
        'DataGrid1
        '
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(235, 236, 239)
        Me.DataGrid1.CaptionVisible = False
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(2, 21)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.Size = New System.Drawing.Size(738, 114)
        Me.DataGrid1.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.DataGrid2)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox8.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(742, 137)
        Me.GroupBox8.TabIndex = 21
        Me.GroupBox8.Text = "Columnas y Tipos"
        '
        'DataGrid2
        '
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(235, 236, 239)
        Me.DataGrid2.CaptionVisible = False
        Me.DataGrid2.DataMember = ""
        Me.DataGrid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.Location = New System.Drawing.Point(2, 21)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.Size = New System.Drawing.Size(738, 114)
        Me.DataGrid2.TabIndex = 0
        '
        'Paso4WizardPage
        '
        Me.Paso4WizardPage.Controls.Add(Me.GroupBox12)
        Me.Paso4WizardPage.DescriptionText = "Debe establecer un nombre para el book."
        Me.Paso4WizardPage.Name = "Paso4WizardPage"
        Me.Paso4WizardPage.Size = New System.Drawing.Size(742, 319)
        Me.Paso4WizardPage.Text = "Defina el nombre del Book."
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.chkKeepOriginal)
        Me.GroupBox12.Controls.Add(Me.lblBookName)
        Me.GroupBox12.Controls.Add(Me.txtBookName)
        Me.GroupBox12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox12.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(742, 319)
        Me.GroupBox12.TabIndex = 16
        Me.GroupBox12.Text = "Nombre del Book"
        '
        'chkKeepOriginal
        '
        Me.chkKeepOriginal.Location = New System.Drawing.Point(194, 70)
        Me.chkKeepOriginal.Name = "chkKeepOriginal"
        Me.chkKeepOriginal.Size = New System.Drawing.Size(291, 24)
        Me.chkKeepOriginal.TabIndex = 2
        Me.chkKeepOriginal.Text = "Conservar archivo original dentro del book"
        '
        'lblBookName
        '
        Me.lblBookName.AutoSize = True
        Me.lblBookName.Location = New System.Drawing.Point(82, 38)
        Me.lblBookName.Name = "lblBookName"
        Me.lblBookName.Size = New System.Drawing.Size(89, 13)
        Me.lblBookName.TabIndex = 6
        Me.lblBookName.Text = "Nombre de Book:"
        '
        'txtBookName
        '
        Me.txtBookName.Location = New System.Drawing.Point(192, 36)
        Me.txtBookName.MaxLength = 50
        Me.txtBookName.Name = "txtBookName"
        Me.txtBookName.Size = New System.Drawing.Size(411, 21)
        Me.txtBookName.TabIndex = 0
        '
        'WizardPage4
        '
        Me.WizardPage4.Name = "WizardPage4"
        Me.WizardPage4.Size = New System.Drawing.Size(742, 319)
        '
        'frmExcelImportTrad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.KeyPreview = True
        Me.Name = "frmExcelImportTrad"
        Me.Text = "Importacion de Archivo Excel o DBF (tradicional)"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.Paso1WizardPage.ResumeLayout(False)
        CType(Me.GroupBox15, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox15.ResumeLayout(False)
        CType(Me.grpAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAction.ResumeLayout(False)
        Me.grpAction.PerformLayout()
        CType(Me.GroupBox17, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.Paso2WizardPage.ResumeLayout(False)
        CType(Me.GroupBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.Paso3WizardPage.ResumeLayout(False)
        CType(Me.GroupBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Paso4WizardPage.ResumeLayout(False)
        CType(Me.GroupBox12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents Paso1WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents GroupBox15 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpAction As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtBook As System.Windows.Forms.TextBox
    Friend WithEvents lblBook As System.Windows.Forms.Label
    Friend WithEvents rdoUpdateBook As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNewBook As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox17 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnViewFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Paso2WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents Paso3WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents Paso4WizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents WizardPage4 As DevExpress.XtraWizard.WizardPage
    Friend WithEvents GroupBox5 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lstSheet As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox9 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents GroupBox8 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGrid
    Friend WithEvents GroupBox12 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents chkKeepOriginal As System.Windows.Forms.CheckBox
    Friend WithEvents lblBookName As System.Windows.Forms.Label
    Friend WithEvents txtBookName As System.Windows.Forms.TextBox
    Friend WithEvents chkApplyZap As System.Windows.Forms.CheckBox
    Friend WithEvents btnCalcs As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
End Class
End Namespace
