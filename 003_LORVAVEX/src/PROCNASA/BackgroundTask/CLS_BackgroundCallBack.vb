Namespace PROCNASA.BackgroundTask
    ''' <summary>
    ''' Call-back of a background task. My.MyApplication only declares a field of this type and never
    ''' sets or calls it, so the class has no members.
    ''' </summary>
    Public Class CLS_BackgroundCallBack
    End Class
End Namespace
