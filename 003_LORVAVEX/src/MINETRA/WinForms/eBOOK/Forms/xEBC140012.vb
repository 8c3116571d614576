Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.WinForms.eBOOK.Forms
    ''' <summary>
    ''' Picks an F4 help definition (dbTAB_EST, System database). CurrentHelp (a TAB_ID) preselects
    ''' one; after Aceptar, SelectedHelp holds the chosen one.
    ''' </summary>
    Public Class xEBC140012

        ''' <summary>The TAB_ID to preselect (Nothing or "" for none).</summary>
        Public Property CurrentHelp As Object

        ''' <summary>The help the user accepted, Nothing until then.</summary>
        Public ReadOnly Property SelectedHelp As CLS_HelpInfo

        ''' <summary>
        ''' Fills the list from dbTAB_EST in description order, turning each row into a CLS_HelpInfo
        ''' and selecting the one that matches CurrentHelp as it is added. Any failure, such as the
        ''' query failing or CInt meeting a null TAB_ID, ends the loop in the Catch. The list then
        ''' keeps the rows added before the failure.
        ''' </summary>
        Private Sub xEBC140012_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                Dim helps As DataTable = CLS_QUERY.Table_("SELECT TAB_ID, DESCRIP FROM dbTAB_EST ORDER BY DESCRIP",
                                                          PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                lstAyudas.Items.Clear()
                For Each r As DataRow In helps.Rows
                    ' A null DESCRIP becomes "", so the Format handler never concatenates DBNull.
                    Dim help As New CLS_HelpInfo With {.Id = CInt(r("TAB_ID")), .Description = If(IsDBNull(r("DESCRIP")), "", r("DESCRIP").ToString.Trim)}
                    Dim index As Integer = lstAyudas.Items.Add(help)
                    ' The match is made on text after trimming, so " 7" or the integer 7 both
                    ' select Id 7, while "07" does not. When several rows share that Id, the last
                    ' one added stays selected.
                    If CurrentHelp IsNot Nothing AndAlso Not IsDBNull(CurrentHelp) AndAlso CurrentHelp.ToString.Trim = help.Id.ToString Then
                        lstAyudas.SelectedIndex = index
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show("Error en xEBC140012.Load: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Items show as description then id, for example "Ventas  (7)". Items that are not
        ''' CLS_HelpInfo keep their default text.
        ''' </summary>
        Private Sub lstAyudas_Format(sender As Object, e As ListControlConvertEventArgs) Handles lstAyudas.Format
            Dim help As CLS_HelpInfo = TryCast(e.ListItem, CLS_HelpInfo)
            If help IsNot Nothing Then e.Value = help.Description & "  (" & help.Id & ")"
        End Sub

        ''' <summary>
        ''' Shared by Aceptar and double click. With nothing selected it only shows a message and
        ''' the dialog stays open, so SelectedHelp is set only together with DialogResult OK.
        ''' </summary>
        Private Sub Accept()
            Dim help As CLS_HelpInfo = TryCast(lstAyudas.SelectedItem, CLS_HelpInfo)
            If help Is Nothing Then
                MessageBox.Show("Seleccione una ayuda de la lista.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The backing field is written because SelectedHelp is read-only.
            _SelectedHelp = help
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            Accept()
        End Sub

        Private Sub lstAyudas_DoubleClick(sender As Object, e As EventArgs) Handles lstAyudas.DoubleClick
            ' Checking the selection first keeps a double click on an empty list from showing the
            ' "select one" message.
            If lstAyudas.SelectedItem IsNot Nothing Then Accept()
        End Sub

        Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
            ' Clearing it means a caller that shows the same form again reads Nothing after a
            ' Cancel.
            _SelectedHelp = Nothing
            DialogResult = DialogResult.Cancel
            Close()
        End Sub
    End Class
End Namespace
