Namespace MINETRA.CoreFoundation.Chk_Net.EntityObjects
    ''' <summary>A training program offered by the licence service (the grid of xESC240010 shows these names).</summary>
    Public Class CLS_TrainingSatelliteInfo
        Public Property ProgramCode As String = ""
        Public Property Description As String = ""
        Public Property CreationDate As Date
        ''' <summary>Id of the project the training copy is made from.</summary>
        Public Property TrainingProject As Integer
        Public Property UrlTrainingVideo As String = ""
        Public Property TrainingProjectVersion As String = ""
    End Class
End Namespace
