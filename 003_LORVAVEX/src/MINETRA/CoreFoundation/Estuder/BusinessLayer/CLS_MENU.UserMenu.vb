Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    Partial Public Class CLS_MENU

        ''' <summary>
        ''' The menu items (dbNIVMEN00) the main window builds its menu from, in key order; the
        ''' permissions of the user are applied by the caller.
        ''' </summary>
        Public Function GetMenuForUserMenu(ByVal user As PROCNASA.Classes.CLS_USUARIO) As DataTable
            Return GetMenu()
        End Function

        ''' <summary>Every menu item (dbNIVMEN00) in key order.</summary>
        Public Function GetMenu() As DataTable
            Return CLS_QUERY.Table_("SELECT ID, IDPADRE00, CLAVES00, OPCION00, DESCRI00, ACTIVA00, ACCESO00, PERMIT00, SISTEM00, PROGRAMA00 " &
                                    "FROM dbNIVMEN00 ORDER BY CLAVES00", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        End Function

        ''' <summary>The item of a dbNIVMEN00 row.</summary>
        Public Function GetMenuInfo(ByVal row As DataRow) As CLS_MenuInfo
            Dim info As New CLS_MenuInfo With {.Id = CInt(row("ID"))}
            If row.Table.Columns.Contains("PROGRAMA00") AndAlso Not IsDBNull(row("PROGRAMA00")) Then info.ProgramCode = row("PROGRAMA00").ToString.Trim
            Return info
        End Function
    End Class
End Namespace
