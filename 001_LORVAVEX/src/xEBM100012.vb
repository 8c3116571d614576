' Turns each ribbon button click on this MDI main menu into one call to PerformOption with two
' strings: the handler's own name and a short option code. What a click then does depends on
' PerformOption and that code, not on the handler. The Handles clauses need the bar items as
' WithEvents fields of this class. The Imports lets the later handlers write ItemClickEventArgs
' without its namespace. No handler reads sender or e, and they share no state, so clicks can come
' in any order; the exit item closes the form instead, and the Load handler fills a caption and
' the center panel image.
Imports DevExpress.XtraBars

Partial Public Class xEBM100012
    Inherits MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    Private Sub Front2MinetraBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Front2MinetraBarButtonItem.ItemClick
        ' The first argument repeats this method's own name and the second is the option code. The
        ' 69 codes passed in this class are all different, from two letters up to the six of
        ' AGENDA, so a new item needs a code not already used here.
        PerformOption("Front2MinetraBarButtonItem_ItemClick", "EH")
    End Sub
    ''' <summary>
    ''' Each handler is joined to its item by a Handles clause on the designer's field; the field's
    ''' name differs where it keeps an mnuXX_ prefix or the EvmeRia name. ConfigCaptura_ has no item
    ''' in the designer and stays unjoined.
    ''' </summary>
    Private Sub TemplateConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles TemplateConfigurationBarButtonItem.ItemClick
        PerformOption("TemplateConfigurationBarButtonItem_ItemClick", "AAA")
    End Sub
    ''' <summary>
    ''' This handler and the three below carry on the run that AAA starts above, with AAB, AAC, AAD
    ''' and AAE in file order, one per configuration item.
    ''' </summary>
    Private Sub BookConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BookConfigurationBarButtonItem.ItemClick
        PerformOption("BookConfigurationBarButtonItem_ItemClick", "AAB")
    End Sub
    Private Sub ViewConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewConfigurationBarButtonItem.ItemClick
        PerformOption("ViewConfigurationBarButtonItem_ItemClick", "AAC")
    End Sub
    Private Sub FilterConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FilterConfigurationBarButtonItem.ItemClick
        PerformOption("FilterConfigurationBarButtonItem_ItemClick", "AAD")
    End Sub
    Private Sub SubsetConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SubsetConfigurationBarButtonItem.ItemClick
        PerformOption("SubsetConfigurationBarButtonItem_ItemClick", "AAE")
    End Sub
    ''' <summary>
    ''' ABAA to ABAD go to the four virtual-book items here; the Oracle item further down takes
    ''' ABAE, the next letter of the same run.
    ''' </summary>
    Private Sub NewVirtualBookBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NewVirtualBookBarButtonItem.ItemClick
        PerformOption("NewVirtualBookBarButtonItem_ItemClick", "ABAA")
    End Sub
    Private Sub NewVirtualBookExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NewVirtualBookExcelBarButtonItem.ItemClick
        PerformOption("NewVirtualBookExcelBarButtonItem_ItemClick", "ABAB")
    End Sub
    Private Sub NewVirtualBookAccessBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NewVirtualBookAccessBarButtonItem.ItemClick
        PerformOption("NewVirtualBookAccessBarButtonItem_ItemClick", "ABAC")
    End Sub
    Private Sub VirtualBookUpdateBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles VirtualBookUpdateBarButtonItem.ItemClick
        PerformOption("VirtualBookUpdateBarButtonItem_ItemClick", "ABAD")
    End Sub
    ''' <summary>
    ''' Where a field keeps an mnu prefix, the letters after it equal the code passed, as mnuCCA_
    ''' and CCA here. The method name drops the prefix, so the string matches the method and not the
    ''' field; renaming the field and its Handles clause leaves this call unchanged.
    ''' </summary>
    Private Sub DashboardsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuCCA_DashboardsBarButtonItem.ItemClick
        PerformOption("DashboardsBarButtonItem_ItemClick", "CCA")
    End Sub
    Private Sub AdvancedDashBoardsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuCCB_AdvancedDashBoardsBarButtonItem.ItemClick
        PerformOption("AdvancedDashBoardsBarButtonItem_ItemClick", "CCB")
    End Sub
    Private Sub EmailTemplateConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuABB_EmailTemplateConfigurationBarButtonItem.ItemClick
        PerformOption("EmailTemplateConfigurationBarButtonItem_ItemClick", "ABB")
    End Sub
    Private Sub ExcelImportBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuDC_ExcelImportBarButtonItem.ItemClick
        PerformOption("ExcelImportBarButtonItem_ItemClick", "DC")
    End Sub
    Private Sub BookUpdateFromExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuDD_BookUpdateFromExcelBarButtonItem.ItemClick
        PerformOption("BookUpdateFromExcelBarButtonItem_ItemClick", "DD")
    End Sub
    Private Sub CreateCommonTemplateBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuDEA_CreateCommonTemplateBarButtonItem.ItemClick
        PerformOption("CreateCommonTemplateBarButtonItem_ItemClick", "DEA")
    End Sub
    Private Sub ImportCommonTemplateBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuDEB_ImportCommonTemplateBarButtonItem.ItemClick
        PerformOption("ImportCommonTemplateBarButtonItem_ItemClick", "DEB")
    End Sub
    Private Sub BookUpdateFromBookBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuDF_BookUpdateFromBookBarButtonItem.ItemClick
        PerformOption("BookUpdateFromBookBarButtonItem_ItemClick", "DF")
    End Sub
    Private Sub FormulaRecalculationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuDG_FormulaRecalculationBarButtonItem.ItemClick
        PerformOption("FormulaRecalculationBarButtonItem_ItemClick", "DG")
    End Sub
    Private Sub HeaderDetailImportBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuDH_HeaderDetailImportBarButtonItem.ItemClick
        PerformOption("HeaderDetailImportBarButtonItem_ItemClick", "DH")
    End Sub

    ''' <summary>
    ''' The codes in this class are not kept in sorted order, so ABC sits after the D run; check the
    ''' whole file for clashes when adding one, not just the nearby lines.
    ''' </summary>
    Private Sub TreeViewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuABC_TreeViewBarButtonItem.ItemClick
        PerformOption("TreeViewBarButtonItem_ItemClick", "ABC")
    End Sub
    Private Sub OlapCubesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuCD_OlapCubesBarButtonItem.ItemClick
        PerformOption("OlapCubesBarButtonItem_ItemClick", "CD")
    End Sub
    Private Sub DatabaseConnectionsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuABD_DatabaseConnectionsBarButtonItem.ItemClick
        PerformOption("DatabaseConnectionsBarButtonItem_ItemClick", "ABD")
    End Sub

    Private Sub ConfigCaptura_BarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ConfigCaptura_BarButtonItem_ItemClick", "ABF")
    End Sub
    ''' <summary>
    ''' The method name puts an underscore after Integrador while the field does not, and the string
    ''' follows the method, so a search for the field name finds only the Handles clause.
    ''' </summary>
    Private Sub Integrador_BarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuABH_IntegradorBarButtonItem.ItemClick
        PerformOption("Integrador_BarButtonItem_ItemClick", "ABH")
    End Sub

    Private Sub TaskListsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuABG_TaskListsBarButtonItem.ItemClick
        PerformOption("TaskListsBarButtonItem_ItemClick", "ABG")
    End Sub
    Private Sub DocumentEditBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DocumentEditBarButtonItem.ItemClick
        PerformOption("DocumentEditBarButtonItem_ItemClick", "BA")
    End Sub
    Private Sub TableEditBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles TableEditBarButtonItem.ItemClick
        PerformOption("TableEditBarButtonItem_ItemClick", "BB")
    End Sub
    Private Sub ReportsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReportsBarButtonItem.ItemClick
        PerformOption("ReportsBarButtonItem_ItemClick", "CA")
    End Sub
    Private Sub WorkSpaceBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles WorkSpaceBarButtonItem.ItemClick
        PerformOption("WorkSpaceBarButtonItem_ItemClick", "CB")
    End Sub
    Private Sub BookDeleteBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BookDeleteBarButtonItem.ItemClick
        PerformOption("BookDeleteBarButtonItem_ItemClick", "DA")
    End Sub
    Private Sub ImportBookFromProjectBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBookFromProjectBarButtonItem.ItemClick
        PerformOption("ImportBookFromProjectBarButtonItem_ItemClick", "DB")
    End Sub
    Private Sub ExecuteChkBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExecuteChkBarButtonItem.ItemClick
        PerformOption("ExecuteChkBarButtonItem_ItemClick", "DI")
    End Sub

    Private Sub AccountConsolidationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AccountConsolidationBarButtonItem.ItemClick
        PerformOption("AccountConsolidationBarButtonItem_ItemClick", "EA")
    End Sub
    Private Sub PrismaGetMonthBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrismaGetMonthBarButtonItem.ItemClick
        PerformOption("PrismaGetMonthBarButtonItem_ItemClick", "EB")
    End Sub
    ''' <summary>
    ''' The string passed is the TecMil method name, so the handler's own name, not the field's, is
    ''' what PerformOption receives for this item and the two below.
    ''' </summary>
    Private Sub TecMilCreateWSBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EvmeRiaCreateWSBarButtonItem.ItemClick
        PerformOption("TecMilCreateWSBarButtonItem_ItemClick", "EC")
    End Sub
    Private Sub TecMilListDistributionBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EvmeRiaListDistributionBarButtonItem.ItemClick
        PerformOption("TecMilListDistributionBarButtonItem_ItemClick", "ED")
    End Sub
    Private Sub TecMilPromoterListBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EvmeRiaPromoterListBarButtonItem.ItemClick
        PerformOption("TecMilPromoterListBarButtonItem_ItemClick", "EE")
    End Sub
    Private Sub BanquetesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BanquetesBarButtonItem.ItemClick
        PerformOption("BanquetesBarButtonItem_ItemClick", "EF")
    End Sub
    ''' <summary>
    ''' This is the one item handler that does not go through PerformOption and passes no code.
    ''' </summary>
    Private Sub ExitBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarButtonItem.ItemClick
        ' Closing the MDI parent also closes its open child forms, and a child's FormClosing
        ' handler can cancel the whole close.
        Me.Close()
    End Sub

    Private Sub ProcessConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuABE_ProcessConfigBarButtonItem.ItemClick
        PerformOption("ProcessConfigBarButtonItem_ItemClick", "ABE")
    End Sub
    ''' <summary>
    ''' Unlike the other mnu-prefixed items, this method keeps the mnuEG_ prefix in its name, so the
    ''' string it passes carries the prefix too.
    ''' </summary>
    Private Sub mnuEG_DineroElectronicoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles mnuEG_DineroElectronicoBarButtonItem.ItemClick
        PerformOption("mnuEG_DineroElectronicoBarButtonItem_ItemClick", "EG")
    End Sub
    Private Sub ScheduleConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ScheduleConfigBarButtonItem.ItemClick
        PerformOption("ScheduleConfigBarButtonItem_ItemClick", "ABI")
    End Sub


    ''' <summary>
    ''' From here down the short name ItemClickEventArgs resolves through the Imports of
    ''' DevExpress.XtraBars; the handlers above spell out the namespace, and both forms name the
    ''' same type.
    ''' </summary>
    Private Sub AgendaAvanzadaBarButtonItem3_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgendaAvanzadaBarButtonItem3.ItemClick
        ' AGENDA is the only code that is a whole word rather than a short letter sequence.
        PerformOption("AgendaAvanzadaBarButtonItem3_ItemClick", "AGENDA")
    End Sub

    ''' <summary>
    ''' CDD shares the CD stem with the OLAP cubes item (CD) and the procedures item (CDA), so the
    ''' three sit in one family of codes.
    ''' </summary>
    Private Sub TriggersSQLBarButtonItem3_ItemClick(sender As Object, e As ItemClickEventArgs) Handles TriggersSQLBarButtonItem3.ItemClick
        PerformOption("TriggersSQLBarButtonItem3_ItemClick", "CDD")
    End Sub

    ''' <summary>
    ''' GAK joins GAI and GAL further down as the three GA codes in this class.
    ''' </summary>
    Private Sub ActualizaProyectoConBibliotecaBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ActualizaProyectoConBibliotecaBarButtonItem.ItemClick
        PerformOption("ActualizaProyectoConBibliotecaBarButtonItem_ItemClick", "GAK")
    End Sub

    ''' <summary>
    ''' The entries below had no handler. Their codes follow the letters of their menus (ABAE, ABHB
    ''' and ABL to ABQ in Configuración Avanzada, CDA in Procesos, CEA/CEB in Dashboards, FC/FD in
    ''' Menú de Usuario, GAI/GAL in Utilerías Básicas) and repeat none of the codes above.
    ''' </summary>
    Private Sub NewVirtualBookOracleBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles NewVirtualBookOracleBarButtonItem.ItemClick
        PerformOption("NewVirtualBookOracleBarButtonItem_ItemClick", "ABAE")
    End Sub
    ''' <summary>
    ''' ABHB extends ABH, the code of the first Integrador item, in the same way that ABAE extends
    ''' the ABA run.
    ''' </summary>
    Private Sub Integrador2BarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles Integrador2BarButtonItem.ItemClick
        PerformOption("Integrador2BarButtonItem_ItemClick", "ABHB")
    End Sub
    Private Sub AccountingSystemBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AccountingSystemBarButtonItem.ItemClick
        PerformOption("AccountingSystemBarButtonItem_ItemClick", "ABL")
    End Sub
    Private Sub MenuVisualBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles MenuVisualBarButtonItem.ItemClick
        PerformOption("MenuVisualBarButtonItem_ItemClick", "ABN")
    End Sub
    Private Sub ConfScheduleBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ConfScheduleBarButtonItem.ItemClick
        PerformOption("ConfScheduleBarButtonItem_ItemClick", "ABO")
    End Sub
    Private Sub NotificacionesBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles NotificacionesBarButtonItem.ItemClick
        PerformOption("NotificacionesBarButtonItem_ItemClick", "ABP")
    End Sub
    Private Sub CentroRiesgosBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CentroRiesgosBarButtonItem.ItemClick
        PerformOption("CentroRiesgosBarButtonItem_ItemClick", "ABQ")
    End Sub
    Private Sub ProceduresBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ProceduresBarButtonItem.ItemClick
        PerformOption("ProceduresBarButtonItem_ItemClick", "CDA")
    End Sub
    Private Sub AdminDashboardBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AdminDashboardBarButtonItem.ItemClick
        PerformOption("AdminDashboardBarButtonItem_ItemClick", "CEA")
    End Sub
    Private Sub DesignDashboardBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DesignDashboardBarButtonItem.ItemClick
        PerformOption("DesignDashboardBarButtonItem_ItemClick", "CEB")
    End Sub
    Private Sub PermisosGruposBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PermisosGruposBarButtonItem.ItemClick
        PerformOption("PermisosGruposBarButtonItem_ItemClick", "FC")
    End Sub
    Private Sub PermisosPuestoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PermisosPuestoBarButtonItem.ItemClick
        PerformOption("PermisosPuestoBarButtonItem_ItemClick", "FD")
    End Sub
    ''' <summary>
    ''' The method and its field keep the designer's default name BarButtonItem6, and the string
    ''' passed repeats that name as it stands.
    ''' </summary>
    Private Sub BarButtonItem6_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem6.ItemClick
        PerformOption("BarButtonItem6_ItemClick", "GAI")
    End Sub
    Private Sub ActualizarMenusProyectoBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ActualizarMenusProyectoBarButtonItem.ItemClick
        PerformOption("ActualizarMenusProyectoBarButtonItem_ItemClick", "GAL")
    End Sub
    ''' <summary>
    ''' AG is the only two-letter code in the A family; the other A codes all have three or four
    ''' letters.
    ''' </summary>
    Private Sub GeneralConfigBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles GeneralConfigBarButtonItem.ItemClick
        PerformOption("GeneralConfigBarButtonItem_ItemClick", "AG")
    End Sub
    ''' <summary>
    ''' UA, UB and UC go in order to the user, position and group items, and no other code here
    ''' starts with U.
    ''' </summary>
    Private Sub UserConfigurationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles UserConfigurationBarButtonItem.ItemClick
        PerformOption("UserConfigurationBarButtonItem_ItemClick", "UA")
    End Sub
    Private Sub PositionConfigurationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PositionConfigurationBarButtonItem.ItemClick
        PerformOption("PositionConfigurationBarButtonItem_ItemClick", "UB")
    End Sub
    Private Sub GroupConfigurationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles GroupConfigurationBarButtonItem.ItemClick
        PerformOption("GroupConfigurationBarButtonItem_ItemClick", "UC")
    End Sub
    ''' <summary>
    ''' FA and FB here, with FC and FD higher up, make four codes in the F run.
    ''' </summary>
    Private Sub MenuConfigurationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles MenuConfigurationBarButtonItem.ItemClick
        PerformOption("MenuConfigurationBarButtonItem_ItemClick", "FA")
    End Sub
    Private Sub MenuPermisionsBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles MenuPermisionsBarButtonItem.ItemClick
        PerformOption("MenuPermisionsBarButtonItem_ItemClick", "FB")
    End Sub
    ''' <summary>
    ''' With ABR, ABS and the two below, some code here puts each letter from B to S after AB,
    ''' except K.
    ''' </summary>
    Private Sub SemaphoreBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SemaphoreBarButtonItem.ItemClick
        PerformOption("SemaphoreBarButtonItem_ItemClick", "ABR")
    End Sub
    Private Sub DirectoryConfigurationBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DirectoryConfigurationBarButtonItem.ItemClick
        PerformOption("DirectoryConfigurationBarButtonItem_ItemClick", "ABS")
    End Sub
    Private Sub AvisosBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AvisosBarButtonItem.ItemClick
        PerformOption("AvisosBarButtonItem_ItemClick", "ABJ")
    End Sub
    Private Sub CicloDeFirmasBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CicloDeFirmasBarButtonItem.ItemClick
        PerformOption("CicloDeFirmasBarButtonItem_ItemClick", "ABM")
    End Sub

    ''' <summary>
    ''' Runs on the form's Load event, once before the form is first shown.
    ''' </summary>
    Private Sub xEBM100012_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Both steps share one Try, so if the caption assignment throws, GetCenterPanelImage is
        ' skipped and loading still goes on.
        Try
            ' Shows the form's Name property, its control name rather than its Text, as the
            ' caption of blblForma.
            blblForma.Caption = Name
            GetCenterPanelImage()
        Catch ex As Exception
            ' Reports only the exception message, prefixed with this method's name, and does not
            ' rethrow, so the form still opens after a failure here.
            MessageBox.Show($"xEBM100012_Load: {ex.Message}")
        End Try
    End Sub

End Class
