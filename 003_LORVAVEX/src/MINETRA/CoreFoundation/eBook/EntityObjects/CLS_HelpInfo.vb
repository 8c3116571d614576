Namespace MINETRA.CoreFoundation.eBook.EntityObjects
    ''' <summary>An F4 help definition (dbTAB_EST): its key and description.</summary>
    Public Class CLS_HelpInfo
        ''' <summary>TAB_ID.</summary>
        Public Property Id As Integer
        ''' <summary>DESCRIP.</summary>
        Public Property Description As String = ""
    End Class
End Namespace
