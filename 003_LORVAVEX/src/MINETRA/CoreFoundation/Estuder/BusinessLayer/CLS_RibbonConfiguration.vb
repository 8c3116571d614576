Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    ''' <summary>The ribbon layout of the main window (dbRIBBONCONF, Estuder database).</summary>
    Public Class CLS_RibbonConfiguration

        ''' <summary>
        ''' Rows Id, ParentId, Order, Description, MenuOptionId: pages have ParentId 0, groups the id of
        ''' their page, buttons the id of their group and the menu item they show.
        ''' </summary>
        Public Function GetSimpleTable() As DataTable
            Return CLS_QUERY.Table_("SELECT ID AS Id, ISNULL(PARENTID,0) AS ParentId, ISNULL([ORDER],0) AS [Order], " &
                                    "ISNULL(DESCRIPTION,'') AS Description, ISNULL(MENUOPTIONID,0) AS MenuOptionId FROM dbRIBBONCONF",
                                    PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        End Function
    End Class
End Namespace
