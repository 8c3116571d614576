<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xEBM100012
    Inherits LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    Public Sub New()
        InitializeComponent()
    End Sub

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

    Friend WithEvents ConfigurationBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents CaptureBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ReportsBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ProcessesBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents UtilitiesBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BasicConfigurationBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents TemplateConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AdvanceConfigurationBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BookConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ViewConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FilterConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SubsetConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents VirtualBookConfgurationBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents DashbordConfigurationBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents mnuABB_EmailTemplateConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuDC_ExcelImportBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuDD_BookUpdateFromExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuDE_CommonTemplatesConfigurationBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents mnuDF_BookUpdateFromBookBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuDG_FormulaRecalculationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuDH_HeaderDetailImportBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuABC_TreeViewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuCD_OlapCubesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuABD_DatabaseConnectionsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NewVirtualBookBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NewVirtualBookExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NewVirtualBookAccessBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents VirtualBookUpdateBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuCCA_DashboardsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuCCB_AdvancedDashBoardsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DocumentEditBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TableEditBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents WorkSpaceBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BookDeleteBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExitBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AccountConsolidationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrismaGetMonthBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EvmeRiaCreateWSBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EvmeRiaListDistributionBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EvmeRiaPromoterListBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BanquetesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuDEA_CreateCommonTemplateBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuDEB_ImportCommonTemplateBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportBookFromProjectBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuABE_ProcessConfigBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuABG_TaskListsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuABH_IntegradorBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mnuEG_DineroElectronicoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExecuteChkBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ScheduleConfigBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SemaphoreBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DirectoryConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AvisosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneralConfigBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MenuConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents UserConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BasicUtilitiesBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents AdvancedUtilitiesBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents UserAndPrivilegsBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents PositionConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GroupConfigurationBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents CicloDeFirmasBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MenuPermisionsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents PermisosGruposBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PermisosPuestoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProceduresBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AccountingSystemBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Front2MinetraBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem3 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItemAgendas As DevExpress.XtraBars.BarSubItem
    Friend WithEvents AgendaAvanzadaBarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TriggersSQLBarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ActualizaProyectoConBibliotecaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MenuVisualBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DashboardRealBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents AdminDashboardBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DesignDashboardBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NewVirtualBookOracleBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Integrador2BarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem4 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ConfScheduleBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ActualizarMenusProyectoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NotificacionesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CentroRiesgosBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
