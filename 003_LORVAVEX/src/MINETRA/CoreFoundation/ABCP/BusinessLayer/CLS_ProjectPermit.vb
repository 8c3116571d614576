Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.ABCP.BusinessLayer
    ''' <summary>Which users may enter which projects (dbPERMITPROY, Pass database).</summary>
    Public Class CLS_ProjectPermit

        ''' <summary>True when the user (by initials) has the project of that code.</summary>
        Public Function UserHasPermitionToProject(ByVal iniciales As String, ByVal projectCode As Integer) As Boolean
            Dim count As Object = CLS_QUERY.Scalar_("SELECT COUNT(*) FROM dbPERMITPROY WHERE INICPW=@Clave AND ID_PROYECTO=@Proyecto",
                                                    PROCNASA.GLOBAL.CONFIG.PassConnectionString,
                                                    CLS_QUERY.Param_("@Clave", If(iniciales, "").Trim), CLS_QUERY.Param_("@Proyecto", projectCode))
            Return count IsNot Nothing AndAlso Not IsDBNull(count) AndAlso CInt(count) > 0
        End Function
    End Class
End Namespace
