Namespace MINETRA.WinForms
    ''' <summary>
    ''' Base of the program's ribbon windows: the ribbon, the client panel that hosts the window's
    ''' content, the small image collection and the status bar (form name, message, progress), with
    ''' the guards bStart (first load) and bEnableEvents (re-entrancy).
    ''' </summary>
    Partial Public Class eBookGeneralRibbonForm

        ''' <summary>True until the first load has run its work.</summary>
        Public bStart As Boolean = True

        ''' <summary>Re-entrancy guard of the handlers: cleared while one runs, so events its work raises are ignored.</summary>
        Public bEnableEvents As Boolean = True

        ''' <summary>Address of the window's documentation.</summary>
        Public Property UrlDocumentation As String = ""

        ''' <summary>Shows the message in the status bar ("" clears it).</summary>
        Public Sub SetProgramMessage(ByVal message As String)
            ProgramMessageBarStaticItem.Caption = If(message, "")
            GeneralRibbonStatusBar.Update()
        End Sub
    End Class
End Namespace
