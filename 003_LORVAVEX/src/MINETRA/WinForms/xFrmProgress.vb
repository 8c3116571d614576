Namespace MINETRA.WinForms
    ''' <summary>
    ''' Shows the progress of a long task that writes one row per finished step into a table
    ''' (columns Paso and Descripcion): the bar advances and the last step's text is shown as each
    ''' row arrives, also while the task keeps the window's thread busy.
    ''' </summary>
    Public Class xFrmProgress
        Private ReadOnly m_ProgressTable As DataTable

        Public Sub New(ByVal progressTable As DataTable)
            InitializeComponent()
            m_ProgressTable = progressTable
            If m_ProgressTable IsNot Nothing Then AddHandler m_ProgressTable.RowChanged, AddressOf ProgressTable_RowChanged
        End Sub

        Private Sub ProgressTable_RowChanged(sender As Object, e As DataRowChangeEventArgs)
            If IsDisposed OrElse e.Action <> DataRowAction.Add Then Return
            ProgressBarControl1.Position = Math.Min(ProgressBarControl1.Properties.Maximum, m_ProgressTable.Rows.Count)
            If m_ProgressTable.Columns.Contains("Descripcion") Then StepLabel.Text = e.Row("Descripcion").ToString
            Refresh()
        End Sub

        Private Sub xFrmProgress_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
            If m_ProgressTable IsNot Nothing Then RemoveHandler m_ProgressTable.RowChanged, AddressOf ProgressTable_RowChanged
        End Sub
    End Class
End Namespace
