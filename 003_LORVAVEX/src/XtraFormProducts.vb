' Shows a dialog that lists products as coloured cards and records whether the user chose to
' update them. The Load handler builds one card per ProductList entry and stacks the cards in the
' scrolling Panel. Entries with TipoInstalacion = 1 get red tones and the tag "Necesario", and all
' others get blue tones and "Opcional". The update button sets UpdateProducts only when
' activeUpdate is true. FormClosing reads the private Result field to tell an accepted update
' apart from a cancel.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Public Class XtraFormProducts

    ''' <summary>
    ''' Read only by the Load handler, so it must be assigned before the form is shown; a Nothing
    ''' list makes the For Each throw.
    ''' </summary>
    Public Property ProductList As List(Of CLS_ProductoSatelliteInfo)
    ''' <summary>
    ''' Output for the caller: it ends True only after the update button is pressed while
    ''' activeUpdate is set.
    ''' </summary>
    Public Property UpdateProducts As Boolean = False
    ''' <summary>
    ''' Gates the update button and decides whether closing without updating asks for confirmation.
    ''' </summary>
    Public Property activeUpdate As Boolean = False

    ''' <summary>
    ''' Stays No until an update is accepted; FormClosing uses it to skip the cancel confirmation
    ''' after an accepted update.
    ''' </summary>
    Private Result As DialogResult = DialogResult.No

    Private Sub XtraFormProducts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Actualización de producto"
        Panel.AutoScroll = True
        ' Cards are 69 px tall and the step is 74, leaving a 5 px gap, so cards start at y = 3,
        ' 77, 151 and so on.
        Dim cardTop As Integer = 3
        For Each product As CLS_ProductoSatelliteInfo In ProductList
            Dim panel1 As System.Windows.Forms.Panel
            panel1 = New System.Windows.Forms.Panel
            panel1.Size = New Size(388, 69)
            panel1.Location = New Point(3, cardTop)
            panel1.Padding = New Padding(2)
            If product.TipoInstalacion = 1 Then
                panel1.BackColor = Color.FromArgb(255, 111, 111)
            Else
                panel1.BackColor = Color.FromArgb(64, 120, 254)
            End If

            panel1.AccessibleName = "1"
            '- internal panel
            Dim panel2 As System.Windows.Forms.Label = New Label
            If product.TipoInstalacion = 1 Then
                panel2.BackColor = Color.FromArgb(245, 231, 231)
            Else
                panel2.BackColor = Color.FromArgb(231, 242, 245)
            End If

            panel2.Location = New Point(panel1.Padding.Left, panel1.Padding.Top)
            panel2.Size = New Size(panel1.Width - panel1.Padding.Horizontal, panel1.Height - panel1.Padding.Vertical)

            Dim label1 As System.Windows.Forms.Label = New Label
            label1.Size = New Size(100, 13)
            label1.Location = New Point(66, 20)
            If product.TipoInstalacion = 1 Then
                label1.BackColor = Color.FromArgb(245, 231, 231)
            Else
                label1.BackColor = Color.FromArgb(231, 242, 245)
            End If

            label1.ForeColor = Color.FromArgb(64, 64, 64)
            label1.Text = product.Name
            label1.TextAlign = ContentAlignment.MiddleLeft
            label1.Font = New Font(label1.Font.Name, 9.0!, FontStyle.Bold)

            Dim label2 As System.Windows.Forms.Label = New Label
            label2.Size = New Size(70, 13)
            label2.Location = New Point(220, 22)
            If product.TipoInstalacion = 1 Then
                label2.BackColor = Color.FromArgb(245, 231, 231)
            Else
                label2.BackColor = Color.FromArgb(231, 242, 245)
            End If

            label2.ForeColor = Color.FromArgb(64, 64, 64)
            label2.Text = "v" + product.Version
            label2.TextAlign = ContentAlignment.MiddleCenter
            label2.Font = New Font(label2.Font.Name, 6.5!, FontStyle.Bold)

            Dim label3 As System.Windows.Forms.Label = New Label
            label3.Size = New Size(50, 12)
            label3.Location = New Point(333, 2)
            If product.TipoInstalacion = 1 Then
                label3.BackColor = Color.FromArgb(245, 231, 231)
            Else
                label3.BackColor = Color.FromArgb(231, 242, 245)
            End If

            label3.ForeColor = Color.FromArgb(51, 63, 80)
            If product.TipoInstalacion = 1 Then
                label3.Text = "Necesario"
            Else
                label3.Text = "Opcional"
            End If
            label3.TextAlign = ContentAlignment.MiddleRight
            label3.Font = New Font(label2.Font.Name, 6.5!)

            Dim label4 As System.Windows.Forms.Label = New Label
            label4.Size = New Size(100, 12)
            label4.Location = New Point(66, 40)
            If product.TipoInstalacion = 1 Then
                label4.BackColor = Color.FromArgb(245, 231, 231)
            Else
                label4.BackColor = Color.FromArgb(231, 242, 245)
            End If

            label4.ForeColor = Color.FromArgb(67, 68, 70)
            label4.Text = "Novedades"
            label4.TextAlign = ContentAlignment.MiddleLeft
            label4.Font = New Font(label1.Font.Name, 7.0!)

            Dim label5 As System.Windows.Forms.LinkLabel = New LinkLabel
            label5.AutoSize = True
            label5.Location = New Point(66, 52)
            If product.TipoInstalacion = 1 Then
                label5.BackColor = Color.FromArgb(245, 231, 231)
            Else
                label5.BackColor = Color.FromArgb(231, 242, 245)
            End If

            label5.Text = "Ver Boletín"
            ' The link data is the URL, and its length is 1 when the URL is Nothing. The URL is
            ' opened by the Click handler below, not by LinkClicked.
            label5.Links.Add(0, If(product.URLBoletin Is Nothing, 1, product.URLBoletin.Length), product.URLBoletin)
            label5.TextAlign = ContentAlignment.MiddleLeft
            label5.Font = New Font(label1.Font.Name, 6.5!)
            ' The handler is attached only for a non-empty URL, so a card without one has an inert
            ' link.
            If product.URLBoletin IsNot Nothing AndAlso product.URLBoletin <> "" Then
                AddHandler label5.Click, Sub(s As Object, ev As EventArgs)
                                             Process.Start(product.URLBoletin)
                                         End Sub
            End If

            Panel.Controls.Add(panel1)
            panel1.Controls.Add(label1)
            panel1.Controls.Add(label2)
            panel1.Controls.Add(label3)
            panel1.Controls.Add(label4)
            panel1.Controls.Add(label5)

            ' Icon holds base64 image bytes. The picture sits at the card's left edge, which is
            ' why the text labels start at x = 66.
            If Not String.IsNullOrEmpty(product.Icon) Then
                Dim img As Image = Image.FromStream(New MemoryStream(Convert.FromBase64String(product.Icon)))
                Dim pictureBox1 = New PictureBox
                pictureBox1.Location = New Point(5, 5)
                pictureBox1.Size = New Size(59, 58)
                pictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                pictureBox1.Image = img
                pictureBox1.BackColor = Color.FromArgb(255, 255, 255)
                panel1.Controls.Add(pictureBox1)
            End If
            ' Controls added earlier stay in front in the z-order, so adding the background label
            ' last keeps it behind the text and the icon.
            panel1.Controls.Add(panel2)
            cardTop += 74
        Next
        ' Gives the update button focus so Enter triggers it.
        UpdateSimpleButton.[Select]()
    End Sub

    Private Sub UpdateSimpleButton_Click(sender As Object, e As EventArgs) Handles UpdateSimpleButton.Click
        If activeUpdate Then
            Me.UpdateProducts = True
            Result = DialogResult.Yes
            ' Setting DialogResult closes a modal form. FormClosing then sees Result = Yes and
            ' skips the confirmation.
            Me.DialogResult = DialogResult.OK
        Else
            ' Without rights the dialog stays open and nothing changes.
            MessageBox.Show("Para llevar a cabo actualizaciones de productos, se requiere tener privilegios de administrador. Si necesita realizar estas actualizaciones, le recomendamos ponerse en contacto con el administrador.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
    End Sub

    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        UpdateProducts = False
        ' Close raises FormClosing, which may still ask for confirmation and cancel the close.
        Me.Close()
    End Sub

    Private Sub XtraFormProducts_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The confirmation is asked only when an update was possible but not accepted.
        If Result = DialogResult.No AndAlso activeUpdate Then
            If MessageBox.Show("¿Realmente desea cancelar?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                e.Cancel = True
                Return
            Else
                UpdateProducts = False
                ' The dialog reports OK even on cancel, so callers must check UpdateProducts
                ' rather than the dialog result.
                Me.DialogResult = DialogResult.OK
            End If
        ElseIf Not UpdateProducts Then
            UpdateProducts = False
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

End Class
