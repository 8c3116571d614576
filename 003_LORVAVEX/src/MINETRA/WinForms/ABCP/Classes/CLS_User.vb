Namespace MINETRA.WinForms.ABCP.Classes
    ''' <summary>The sign-in of a user into the program (or into another project).</summary>
    Public Class CLS_User

        ''' <summary>
        ''' Asks for login and password (the dialog xLogin, over owner); True when they are right, with
        ''' gUsuario then holding that user. With changeProject the login is checked in the Pass
        ''' database of config, and CONFIG becomes config (saved, so the next start opens that project).
        ''' usuario, when given, fills in the login.
        ''' </summary>
        Public Function Login(ByVal usuario As PROCNASA.Classes.CLS_USUARIO, ByVal owner As Form, ByVal changeProject As Boolean,
                              ByVal config As PROCNASA.BusinessLayer.CLS_Config99, ByVal projectName As String) As Boolean
            Dim target As PROCNASA.BusinessLayer.CLS_Config99 = If(changeProject AndAlso config IsNot Nothing, config, PROCNASA.GLOBAL.CONFIG)
            Using dialog As New Forms.xLogin
                dialog.PassConnectionString = target.PassConnectionString
                dialog.ProjectName = If(String.IsNullOrEmpty(projectName), target.ProjectName, projectName)
                If usuario IsNot Nothing Then dialog.Login = usuario.Login
                Dim answer As DialogResult = If(owner IsNot Nothing AndAlso owner.Visible, dialog.ShowDialog(owner), dialog.ShowDialog())
                If answer <> DialogResult.OK Then Return False

                If target IsNot PROCNASA.GLOBAL.CONFIG Then
                    target.LoadXMLSchema()
                    target.Save()
                    PROCNASA.GLOBAL.CONFIG = target
                    target.CONN_STRING_SIST = target.EstuderConnectionString
                    target.CONN_STRING_PASS = target.PassConnectionString
                    target.CONN_STRING_BOOK = target.SystemConnectionString
                End If
                Dim user As PROCNASA.Classes.CLS_USUARIO = PROCNASA.Classes.CLS_USUARIO.GetUsuarioByLogin_(dialog.Login)
                If user Is Nothing Then Return False
                PROCNASA.GLOBAL.gUsuario = user
                Return True
            End Using
        End Function
    End Class
End Namespace
