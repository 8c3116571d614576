Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The alerts for the users (dbALERTAS_CONF, System database). An alert is pending while its
    ''' ESTATUS is not "A" (atendida).
    ''' </summary>
    Public Class CLS_AlertasConfigBAL
        Public Const Atendida As String = "A"

        ''' <summary>The pending alerts already due for the signed-in user (or for everyone), oldest first.</summary>
        Public Function VerifyNewAlerts() As List(Of CLS_AlertasConfigInfo)
            Dim iniciales As String = If(PROCNASA.GLOBAL.gUsuario Is Nothing, "", PROCNASA.GLOBAL.gUsuario.Iniciales)
            Dim list As New List(Of CLS_AlertasConfigInfo)
            For Each r As DataRow In CLS_QUERY.Table_("SELECT ID, DESCRIPCION, INICPW, FECHA FROM dbALERTAS_CONF " &
                                                      "WHERE (INICPW IS NULL OR LTRIM(RTRIM(INICPW)) = '' OR INICPW=@Clave) " &
                                                      "AND (FECHA IS NULL OR FECHA <= getdate()) AND ISNULL(ESTATUS,'') <> @Atendida ORDER BY FECHA, ID",
                                                      PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                                                      CLS_QUERY.Param_("@Clave", iniciales), CLS_QUERY.Param_("@Atendida", Atendida)).Rows
                list.Add(New CLS_AlertasConfigInfo With {
                    .Id = CInt(r("ID")),
                    .Descripcion = If(IsDBNull(r("DESCRIPCION")), "", r("DESCRIPCION").ToString.Trim),
                    .Iniciales = If(IsDBNull(r("INICPW")), "", r("INICPW").ToString.Trim),
                    .Fecha = If(IsDBNull(r("FECHA")), Date.MinValue, CDate(r("FECHA")))})
            Next
            Return list
        End Function

        ''' <summary>Marks the alert as attended, so it is no longer pending.</summary>
        Public Sub MarkAsAttended(ByVal id As Integer)
            CLS_QUERY.Execute_("UPDATE dbALERTAS_CONF SET ESTATUS=@Atendida WHERE ID=@Id", PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                               CLS_QUERY.Param_("@Atendida", Atendida), CLS_QUERY.Param_("@Id", id))
        End Sub
    End Class
End Namespace
