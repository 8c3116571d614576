Namespace MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' A tab page of a template's header: Id above 0 is a stored page, 0 a new one, below 0 a stored
    ''' page marked for deletion; Order is its 0-based position among the tabs.
    ''' </summary>
    Public Class CLS_TemplateHeaderPageInfo
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property Order As Integer
    End Class
End Namespace
