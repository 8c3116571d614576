Imports LORVAVEX.PROCNASA.Classes

Namespace ESTUDER
    ''' <summary>
    ''' Creates (Acceso Nothing) or edits a user's shortcut. Acceso is left set when the shortcut was
    ''' saved and Nothing when the dialog was cancelled.
    ''' </summary>
    Public Class frmConfigAccesoDirecto
        ''' <summary>Where the dialog was asked for, in the main window's client coordinates.</summary>
        Public Property Coord As Point
        Public Property Acceso As CLS_AccesoDirecto

        Public Shadows Function ShowDialog() As DialogResult
            Throw New NotImplementedException("issue 5: alta y edición de accesos directos (frmConfigAccesoDirecto)")
        End Function
    End Class
End Namespace
