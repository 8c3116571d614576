' Stand-in for AxSHDocVw.AxWebBrowser (the ActiveX "Microsoft Web Browser" wrapper made by aximp), not the real
' control: there is no COM here. Navigate fetches the page over HTTP with WebClient and shows it, in a
' System.Windows.Forms.WebBrowser on the .NET Framework, or as plain text (tables as aligned columns) under Mono,
' whose WebBrowser has no engine here.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace AxSHDocVw
    Public Class AxWebBrowser
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Text As TextBox
        Private m_Browser As WebBrowser

        Public Sub New()
            m_Text = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                                       .Dock = DockStyle.Fill, .Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, 9.0!)}
            Controls.Add(m_Text)
        End Sub

        ''' <summary>The persisted ActiveX state the designer sets; kept, not used.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State

        ''' <summary>
        ''' The real AxWebBrowser navigates asynchronously and raises events such as
        ''' NavigateComplete2 and DocumentComplete. This stub blocks until the download ends and
        ''' raises no events.
        ''' </summary>
        Public Sub Navigate(ByVal URL As String)
            Dim html As String
            Try
                Using client As New WebClient()
                    client.Encoding = Encoding.UTF8
                    html = client.DownloadString(URL)
                End Using
            Catch ex As WebException
                html = Nothing
                Dim response = TryCast(ex.Response, HttpWebResponse)
                If response IsNot Nothing Then
                    Using reader As New IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                        html = reader.ReadToEnd()
                    End Using
                End If
                If String.IsNullOrEmpty(html) Then html = "<p>No se pudo abrir " & WebUtility.HtmlEncode(URL) & ": " & WebUtility.HtmlEncode(ex.Message) & "</p>"
            End Try

            If Type.GetType("Mono.Runtime") Is Nothing Then
                If m_Browser Is Nothing Then
                    m_Browser = New WebBrowser With {.Dock = DockStyle.Fill}
                    Controls.Remove(m_Text)
                    Controls.Add(m_Browser)
                End If
                m_Browser.DocumentText = html
            Else
                m_Text.Text = HtmlToText(html)
            End If
        End Sub

        ''' <summary>The page as text: headings and paragraphs as lines, each table as aligned columns.</summary>
        Public Shared Function HtmlToText(ByVal html As String) As String
            Dim body As String = Regex.Replace(html, "<(head|script|style)\b.*?</\1\s*>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            body = Regex.Replace(body, "<table\b.*?</table\s*>", Function(m) vbLf & TableToText(m.Value) & vbLf, RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            body = Regex.Replace(body, "<br\s*/?>|</(p|h\d|div|li|tr)\s*>", vbLf, RegexOptions.IgnoreCase)
            body = WebUtility.HtmlDecode(Regex.Replace(body, "<[^>]*>", ""))
            Dim lines = body.Replace(vbCr, "").Split(ControlChars.Lf).Select(Function(l) l.TrimEnd()).ToList()
            Dim result As New StringBuilder
            Dim blank As Boolean = True
            For Each line In lines
                If line.Trim() = "" Then
                    If Not blank Then result.Append(vbCrLf)
                    blank = True
                Else
                    result.Append(line).Append(vbCrLf)
                    blank = False
                End If
            Next
            Return result.ToString().TrimEnd()
        End Function

        Private Shared Function TableToText(ByVal table As String) As String
            Dim rows As New List(Of List(Of String))
            For Each row As Match In Regex.Matches(table, "<tr\b.*?</tr\s*>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                Dim cells As New List(Of String)
                For Each cell As Match In Regex.Matches(row.Value, "<t[dh]\b[^>]*>(.*?)</t[dh]\s*>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                    cells.Add(WebUtility.HtmlDecode(Regex.Replace(cell.Groups(1).Value, "<[^>]*>", "")).Trim())
                Next
                rows.Add(cells)
            Next
            Dim widths As New List(Of Integer)
            For Each cells In rows
                For i = 0 To cells.Count - 1
                    If i >= widths.Count Then widths.Add(0)
                    widths(i) = Math.Max(widths(i), cells(i).Length)
                Next
            Next
            Dim text As New StringBuilder
            For Each cells In rows
                text.Append(String.Join("  ", cells.Select(Function(c, i) c.PadRight(widths(i))))).Append(vbLf)
            Next
            Return text.ToString()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
