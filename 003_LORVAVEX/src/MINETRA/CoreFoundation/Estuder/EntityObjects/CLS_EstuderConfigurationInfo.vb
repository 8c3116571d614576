Namespace MINETRA.CoreFoundation.Estuder.EntityObjects
    ''' <summary>
    ''' A row of dbCONFIG99 (Estuder database): the general configuration (UserName blank) or a user's own.
    ''' </summary>
    Public Class CLS_EstuderConfigurationInfo
        Public Property UserName As String = ""
        Public Property CultureFormat As String = ""
        Public Property Theme As String = ""
        Public Property ClientName As String = ""
        Public Property IsTraining As Boolean
        Public Property LastProductionProjectId As Integer
        ''' <summary>Menu option run at start-up; 0 or less for none.</summary>
        Public Property OptionType As Integer
    End Class
End Namespace
