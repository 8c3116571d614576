Namespace PROCNASA.Classes
    ''' <summary>Sends keystrokes to the active window.</summary>
    Public Module Keysend
        ''' <summary>
        ''' Sends keys written in SendKeys syntax ("%{I}" is Alt+I). lParam is kept for the callers and
        ''' not used.
        ''' </summary>
        Public Sub Sendkey(ByVal keys As String, ByVal lParam As Short)
            If String.IsNullOrEmpty(keys) Then Return
            SendKeys.Send(keys)
        End Sub
    End Module
End Namespace
