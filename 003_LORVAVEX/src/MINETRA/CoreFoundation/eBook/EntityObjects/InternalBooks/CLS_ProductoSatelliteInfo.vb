Namespace MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    ''' <summary>A published product: its program, version, icon and what an outdated copy locks.</summary>
    Public Class CLS_ProductoSatelliteInfo
        ''' <summary>The product's program code (the CLS_SatelliteInfo.ProgramCode of the installed product).</summary>
        Public Property Name As String = ""
        Public Property ExeFile As String = ""
        Public Property Version As String = ""
        ''' <summary>Icon as Base64 image data.</summary>
        Public Property Icon As String = ""
        Public Property URL As String = ""
        ''' <summary>1 = the update is required; anything else is optional.</summary>
        Public Property TipoInstalacion As Integer = 1
        ''' <summary>Other products locked with this one, separated by "|".</summary>
        Public Property ProductosPorBloquear As String = ""
        Public Property URLBoletin As String = ""
    End Class
End Namespace
