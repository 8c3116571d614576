Namespace MINETRA.WinForms
    Partial Public Class MinetraMainMenuRibbonMDIForm

        ''' <summary>
        ''' Runs before the deriving window's Load: with nobody signed in yet (no directory login at
        ''' the start) the login dialog asks for the user. A failed or cancelled login closes the
        ''' window, and the deriving window's handlers do nothing meanwhile (bEnableEvents off).
        ''' </summary>
        Private Sub MinetraMainMenuRibbonMDIForm_Load(sender As Object, e As EventArgs) Handles Me.Load
            If PROCNASA.GLOBAL.gUsuario IsNot Nothing Then Return
            If (New ABCP.Classes.CLS_User).Login(Nothing, Me, False, Nothing, "") Then
                RecognizeUser()
            Else
                bEnableEvents = False
                BeginInvoke(New MethodInvoker(AddressOf Close))
            End If
        End Sub
    End Class
End Namespace
