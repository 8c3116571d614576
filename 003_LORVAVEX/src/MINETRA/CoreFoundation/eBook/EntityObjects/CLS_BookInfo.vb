Namespace MINETRA.CoreFoundation.eBook.EntityObjects
    ''' <summary>
    ''' A book (dbCONF_BLOQ with its tables from dbMAESTRA). A book that was not found has Id 0 and
    ''' empty names.
    ''' </summary>
    Public Class CLS_BookInfo
        ''' <summary>CVE_BLOQ.</summary>
        Public Property Id As Integer
        ''' <summary>DES_BLOQ, the book's description.</summary>
        Public Property Name As String = ""
        ''' <summary>The book's template (CVE_DOC).</summary>
        Public Property TemplateId As Integer
        ''' <summary>The header table (dbMAESTRA.TAB_ENC), e.g. dbENC12.</summary>
        Public Property HeaderTableName As String = ""
        ''' <summary>The detail table (dbMAESTRA.TAB_DET), e.g. dbDET12.</summary>
        Public Property DetailTableName As String = ""
    End Class
End Namespace
