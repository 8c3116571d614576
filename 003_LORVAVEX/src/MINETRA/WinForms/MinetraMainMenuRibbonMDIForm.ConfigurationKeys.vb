Namespace MINETRA.WinForms
    ''' <summary>
    ''' The main window's keys F1 (documentation), F5 (general configuration), F8 (users), F11
    ''' (backup of the project) and Alt+A (schedule): each opens its window over the main one.
    ''' </summary>
    Partial Public Class MinetraMainMenuRibbonMDIForm

        ''' <summary>
        ''' F1: the documentation page of this program and window, at the address of the setting
        ''' DocumentationUrl ({0} the program, {1} the window).
        ''' </summary>
        Public Sub PerformEstuderDocumentationForm()
            Using viewer As New xVideos
                viewer.Text = "Documentación"
                viewer.Url = String.Format(My.Settings.DocumentationUrl, Uri.EscapeDataString(My.Resources.AssemblyName), Uri.EscapeDataString(Name))
                viewer.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>F11: backup of the project's databases.</summary>
        Public Sub PerformBackupProject()
            Using form As New Estuder.Forms.xBackupProject
                form.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>F5: the general (client) configuration.</summary>
        Public Sub PerformEstuderGeneralConfiguration()
            Using form As New Estuder.Forms.xGeneralConfiguration
                form.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>F8: users administration.</summary>
        Public Sub PerformABCPForm()
            Using form As New ABCP.Forms.xUsers
                form.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>Alt+A: the schedule of the signed-in user.</summary>
        Public Sub PerformScheduleForm()
            Using form As New Estuder.Forms.xSchedule
                form.ShowDialog(Me)
            End Using
        End Sub
    End Class
End Namespace
