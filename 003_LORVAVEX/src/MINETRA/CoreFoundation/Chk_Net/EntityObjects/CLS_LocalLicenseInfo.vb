Namespace MINETRA.CoreFoundation.Chk_Net.EntityObjects
    ''' <summary>The local licence record (dbLIC_LOCAL, System database).</summary>
    Public Class CLS_LocalLicenseInfo
        Public Property Enabled As Boolean
    End Class
End Namespace
