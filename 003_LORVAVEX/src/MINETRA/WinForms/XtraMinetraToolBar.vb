Namespace MINETRA.WinForms
    ''' <summary>
    ''' The main window's side toolbar. "Productos" opens the product (satellite) management of
    ''' CHK_NET; ProductsFormClosed is raised when that program ends, so the window can rebuild its
    ''' menus and check the versions again. "Entrenamiento" raises TrainingAreaClick, for the window
    ''' to open the training area of the installed products.
    ''' </summary>
    Public Class XtraMinetraToolBar

        Public Event ProductsFormClosed(sender As Object, e As EventArgs)
        Public Event TrainingAreaClick(sender As Object, e As EventArgs)

        Private Sub TrainingToolStripButton_Click(sender As Object, e As EventArgs) Handles TrainingToolStripButton.Click
            RaiseEvent TrainingAreaClick(Me, EventArgs.Empty)
        End Sub

        Private Sub ProductsToolStripButton_Click(sender As Object, e As EventArgs) Handles ProductsToolStripButton.Click
            Try
                Dim Level As Integer = If(PROCNASA.GLOBAL.gUsuario IsNot Nothing AndAlso PROCNASA.GLOBAL.gUsuario.Nivel = 1, 1, 0)
                Dim Program As Process = (New Chk_Net.CLS_ChkNet).ExecuteSatelliteManagmentFormWithPermissions(Level)
                If Program Is Nothing Then Return
                ProductsToolStripButton.Enabled = False
                AddHandler Program.Exited, AddressOf ProductsProgram_Exited
                Program.EnableRaisingEvents = True
            Catch ex As Exception
                MessageBox.Show($"XtraMinetraToolBar: {ex.Message}")
            End Try
        End Sub

        ''' <summary>Runs on a worker thread; the event is raised on the window's thread.</summary>
        Private Sub ProductsProgram_Exited(sender As Object, e As EventArgs)
            If IsDisposed Then Return
            BeginInvoke(New MethodInvoker(Sub()
                                              ProductsToolStripButton.Enabled = True
                                              RaiseEvent ProductsFormClosed(Me, EventArgs.Empty)
                                          End Sub))
        End Sub
    End Class
End Namespace
