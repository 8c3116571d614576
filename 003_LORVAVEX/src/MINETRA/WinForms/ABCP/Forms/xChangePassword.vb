Namespace MINETRA.WinForms.ABCP.Forms
    ''' <summary>Changes the password of the login UserLogin.</summary>
    Public Class xChangePassword
        Public Property UserLogin As String = ""

        Public Shadows Function ShowDialog() As DialogResult
            Throw New NotImplementedException("issue 5: cambio de contraseña (xChangePassword)")
        End Function
    End Class
End Namespace
