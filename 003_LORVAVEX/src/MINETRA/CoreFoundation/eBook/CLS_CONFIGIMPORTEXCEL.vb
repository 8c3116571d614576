Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>Where the System database keeps the import configurations and the prompts of common templates.</summary>
    Public Class CLS_CONFIGIMPORTEXCEL

        ''' <summary>
        ''' The object id of the import configuration table (dbCONF_IMPORT) in the System database:
        ''' above 0 when the database is set up for importing, 0 when it is not.
        ''' </summary>
        Public Shared Function getBookId() As Integer
            Try
                Dim id As Object = CLS_QUERY.Scalar_("SELECT id FROM sysobjects WHERE name = @Name",
                                                     PROCNASA.GLOBAL.CONFIG.SystemConnectionString, CLS_QUERY.Param_("@Name", "dbCONF_IMPORT"))
                Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
            Catch ex As Exception
                Trace.WriteLine("CLS_CONFIGIMPORTEXCEL.getBookId: " & ex.Message)
                Return 0
            End Try
        End Function

        ''' <summary>The prompts of a common template (NUM_DOC, PROMPT), by NUM_DOC.</summary>
        Public Shared Function getConfigTable2(ByVal templateId As Integer) As DataTable
            Return CLS_QUERY.Table_("SELECT NUM_DOC, PROMPT FROM dbCONF_PROMPT WHERE CVE_DOC = @CveDoc ORDER BY NUM_DOC",
                                    PROCNASA.GLOBAL.CONFIG.SystemConnectionString, CLS_QUERY.Param_("@CveDoc", templateId))
        End Function
    End Class
End Namespace
