Namespace ESTUDER
    ''' <summary>A modal message with an Aceptar button; the caller writes the text into lblInfo.</summary>
    Public Class frmMessage
        Private Sub AceptarButton_Click(sender As Object, e As EventArgs) Handles AceptarButton.Click
            Close()
        End Sub
    End Class
End Namespace
