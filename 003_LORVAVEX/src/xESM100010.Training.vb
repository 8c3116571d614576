''' <summary>The side toolbar's "Entrenamiento" opens the training area (ExecuteTrainingForm).</summary>
Partial Public Class xESM100010

    Private Sub XtraMinetraToolBar1_TrainingAreaClick(sender As Object, e As EventArgs) Handles XtraMinetraToolBar1.TrainingAreaClick
        ' bEnableEvents blocks a second click while the training form runs. Finally restores it,
        ' the cursor and an empty program message even when ExecuteTrainingForm throws.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ExecuteTrainingForm()
            Catch ex As Exception
                MessageBox.Show($"XtraMinetraToolBar1_TrainingAreaClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
End Class
