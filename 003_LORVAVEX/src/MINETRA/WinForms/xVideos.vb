Namespace MINETRA.WinForms
    ''' <summary>Shows a web address (downloads, training videos) and opens it in the system's browser.</summary>
    Public Class xVideos
        Public Property Url As String = ""

        Private Sub xVideos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            UrlTextBox.Text = Url
            OpenButton.Enabled = Not String.IsNullOrWhiteSpace(Url)
        End Sub

        Private Sub OpenButton_Click(sender As Object, e As EventArgs) Handles OpenButton.Click
            Try
                Process.Start(New ProcessStartInfo(Url) With {.UseShellExecute = True})
            Catch ex As Exception
                MessageBox.Show($"No fue posible abrir {Url}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
            Close()
        End Sub
    End Class
End Namespace
