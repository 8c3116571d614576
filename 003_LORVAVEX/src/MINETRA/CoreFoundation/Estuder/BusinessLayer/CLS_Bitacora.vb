Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    ''' <summary>The audit log (dbBITACORA, Estuder database).</summary>
    Public Class CLS_Bitacora

        ''' <summary>Writes one entry for the user, dated now.</summary>
        Public Sub PushBitacora(ByVal userId As Integer, ByVal type As CLS_BitacoraInfo.eType, ByVal text As String)
            ' Text longer than 250 characters is cut to its first 250 by Left. Nothing is stored
            ' as "" rather than NULL. The type goes in as its integer value, and the date comes
            ' from the database server's clock through getdate().
            CLS_QUERY.Execute_("INSERT INTO dbBITACORA (IDUSUARIO, TIPO, DESCRIPCION, FECHA) VALUES (@Usuario, @Tipo, @Descripcion, getdate())",
                               PROCNASA.GLOBAL.CONFIG.EstuderConnectionString,
                               CLS_QUERY.Param_("@Usuario", userId), CLS_QUERY.Param_("@Tipo", CInt(type)),
                               CLS_QUERY.Param_("@Descripcion", Left(If(text, ""), 250)))
        End Sub
    End Class
End Namespace
