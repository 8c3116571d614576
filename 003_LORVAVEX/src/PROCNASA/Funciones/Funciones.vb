Namespace PROCNASA
    ''' <summary>
    ''' Shared helpers of the forms. This part holds the F4 lookup dialog; other members are in the
    ''' module's other Partial files.
    ''' </summary>
    Partial Public Module Funciones

        ''' <summary>
        ''' The F4 lookup: a modal list of the rows of source showing up to four of its columns
        ''' (field1..field4 with their headers; an empty or unknown field name leaves that column out),
        ''' first filtered to the rows whose field1 contains searchText. Returns the chosen row of
        ''' source itself (with all its columns), or Nothing when the user cancels.
        ''' </summary>
        Public Function ayudaF4x_(ByVal source As DataTable, ByVal searchText As String, ByVal title As String,
                                  ByVal field1 As String, ByVal header1 As String,
                                  ByVal field2 As String, ByVal header2 As String,
                                  ByVal field3 As String, ByVal header3 As String,
                                  ByVal field4 As String, ByVal header4 As String) As DataRow
            If source Is Nothing Then Return Nothing
            Using dialog As New Forms.Generic.FRM_AyudaF4()
                dialog.SetList(source, If(title, ""), {field1, field2, field3, field4}, {header1, header2, header3, header4})
                dialog.SearchText = If(searchText, "").Trim()
                Dim owner As Form = Form.ActiveForm
                Dim answer As DialogResult = If(owner IsNot Nothing AndAlso Not owner.IsDisposed, dialog.ShowDialog(owner), dialog.ShowDialog())
                If answer <> DialogResult.OK Then Return Nothing
                Return dialog.SelectedRow
            End Using
        End Function
    End Module
End Namespace
