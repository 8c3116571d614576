Namespace MINETRA.WinForms
    Partial Public Class MinetraMainMenuRibbonMDIForm

        ''' <summary>
        ''' Runs the menu entry optionCode of the eBOOK administration menu (xEBM100012); optionName
        ''' is the handler that asks, for the log.
        ''' </summary>
        Public Sub PerformOption(ByVal optionName As String, ByVal optionCode As String)
            Throw New NotImplementedException("issue 9: PerformOption(" & optionName & ", " & optionCode & ") del menú de administración de eBOOK")
        End Sub
    End Class
End Namespace
