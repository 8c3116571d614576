Namespace PROCNASA.EntityObjects
    ''' <summary>A directory (Active Directory) account: its object GUID and its user name.</summary>
    Public Class CLS_ADUser_Info
        Public Property Guid As Guid
        Public Property Name As String = ""
    End Class
End Namespace
