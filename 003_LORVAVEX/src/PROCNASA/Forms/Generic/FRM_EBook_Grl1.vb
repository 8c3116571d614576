Namespace PROCNASA.Forms.Generic
    ''' <summary>
    ''' Base of the classic eBOOK process windows: a title, the work area (grpAreaTrabajo) where the
    ''' deriving window puts its controls, the button bar (grpBotones) with Cancelar, and the status
    ''' bar StaBar whose panel 1 (StbpnlMensaje) carries hints and messages. bInicio marks the first
    ''' activation still to come and bContinua is the handlers' re-entrancy guard; both start True.
    ''' </summary>
    Public Class FRM_EBook_Grl1

        ''' <summary>True until the window's first activation has done its loading.</summary>
        Public bInicio As Boolean = True

        ''' <summary>Re-entrancy guard: a handler clears it while it runs and sets it again when done.</summary>
        Public bContinua As Boolean = True

        ''' <summary>Cancelar closes the window (a dialog answers Cancel).</summary>
        Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
            If IsDisposed Then Return
            DialogResult = DialogResult.Cancel
            Close()
        End Sub
    End Class
End Namespace
