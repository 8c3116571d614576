''' <summary>
''' Form that draws itself during Load via Show and DoEvents, and pumps messages again whenever
''' lblRegistros text changes.
''' </summary>
Public Class RP100010

#Region "Form Load"


    Private Sub RP100010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Show()
        Application.DoEvents()

    End Sub



    Private Sub lblRegistros_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRegistros.TextChanged

        Application.DoEvents()

    End Sub


#End Region
End Class
