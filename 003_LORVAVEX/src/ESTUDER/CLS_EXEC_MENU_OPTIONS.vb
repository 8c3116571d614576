Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace ESTUDER
    ''' <summary>Runs a menu option by its action type (MOD_ACTION_TYPESx) for the main window.</summary>
    Public Class CLS_EXEC_MENU_OPTIONS
        ''' <summary>The main window the option is run for.</summary>
        Public Property ParentForm As Form

        ''' <summary>Runs the option (the main window passes 1 and 0).</summary>
        Public Sub ExecuteOptionMenu(ByVal MenuOption As CLS_MenuOptionInfo, ByVal Mode As Integer, ByVal Flag As Integer)
            Throw New NotImplementedException("issue 8: ejecutar la opción de menú según su tipo (ExecuteOptionMenu)")
        End Sub
    End Class
End Namespace
