Imports System.Text.RegularExpressions

Namespace PROCNASA
    Partial Public Module Funciones

        ''' <summary>The legacy password-change dialog for the user (used when ForceUseOldEncrypt is set).</summary>
        Public Sub ChPass_(ByVal user As Classes.CLS_USUARIO)
            Throw New NotImplementedException("issue 5: cambio de contraseña con el cifrado anterior (ChPass_)")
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
