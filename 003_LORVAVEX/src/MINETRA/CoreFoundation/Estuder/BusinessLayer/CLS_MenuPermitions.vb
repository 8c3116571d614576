Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    ''' <summary>
    ''' Menu permissions of the Estuder database: per user (dbPERMITMENU by initials), per position
    ''' (dbPERMITPUESTO) and per group (dbPERMITGRUPO).
    ''' </summary>
    Public Class CLS_MenuPermitions
        Private m_ConnectionString As String

        ''' <summary>The Estuder database; by default the one of the current CONFIG.</summary>
        Public Property ConnectionString As String
            Get
                If String.IsNullOrEmpty(m_ConnectionString) Then Return PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' One row per menu item: ID_ITEM and the Boolean columns Permiso (the user's own permission),
        ''' Permiso2 (the position's) and Permiso3 (the group's).
        ''' </summary>
        Public Function GetAllUserPermitionsV2(ByVal iniciales As String, ByVal positionCode As Integer, ByVal groupCode As Integer) As DataTable
            Dim result As New DataTable("Permisos")
            result.Columns.Add("ID_ITEM", GetType(Integer))
            result.Columns.Add("Permiso", GetType(Boolean))
            result.Columns.Add("Permiso2", GetType(Boolean))
            result.Columns.Add("Permiso3", GetType(Boolean))
            result.PrimaryKey = {result.Columns("ID_ITEM")}

            For Each r As DataRow In CLS_QUERY.Table_("SELECT ID FROM dbNIVMEN00", ConnectionString).Rows
                result.Rows.Add(CInt(r("ID")), False, False, False)
            Next
            Grant(result, "Permiso", CLS_QUERY.Table_("SELECT ID_ITEM, PERMISO FROM dbPERMITMENU WHERE INICPW=@Clave", ConnectionString,
                                                       CLS_QUERY.Param_("@Clave", If(iniciales, "").Trim)))
            Grant(result, "Permiso2", CLS_QUERY.Table_("SELECT ID_ITEM, PERMISO FROM dbPERMITPUESTO WHERE PUESTOPW=@Clave", ConnectionString,
                                                        CLS_QUERY.Param_("@Clave", positionCode)))
            Grant(result, "Permiso3", CLS_QUERY.Table_("SELECT ID_ITEM, PERMISO FROM dbPERMITGRUPO WHERE GRUPOPW=@Clave", ConnectionString,
                                                        CLS_QUERY.Param_("@Clave", groupCode)))
            Return result
        End Function

        Private Shared Sub Grant(ByVal result As DataTable, ByVal column As String, ByVal rows As DataTable)
            For Each r As DataRow In rows.Rows
                If IsDBNull(r("ID_ITEM")) OrElse IsDBNull(r("PERMISO")) OrElse Not CBool(r("PERMISO")) Then Continue For
                Dim item As DataRow = result.Rows.Find(CInt(r("ID_ITEM")))
                If item IsNot Nothing Then item(column) = True
            Next
        End Sub

        ''' <summary>Grants every menu item to the user (dbPERMITMENU rows with PERMISO = 1).</summary>
        Public Sub ActivateMenuForUser(ByVal iniciales As String)
            Dim clave As String = If(iniciales, "").Trim
            CLS_QUERY.Execute_("UPDATE dbPERMITMENU SET PERMISO = 1 WHERE INICPW=@Clave", ConnectionString, CLS_QUERY.Param_("@Clave", clave))
            CLS_QUERY.Execute_("INSERT INTO dbPERMITMENU (INICPW, ID_ITEM, PERMISO) SELECT @Clave, m.ID, 1 FROM dbNIVMEN00 m " &
                               "WHERE NOT EXISTS (SELECT 1 FROM dbPERMITMENU p WHERE p.INICPW=@Clave AND p.ID_ITEM=m.ID)",
                               ConnectionString, CLS_QUERY.Param_("@Clave", clave))
        End Sub
    End Class
End Namespace
