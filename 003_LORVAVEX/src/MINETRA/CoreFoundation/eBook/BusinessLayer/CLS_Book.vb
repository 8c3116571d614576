Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook.BusinessLayer
    ''' <summary>Reads books (dbCONF_BLOQ with dbMAESTRA, System database).</summary>
    Public Class CLS_Book

        ''' <summary>The book with that key; a book that does not exist gives an object with Id 0 and empty names.</summary>
        Public Function GetBook(ByVal id As Integer) As CLS_BookInfo
            ' Made before the query so that a missing book returns this default object (Id 0,
            ' empty names) rather than Nothing.
            Dim info As New CLS_BookInfo()
            ' The LEFT JOIN keeps a book that has no dbMAESTRA row; its ID_DOC, TAB_ENC and
            ' TAB_DET then come back as DBNull. Only the first row is read.
            Dim dt As DataTable = CLS_QUERY.Table_(
                "SELECT b.CVE_BLOQ, b.DES_BLOQ, b.CVE_DOC, m.ID_DOC, m.TAB_ENC, m.TAB_DET " &
                "FROM dbCONF_BLOQ b LEFT JOIN dbMAESTRA m ON m.CVE_BLOQ = b.CVE_BLOQ WHERE b.CVE_BLOQ = @Id",
                PROCNASA.GLOBAL.CONFIG.SystemConnectionString, CLS_QUERY.Param_("@Id", id))
            If dt.Rows.Count = 0 Then Return info
            Dim r As DataRow = dt.Rows(0)
            info.Id = CInt(r("CVE_BLOQ"))
            info.Name = Text(r("DES_BLOQ"))
            ' Takes the book's own CVE_DOC first, then dbMAESTRA.ID_DOC, then 0. For example,
            ' CVE_DOC NULL with ID_DOC 7 gives 7.
            info.TemplateId = If(IsDBNull(r("CVE_DOC")), If(IsDBNull(r("ID_DOC")), 0, CInt(r("ID_DOC"))), CInt(r("CVE_DOC")))
            info.HeaderTableName = Text(r("TAB_ENC"))
            info.DetailTableName = Text(r("TAB_DET"))
            Return info
        End Function

        ''' <summary>True when a book has that description.</summary>
        Public Function ChkifBookExists(ByVal name As String) As Boolean
            ' The name is trimmed and Nothing becomes "", so " Ventas " is looked up as "Ventas".
            ' The stored DES_BLOQ is compared as it is.
            Dim count As Object = CLS_QUERY.Scalar_("SELECT COUNT(*) FROM dbCONF_BLOQ WHERE DES_BLOQ = @Des",
                                                    PROCNASA.GLOBAL.CONFIG.SystemConnectionString, CLS_QUERY.Param_("@Des", If(name, "").Trim))
            ' A null or DBNull result counts as false instead of reaching CInt.
            Return count IsNot Nothing AndAlso Not IsDBNull(count) AndAlso CInt(count) > 0
        End Function

        Private Shared Function Text(ByVal value As Object) As String
            ' DBNull gives ""; any other value gives its trimmed text.
            Return If(IsDBNull(value), "", value.ToString.Trim)
        End Function
    End Class
End Namespace
