Namespace MINETRA.CoreFoundation.Estuder.EntityObjects
    ''' <summary>The product row of an Estuder database (dbPRODUCTINFO): the version of its schema.</summary>
    Public Class CLS_ProductInfo
        Public Property EstuderVersion As String = ""
    End Class
End Namespace
