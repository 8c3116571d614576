Namespace MINETRA.WinForms.ABCP.Classes
    ''' <summary>The sign-in of a user into the program (or into another project).</summary>
    Public Class CLS_User

        ''' <summary>
        ''' Asks for login and password; True when they are right, with gUsuario then holding that user
        ''' (and, when changeProject is set, CONFIG switched to config).
        ''' </summary>
        Public Function Login(ByVal usuario As PROCNASA.Classes.CLS_USUARIO, ByVal owner As Form, ByVal changeProject As Boolean,
                              ByVal config As PROCNASA.BusinessLayer.CLS_Config99, ByVal projectName As String) As Boolean
            Throw New NotImplementedException("issue 4: diálogo de acceso (CLS_User.Login)")
        End Function
    End Class
End Namespace
