Namespace MINETRA.CoreFoundation.Estuder.EntityObjects
    ''' <summary>A menu option: a dbNIVMEN00 item with its option file.</summary>
    Partial Public Class CLS_MenuOptionInfo
        Public Property Id As Integer
        Public Property MenuId As Integer
        Public Property ShortDescription As String = ""
        Public Property LongDescription As String = ""
    End Class
End Namespace
