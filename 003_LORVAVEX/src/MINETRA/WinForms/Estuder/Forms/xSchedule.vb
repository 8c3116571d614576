Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.WinForms.Estuder.Forms
    ''' <summary>The schedule (Alt+A): the signed-in user's entries (dbAGENDA) by date, and a new entry.</summary>
    Public Class xSchedule
        ''' <summary>
        ''' Guard against re-entry: AddButton_Click clears it while it runs, so a second click
        ''' during its message boxes or reload is ignored. The Finally sets it back, even after the
        ''' early Return.
        ''' </summary>
        Private bEnableEvents As Boolean = True

        Private Sub xSchedule_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                Text = $"Agenda de {PROCNASA.GLOBAL.gUsuario.Login}"
                LoadEntries()
            Catch ex As Exception
                MessageBox.Show($"xSchedule_Load: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Rebinds the grid to the signed-in user's dbAGENDA rows in date order. It is called on
        ''' load and after each insert. The columns set below are found by the query's aliases Fecha
        ''' and Asunto, so renaming an alias breaks those lines.
        ''' </summary>
        Private Sub LoadEntries()
            EntriesDataGridView.DataSource = CLS_QUERY.Table_("SELECT FECHA AS Fecha, ASUNTO AS Asunto FROM dbAGENDA WHERE USUARIO=@Usuario ORDER BY FECHA",
                                                              PROCNASA.GLOBAL.CONFIG.EstuderConnectionString, CLS_QUERY.Param_("@Usuario", PROCNASA.GLOBAL.gUsuario.Login))
            ' An entry at 9:05 on 3 March 2024 shows as "03/03/2024 09:05".
            EntriesDataGridView.Columns("Fecha").DefaultCellStyle.Format = "dd/MM/yyyy HH:mm"
            EntriesDataGridView.Columns("Fecha").Width = 110
            EntriesDataGridView.Columns("Asunto").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End Sub

        Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    ' A subject of only spaces trims to "" and is rejected like an empty one.
                    If SubjectTextBox.Text.Trim = "" Then
                        MessageBox.Show("Capture el asunto.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                    ' Saves the trimmed subject and the picker's full date and time.
                    CLS_QUERY.Execute_("INSERT INTO dbAGENDA (USUARIO, FECHA, ASUNTO) VALUES (@Usuario, @Fecha, @Asunto)", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString,
                                       CLS_QUERY.Param_("@Usuario", PROCNASA.GLOBAL.gUsuario.Login), CLS_QUERY.Param_("@Fecha", EntryDateTimePicker.Value),
                                       CLS_QUERY.Param_("@Asunto", SubjectTextBox.Text.Trim))
                    SubjectTextBox.Clear()
                    ' Reloads so the new entry appears in its date position.
                    LoadEntries()
                Catch ex As Exception
                    MessageBox.Show($"AddButton_Click: {ex.Message}")
                Finally
                    bEnableEvents = True
                End Try
            End If
        End Sub
    End Class
End Namespace
