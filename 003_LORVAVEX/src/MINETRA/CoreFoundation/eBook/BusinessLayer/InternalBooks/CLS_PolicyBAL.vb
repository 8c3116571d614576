Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    ''' <summary>The header/detail capture definitions (dbPOLIZAS, System database).</summary>
    Public Class CLS_PolicyBAL

        ''' <summary>Every capture definition (ID, NOMBRE), by name, for the F4 help.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return CLS_QUERY.Table_("SELECT ID, NOMBRE FROM dbPOLIZAS ORDER BY NOMBRE", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function
    End Class
End Namespace
