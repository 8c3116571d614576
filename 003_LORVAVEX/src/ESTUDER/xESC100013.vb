Namespace ESTUDER
    ''' <summary>F12: the menu configuration (items of dbNIVMEN00 and their option files).</summary>
    Public Class xESC100013

        Public Shadows Function ShowDialog() As DialogResult
            Throw New NotImplementedException("issue 6: configuración del menú (xESC100013)")
        End Function
    End Class
End Namespace
