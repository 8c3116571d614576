Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

Namespace ESTUDER
    ''' <summary>Project switch: the user picks one of Projects; SelectedProject is the choice.</summary>
    Public Class xESP110011
        Public Property Projects As List(Of CLS_ProjectInfo)
        Public Property SelectedProject As CLS_ProjectInfo

        Public Shadows Function ShowDialog() As DialogResult
            Throw New NotImplementedException("issue 5: selección de proyecto (xESP110011)")
        End Function
    End Class
End Namespace
