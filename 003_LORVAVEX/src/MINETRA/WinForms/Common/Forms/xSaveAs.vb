Namespace MINETRA.WinForms.Common.Forms
    ''' <summary>
    ''' Asks for a name. Aceptar refuses an empty name and one of NotAllowedNames (any case);
    ''' SelectedName holds the accepted name, trimmed.
    ''' </summary>
    Public Class xSaveAs

        ''' <summary>Names already taken; Nothing allows any name.</summary>
        Public Property NotAllowedNames As List(Of String)

        ''' <summary>The name the user accepted ("" until then).</summary>
        Public ReadOnly Property SelectedName As String = ""

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            Dim name As String = txtNombre.Text.Trim()
            If name.Length = 0 Then
                MessageBox.Show("Escriba un nombre.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtNombre.Focus()
                Return
            End If
            If NotAllowedNames IsNot Nothing AndAlso NotAllowedNames.Any(Function(n) String.Equals(If(n, "").Trim(), name, StringComparison.OrdinalIgnoreCase)) Then
                MessageBox.Show("Ya existe un elemento con el nombre '" & name & "'. Escriba otro nombre.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtNombre.SelectAll()
                txtNombre.Focus()
                Return
            End If
            _SelectedName = name
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
            _SelectedName = ""
            DialogResult = DialogResult.Cancel
            Close()
        End Sub
    End Class
End Namespace
