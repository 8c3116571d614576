Namespace MINETRA.CoreFoundation.Chk_Net.EntityObjects
    ''' <summary>A project known to the licence service: its code is the CONFIG.ProjectCode of that project.</summary>
    Public Class CLS_ProjectInfo
        Public Property Id As Integer
        ''' <summary>The project's name (CONFIG.ProjectName once it is the project in use).</summary>
        Public Property Name As String = ""
    End Class
End Namespace
