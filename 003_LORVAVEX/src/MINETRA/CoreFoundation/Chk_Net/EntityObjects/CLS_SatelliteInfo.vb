Namespace MINETRA.CoreFoundation.Chk_Net.EntityObjects
    ''' <summary>An installed product (satellite) with its licence (dbSATELITES, System database).</summary>
    Public Class CLS_SatelliteInfo
        Public Property ProgramCode As String = ""
        Public Property Version As String = ""
        Public Property ExpirationDate As Date
        Public Property SerialKey As String = ""
        Public Property LicenseEnabled As Boolean
    End Class
End Namespace
