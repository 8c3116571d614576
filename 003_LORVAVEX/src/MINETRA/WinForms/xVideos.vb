Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace MINETRA.WinForms
    ''' <summary>
    ''' Shows a web page (documentation, downloads, training videos): its address, and its text once it
    ''' has been fetched; "Abrir en navegador" opens it in the system's browser.
    ''' </summary>
    Public Class xVideos
        ''' <summary>
        ''' Load reads this once to fill the address box and start the download. A blank value
        ''' leaves the page box as it is and the open button disabled.
        ''' </summary>
        Public Property Url As String = ""

        Private WithEvents PageClient As WebClient

        Private Sub xVideos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            UrlTextBox.Text = Url
            OpenButton.Enabled = Not String.IsNullOrWhiteSpace(Url)
            If String.IsNullOrWhiteSpace(Url) Then Return
            Try
                PageTextBox.Text = "Cargando página..."
                ' DownloadStringAsync returns at once and the text arrives in
                ' DownloadStringCompleted. A malformed address throws from New Uri here instead
                ' and is shown in the page box.
                PageClient = New WebClient With {.Encoding = Encoding.UTF8}
                PageClient.DownloadStringAsync(New Uri(Url))
            Catch ex As Exception
                PageTextBox.Text = $"No fue posible cargar la página: {ex.Message}"
            End Try
        End Sub

        Private Sub PageClient_DownloadStringCompleted(sender As Object, e As DownloadStringCompletedEventArgs) Handles PageClient.DownloadStringCompleted
            ' FormClosed cancels a pending download, and the IsDisposed check keeps a late
            ' completion from writing into controls that are already gone.
            If IsDisposed OrElse e.Cancelled Then Return
            PageTextBox.Text = If(e.Error Is Nothing, PageText(e.Result), $"No fue posible cargar la página: {e.Error.Message}")
        End Sub

        ''' <summary>The text of an HTML page: no scripts, styles or tags, entities decoded, one line per block.</summary>
        Private Shared Function PageText(ByVal html As String) As String
            ' Script and style blocks go first, content included, because stripping tags alone
            ' would leave their code as text. \1 ties the closing tag to the opening name, and
            ' Singleline lets .*? cross lines.
            Dim text As String = Regex.Replace(html, "<(script|style)[^>]*>.*?</\1\s*>", " ", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            ' Block-ending tags become line breaks before all other tags turn into spaces, so
            ' "<p>Uno</p><p>Dos</p>" ends up as "Uno" and "Dos" on two lines.
            text = Regex.Replace(text, "<(br|/p|/div|/h\d|/li|/tr)[^>]*>", vbCrLf, RegexOptions.IgnoreCase)
            ' Entities are decoded only after the tags are removed, so an encoded "&lt;b&gt;"
            ' survives as the literal text "<b>".
            text = WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", " "))
            ' Both CRLF and LF split lines. Runs of spaces, tabs and stray CRs collapse to one
            ' space, and lines left empty are dropped.
            Dim lines = text.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(l) Regex.Replace(l, "[ \t\r]+", " ").Trim).Where(Function(l) l <> "")
            Return String.Join(vbCrLf, lines)
        End Function

        Private Sub OpenButton_Click(sender As Object, e As EventArgs) Handles OpenButton.Click
            Try
                ' UseShellExecute hands the address to the system's default handler. Any failure
                ' is only reported.
                Process.Start(New ProcessStartInfo(Url) With {.UseShellExecute = True})
            Catch ex As Exception
                MessageBox.Show($"No fue posible abrir {Url}: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
            Close()
        End Sub

        Private Sub xVideos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
            ' Cancelling makes the completion handler see Cancelled and write nothing.
            If PageClient IsNot Nothing Then PageClient.CancelAsync()
        End Sub
    End Class
End Namespace
