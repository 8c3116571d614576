Namespace MINETRA.CoreFoundation.Estuder.EntityObjects
    ''' <summary>A menu item (dbNIVMEN00) with the product that owns it.</summary>
    Public Class CLS_MenuInfo
        Public Property Id As Integer
        ''' <summary>Program code of the product (satellite) that owns the item (PROGRAMA00); "" for none.</summary>
        Public Property ProgramCode As String = ""
    End Class
End Namespace
