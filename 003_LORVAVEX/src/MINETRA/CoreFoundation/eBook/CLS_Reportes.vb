Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>The report definitions (dbREPORTES, System database).</summary>
    Public Class CLS_Reportes

        ''' <summary>Every report (ID, NOMBRE), by name.</summary>
        Public Shared Function getAllReports() As DataTable
            Return CLS_QUERY.Table_("SELECT ID, NOMBRE FROM dbREPORTES ORDER BY NOMBRE", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function
    End Class
End Namespace
