Imports System.IO
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.WinForms.Estuder.Forms
    ''' <summary>
    ''' Backup of the project (F11): the Estuder, Pass and System databases into one backup file, one
    ''' backup set each (BACKUP DATABASE ... TO DISK). The file is written by the database server, so
    ''' its path is one of the server's machine.
    ''' </summary>
    Public Class xBackupProject
        Private bEnableEvents As Boolean = True

        Private Sub xBackupProject_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Dim config As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG
            DatabasesValueLabel.Text = $"{config.DbEstuder}, {config.DbPass}, {config.DbSystem}"
            FileTextBox.Text = Path.Combine(Environment.CurrentDirectory, $"{config.ProjectName}_{Now:yyyyMMdd_HHmmss}.bak")
        End Sub

        Private Sub BackupButton_Click(sender As Object, e As EventArgs) Handles BackupButton.Click
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    Dim fileName As String = FileTextBox.Text.Trim
                    If fileName = "" Then
                        MessageBox.Show("Capture el archivo del respaldo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                    Dim config As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG
                    Dim databases = {(config.DbEstuder, config.EstuderConnectionString), (config.DbPass, config.PassConnectionString), (config.DbSystem, config.SystemConnectionString)}
                    ' The first set starts the file anew; the others are added to it.
                    For i As Integer = 0 To databases.Length - 1
                        CLS_QUERY.Execute_($"BACKUP DATABASE [{databases(i).Item1.Replace("]", "]]")}] TO DISK = @Archivo WITH {If(i = 0, "INIT", "NOINIT")}",
                                           databases(i).Item2, CLS_QUERY.Param_("@Archivo", fileName))
                    Next
                    MessageBox.Show($"El respaldo del proyecto quedó en {fileName}.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Close()
                Catch ex As Exception
                    MessageBox.Show($"BackupButton_Click: {ex.Message}")
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End Sub
    End Class
End Namespace
