Imports System.Text.RegularExpressions

Namespace PROCNASA
    Partial Public Module Funciones

        ''' <summary>
        ''' The legacy password change for the user (used when ForceUseOldEncrypt is set). There is no
        ''' separate old cipher here: the password is kept as CLS_USUARIO.ExistUsuario_ compares it, so
        ''' this asks through the same dialog and leaves the user's Password up to date.
        ''' </summary>
        Public Sub ChPass_(ByVal user As Classes.CLS_USUARIO)
            Using dialog As New MINETRA.WinForms.ABCP.Forms.xChangePassword With {.UserLogin = user.Login}
                If dialog.ShowDialog() = DialogResult.OK Then user.Password = dialog.NuevaTextBox.Text
            End Using
        End Sub

        ''' <summary>Writes the error with the user's login to the trace log.</summary>
        Public Sub push_error_(ByVal user As Classes.CLS_USUARIO, ByVal ex As Exception)
            Dim login As String = If(user Is Nothing, "", user.Login)
            Trace.TraceError("{0:yyyy-MM-dd HH:mm:ss} [{1}] {2}{3}{4}", Now, login, If(ex Is Nothing, "", ex.Message), Environment.NewLine,
                             If(ex Is Nothing, "", ex.StackTrace))
        End Sub

        ''' <summary>
        ''' The text with only its letters and digits, so product and program codes compare alike
        ''' whatever spaces, dots or dashes they carry ("Cx-C " gives "CxC").
        ''' </summary>
        Public Function RemoveSpecialCharacters(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Return Regex.Replace(text, "[^\p{L}\p{N}]", "")
        End Function
    End Module
End Namespace
