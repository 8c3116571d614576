Imports DevExpress.XtraBars

Partial Public Class xEBM100012
    Inherits MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    ''' <summary>
    ''' Menu handlers here hold no logic of their own. Each passes a name and an option code to
    ''' PerformOption, and the inherited PerformOption decides what opens. None of the option codes
    ''' in this file repeats, so an entry is told apart from the others by its code as well as its
    ''' name.
    ''' </summary>
    Private Sub Front2MinetraBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Front2MinetraBarButtonItem.ItemClick
        PerformOption("Front2MinetraBarButtonItem_ItemClick", "EH")
    End Sub
    ''' <summary>
    ''' This handler and the others without a Handles clause run only when something attaches them
    ''' to an item's ItemClick with AddHandler. Without that attachment the entry stays visible but
    ''' does nothing when clicked.
    ''' </summary>
    Private Sub TemplateConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("TemplateConfigurationBarButtonItem_ItemClick", "AAA")
    End Sub
    Private Sub BookConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("BookConfigurationBarButtonItem_ItemClick", "AAB")
    End Sub
    Private Sub ViewConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ViewConfigurationBarButtonItem_ItemClick", "AAC")
    End Sub
    Private Sub FilterConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("FilterConfigurationBarButtonItem_ItemClick", "AAD")
    End Sub
    Private Sub SubsetConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("SubsetConfigurationBarButtonItem_ItemClick", "AAE")
    End Sub
    Private Sub NewVirtualBookBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Codes ABAA to ABAD are the only four-character codes in the AB group, and they share the
        ' ABA prefix. The other configuration codes in this file use two or three characters.
        PerformOption("NewVirtualBookBarButtonItem_ItemClick", "ABAA")
    End Sub
    Private Sub NewVirtualBookExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("NewVirtualBookExcelBarButtonItem_ItemClick", "ABAB")
    End Sub
    Private Sub NewVirtualBookAccessBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("NewVirtualBookAccessBarButtonItem_ItemClick", "ABAC")
    End Sub
    Private Sub VirtualBookUpdateBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("VirtualBookUpdateBarButtonItem_ItemClick", "ABAD")
    End Sub
    Private Sub DashboardsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("DashboardsBarButtonItem_ItemClick", "CCA")
    End Sub
    Private Sub AdvancedDashBoardsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("AdvancedDashBoardsBarButtonItem_ItemClick", "CCB")
    End Sub
    Private Sub EmailTemplateConfigurationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("EmailTemplateConfigurationBarButtonItem_ItemClick", "ABB")
    End Sub
    Private Sub ExcelImportBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ExcelImportBarButtonItem_ItemClick", "DC")
    End Sub
    Private Sub BookUpdateFromExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("BookUpdateFromExcelBarButtonItem_ItemClick", "DD")
    End Sub
    Private Sub CreateCommonTemplateBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("CreateCommonTemplateBarButtonItem_ItemClick", "DEA")
    End Sub
    Private Sub ImportCommonTemplateBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ImportCommonTemplateBarButtonItem_ItemClick", "DEB")
    End Sub
    Private Sub BookUpdateFromBookBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("BookUpdateFromBookBarButtonItem_ItemClick", "DF")
    End Sub
    Private Sub FormulaRecalculationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("FormulaRecalculationBarButtonItem_ItemClick", "DG")
    End Sub
    Private Sub HeaderDetailImportBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("HeaderDetailImportBarButtonItem_ItemClick", "DH")
    End Sub

    ''' <summary>
    ''' ABC, ABD, ABF, ABH, ABG, ABE and ABI continue the AB group. Their order in this file does
    ''' not follow their code order, so a new code should be checked against all of them rather than
    ''' against the last one written.
    ''' </summary>
    Private Sub TreeViewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("TreeViewBarButtonItem_ItemClick", "ABC")
    End Sub
    Private Sub OlapCubesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("OlapCubesBarButtonItem_ItemClick", "CD")
    End Sub
    Private Sub DatabaseConnectionsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("DatabaseConnectionsBarButtonItem_ItemClick", "ABD")
    End Sub

    Private Sub ConfigCaptura_BarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("DatabaseConnectionsBarButtonItem_ItemClick", "ABF")
    End Sub
    Private Sub Integrador_BarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("Integrador_BarButtonItem_ItemClick", "ABH")
    End Sub

    Private Sub TaskListsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("OlapCubesBarButtonItem_ItemClick", "ABG")
    End Sub
    Private Sub DocumentEditBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("DocumentEditBarButtonItem_ItemClick", "BA")
    End Sub
    Private Sub TableEditBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("TableEditBarButtonItem_ItemClick", "BB")
    End Sub
    Private Sub ReportsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ReportsBarButtonItem_ItemClick", "CA")
    End Sub
    Private Sub WorkSpaceBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("WorkSpaceBarButtonItem_ItemClick", "CB")
    End Sub
    Private Sub BookDeleteBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("BookDeleteBarButtonItem_ItemClick", "DA")
    End Sub
    Private Sub ImportBookFromProjectBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ImportBookFromProjectBarButtonItem_ItemClick", "DB")
    End Sub
    Private Sub ExecuteChkBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ExecuteChkBarButtonItem_ItemClick", "DI")
    End Sub

    ''' <summary>
    ''' The E codes run from EA to EF in this block, with EG and EH further up and down the file. A
    ''' new entry in this group has to avoid all eight.
    ''' </summary>
    Private Sub AccountConsolidationBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("AccountConsolidationBarButtonItem_ItemClick", "EA")
    End Sub
    Private Sub PrismaGetMonthBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("PrismaGetMonthBarButtonItem_ItemClick", "EB")
    End Sub
    Private Sub TecMilCreateWSBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("TecMilCreateWSBarButtonItem_ItemClick", "EC")
    End Sub
    Private Sub TecMilListDistributionBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("TecMilListDistributionBarButtonItem_ItemClick", "ED")
    End Sub
    Private Sub TecMilPromoterListBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("TecMilPromoterListBarButtonItem_ItemClick", "EE")
    End Sub
    Private Sub BanquetesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("BanquetesBarButtonItem_ItemClick", "EF")
    End Sub
    ''' <summary>
    ''' Closing this window goes through the normal form-closing events. If the inherited form is an
    ''' MDI container, its open child forms receive FormClosing first, and a child that cancels
    ''' keeps this window open too.
    ''' </summary>
    Private Sub ExitBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        Me.Close()
    End Sub

    Private Sub ProcessConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ProcessConfigBarButtonItem_ItemClick", "ABE")
    End Sub
    Private Sub mnuEG_DineroElectronicoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("mnuEG_DineroElectronicoBarButtonItem_ItemClick", "EG")
    End Sub
    Private Sub ScheduleConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ScheduleConfigBarButtonItem_ItemClick", "ABI")
    End Sub


    ''' <summary>
    ''' This entry and the next two are bound by Handles through the WithEvents fields at the top,
    ''' not by AddHandler. Renaming one of those fields therefore needs the matching Handles clause
    ''' changed as well.
    ''' </summary>
    Private Sub AgendaAvanzadaBarButtonItem3_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AgendaAvanzadaBarButtonItem3.ItemClick
        ' AGENDA is the only word-length option code here. PerformOption receives it as a plain
        ' string like any other code, so its length sets no rule for other codes.
        PerformOption("AgendaAvanzadaBarButtonItem3_ItemClick", "AGENDA")
    End Sub

    Private Sub TriggersSQLBarButtonItem3_ItemClick(sender As Object, e As ItemClickEventArgs) Handles TriggersSQLBarButtonItem3.ItemClick
        PerformOption("TriggersSQLBarButtonItem3_ItemClick", "CDD")
    End Sub

    Private Sub ActualizaProyectoConBibliotecaBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ActualizaProyectoConBibliotecaBarButtonItem.ItemClick
        PerformOption("ActualizaProyectoConBibliotecaBarButtonItem_ItemClick", "GAK")
    End Sub

End Class
