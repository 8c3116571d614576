Namespace MINETRA.CoreFoundation.Chk_Net.EntityObjects
    ''' <summary>
    ''' A licence as the licence service hands it out, passed on unchanged to
    ''' CLS_Project.SaveLicenseToLocalServer.
    ''' </summary>
    Public Class CLS_LicenseInfo
        ''' <summary>The service's licence record, as it was received.</summary>
        Public Property Data As DataSet
    End Class
End Namespace
