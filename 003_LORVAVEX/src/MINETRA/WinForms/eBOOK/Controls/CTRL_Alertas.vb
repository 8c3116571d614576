Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace MINETRA.WinForms.eBOOK.Controls
    ''' <summary>
    ''' The list of the user's pending alerts shown in the main window. The user marks an alert as
    ''' attended or closes the list; ActionCompleted is raised after either.
    ''' </summary>
    Public Class CTRL_Alertas
        Private m_Alertas As List(Of CLS_AlertasConfigInfo)

        Public Event ActionCompleted(sender As Object, e As EventArgs)

        ''' <summary>True while the list is meant to be shown.</summary>
        Public Property controlIsVisible As Boolean

        ''' <summary>The alerts listed; Nothing for none.</summary>
        Public Property Alertas As List(Of CLS_AlertasConfigInfo)
            Get
                Return m_Alertas
            End Get
            Set(ByVal value As List(Of CLS_AlertasConfigInfo))
                m_Alertas = value
                AlertasListBox.Items.Clear()
                If value IsNot Nothing Then
                    For Each alerta As CLS_AlertasConfigInfo In value
                        AlertasListBox.Items.Add(If(alerta.Fecha = Date.MinValue, "", alerta.Fecha.ToString("dd/MM/yyyy") & "  ") & alerta.Descripcion)
                    Next
                End If
                If AlertasListBox.Items.Count > 0 Then AlertasListBox.SelectedIndex = 0
            End Set
        End Property

        ''' <summary>Reloads the pending alerts; the list stays shown only while it is meant to be and has alerts.</summary>
        Public Sub GetActiveAlerts()
            Alertas = (New CLS_AlertasConfigBAL).VerifyNewAlerts()
            Visible = controlIsVisible AndAlso m_Alertas IsNot Nothing AndAlso m_Alertas.Count > 0
        End Sub

        Private Sub AtendidaButton_Click(sender As Object, e As EventArgs) Handles AtendidaButton.Click
            Try
                Dim index As Integer = AlertasListBox.SelectedIndex
                If m_Alertas Is Nothing OrElse index < 0 OrElse index >= m_Alertas.Count Then Return
                Cursor = Cursors.WaitCursor
                Dim AlertasBAL As New CLS_AlertasConfigBAL
                AlertasBAL.MarkAsAttended(m_Alertas(index).Id)
                GetActiveAlerts()
                RaiseEvent ActionCompleted(Me, EventArgs.Empty)
            Catch ex As Exception
                MessageBox.Show($"CTRL_Alertas: {ex.Message}")
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub CerrarButton_Click(sender As Object, e As EventArgs) Handles CerrarButton.Click
            controlIsVisible = False
            Visible = False
            RaiseEvent ActionCompleted(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
