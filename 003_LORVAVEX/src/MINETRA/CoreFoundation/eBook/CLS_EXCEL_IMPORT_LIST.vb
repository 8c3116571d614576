Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>The lists the Excel/DBF import asks for (System database).</summary>
    Public Class CLS_EXCEL_IMPORT_LIST

        ''' <summary>
        ''' The books that can take a new import: those with a saved import configuration
        ''' (DES_BLOQ, CVE_BLOQ, ID_DOC = their template), by description. Virtual books are left out:
        ''' their rows are in dbENCV&lt;n&gt;, not in the dbENC&lt;n&gt; the import writes.
        ''' </summary>
        Public Shared Function getAllBookList() As DataTable
            Return CLS_QUERY.Table_(
                "SELECT b.DES_BLOQ, b.CVE_BLOQ, ISNULL(i.TEMPLATECODE, b.CVE_DOC) AS ID_DOC FROM dbCONF_IMPORT i " &
                "JOIN dbCONF_BLOQ b ON b.CVE_BLOQ = i.BOOKCODE WHERE ISNULL(b.ESTATUS,'A') = 'A' AND ISNULL(b.BOOKVIRTUAL, 0) = 0 " &
                "ORDER BY b.DES_BLOQ",
                PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function

        ''' <summary>The active common templates (ID_DOC, DESC_DOC), by description.</summary>
        Public Shared Function getAllCommonTemplatesList() As DataTable
            Return CLS_QUERY.Table_(
                "SELECT CVE_DOC AS ID_DOC, DESC_DOC FROM dbCONF_DOC WHERE PLANTILLACOMUN = 1 AND ISNULL(ESTATUS,'A') = 'A' ORDER BY DESC_DOC",
                PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function
    End Class
End Namespace
