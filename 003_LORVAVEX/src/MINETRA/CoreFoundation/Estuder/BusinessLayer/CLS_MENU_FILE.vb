Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    ''' <summary>The option files (dbDBFILE01) of the menu items: what an item runs and its icon.</summary>
    Public Class CLS_MENU_FILE

        ''' <summary>The option of menu item menuId (its first option file), or Nothing when it has none.</summary>
        Public Function GetMenuOption(ByVal menuId As Integer) As CLS_MenuOptionInfo
            Dim dt As DataTable = CLS_QUERY.Table_("SELECT TOP 1 ID, IDPADRE01, DESCCT01, DESCLG01 FROM dbDBFILE01 WHERE IDPADRE01=@Id ORDER BY ID",
                                                   PROCNASA.GLOBAL.CONFIG.EstuderConnectionString, CLS_QUERY.Param_("@Id", menuId))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Return New CLS_MenuOptionInfo With {
                .Id = CInt(r("ID")),
                .MenuId = CInt(r("IDPADRE01")),
                .ShortDescription = If(IsDBNull(r("DESCCT01")), "", r("DESCCT01").ToString.Trim),
                .LongDescription = If(IsDBNull(r("DESCLG01")), "", r("DESCLG01").ToString.Trim)}
        End Function

        ''' <summary>The option files with their menu item (IDPADRE01) and icon (ICONO01).</summary>
        Public Function GetOptionTableForUser(ByVal user As PROCNASA.Classes.CLS_USUARIO) As DataTable
            Return CLS_QUERY.Table_("SELECT ID, IDPADRE01, ICONO01 FROM dbDBFILE01 ORDER BY ID", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        End Function
    End Class
End Namespace
