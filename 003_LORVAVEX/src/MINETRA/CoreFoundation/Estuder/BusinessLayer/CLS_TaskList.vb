Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    ''' <summary>The task lists (dbTASKLIST_HDR, Estuder database).</summary>
    Public Class CLS_TaskList

        ''' <summary>Every task list for the F4 help, by name: TASKLIST_ID (key), CREATE_USER, TASKLIST_NAME.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return CLS_QUERY.Table_("SELECT TASKLIST_ID, CREATE_USER, TASKLIST_NAME FROM dbTASKLIST_HDR ORDER BY TASKLIST_NAME",
                                    PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        End Function
    End Class
End Namespace
