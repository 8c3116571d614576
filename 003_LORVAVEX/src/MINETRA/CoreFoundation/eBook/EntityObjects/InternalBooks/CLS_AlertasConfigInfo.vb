Namespace MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    ''' <summary>An alert for the users (dbALERTAS_CONF, System database).</summary>
    Public Class CLS_AlertasConfigInfo
        Public Property Id As Integer
        Public Property Descripcion As String = ""
        ''' <summary>Initials of the user it is for; "" for every user.</summary>
        Public Property Iniciales As String = ""
        ''' <summary>From when the alert is due.</summary>
        Public Property Fecha As Date
    End Class
End Namespace
