Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

Namespace ESTUDER
    ''' <summary>
    ''' Project switch: the user picks one of Projects (the project in use is marked and chosen at
    ''' first); with OK, SelectedProject is the choice.
    ''' </summary>
    Public Class xESP110011
        Public Property Projects As List(Of CLS_ProjectInfo)
        Public Property SelectedProject As CLS_ProjectInfo

        Private Sub xESP110011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            ' With no CONFIG loaded the current code is 0, so an item is marked "(actual)" only if
            ' a project has code 0.
            Dim current As Integer = If(PROCNASA.GLOBAL.CONFIG Is Nothing, 0, PROCNASA.GLOBAL.CONFIG.ProjectCode)
            ProyectosListBox.Items.Clear()
            ' A Nothing Projects is treated as an empty list, which leaves the list box empty and
            ' OK disabled. Items are added in Projects order, so the click handler can map
            ' SelectedIndex straight back into Projects.
            For Each project As CLS_ProjectInfo In If(Projects, New List(Of CLS_ProjectInfo))
                ProyectosListBox.Items.Add($"{project.Id} - {project.Name}{If(project.Id = current, "  (actual)", "")}")
                ' Selecting while adding means that, if several projects share the current code,
                ' the last of them ends up selected.
                If project.Id = current Then ProyectosListBox.SelectedIndex = ProyectosListBox.Items.Count - 1
            Next
            If ProyectosListBox.Items.Count = 0 Then
                InstruccionLabel.Text = "No hay proyectos registrados en este equipo."
            ElseIf ProyectosListBox.SelectedIndex < 0 Then
                ' When no item matches the current project, the first one is preselected so OK
                ' always starts with a choice.
                ProyectosListBox.SelectedIndex = 0
            End If
            AceptarButton.Enabled = ProyectosListBox.Items.Count > 0
        End Sub

        ''' <summary>
        ''' Handles both OK and a double-click on the list. With nothing selected it returns and the
        ''' dialog stays open.
        ''' </summary>
        Private Sub AceptarButton_Click(sender As Object, e As EventArgs) Handles AceptarButton.Click, ProyectosListBox.DoubleClick
            If ProyectosListBox.SelectedIndex < 0 Then Return
            SelectedProject = Projects(ProyectosListBox.SelectedIndex)
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
