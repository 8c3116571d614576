Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    Partial Public Class CLS_MenuPermitions

        ''' <summary>The rows ID_ITEM, PERMISO of a position (dbPERMITPUESTO) or, with byGroup, of a group (dbPERMITGRUPO).</summary>
        Public Function GetPermitions(ByVal byGroup As Boolean, ByVal code As Integer) As DataTable
            Return CLS_QUERY.Table_($"SELECT ID_ITEM, PERMISO FROM {PermitTable(byGroup)} WHERE {PermitKey(byGroup)}=@Clave", ConnectionString,
                                    CLS_QUERY.Param_("@Clave", code))
        End Function

        ''' <summary>Sets the permission of a position or group to one menu item: its row is updated, or inserted when it has none.</summary>
        Public Sub SetPermition(ByVal byGroup As Boolean, ByVal code As Integer, ByVal itemId As Integer, ByVal permiso As Boolean)
            Dim t As String = PermitTable(byGroup)
            Dim k As String = PermitKey(byGroup)
            CLS_QUERY.Execute_($"IF EXISTS (SELECT ID_ITEM FROM {t} WHERE {k}=@Clave AND ID_ITEM=@Item) " &
                               $"UPDATE {t} SET PERMISO=@Permiso WHERE {k}=@Clave AND ID_ITEM=@Item " &
                               $"ELSE INSERT INTO {t} ({k}, ID_ITEM, PERMISO) VALUES (@Clave, @Item, @Permiso)", ConnectionString,
                               CLS_QUERY.Param_("@Clave", code), CLS_QUERY.Param_("@Item", itemId), CLS_QUERY.Param_("@Permiso", permiso))
        End Sub

        Private Shared Function PermitTable(ByVal byGroup As Boolean) As String
            Return If(byGroup, "dbPERMITGRUPO", "dbPERMITPUESTO")
        End Function

        Private Shared Function PermitKey(ByVal byGroup As Boolean) As String
            Return If(byGroup, "GRUPOPW", "PUESTOPW")
        End Function
    End Class
End Namespace
