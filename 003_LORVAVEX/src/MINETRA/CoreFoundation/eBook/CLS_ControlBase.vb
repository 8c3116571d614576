Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>
    ''' One field of a template (dbDOC_NUM03, System database): its name and type, its place on the
    ''' capture form and, for numbers, its calculation letter and order. Fields made here belong to
    ''' the header section ("E").
    ''' </summary>
    Public Class CLS_ControlBase
        ''' <summary>CLAVE, TEXTO, FECHA or NUMERO.</summary>
        Public Property TipoCampo As String = ""
        ''' <summary>The template (CVE_DOC).</summary>
        Public Property ID_Plantilla As Integer
        ''' <summary>The field's name, which is also its column in the book tables.</summary>
        Public Property Nombre As String = ""
        Public Property Descripcion As String = ""
        Public Property Location As System.Drawing.Point
        Public Property TabIndex As Integer
        Public Property Width As Integer
        ''' <summary>The letter formulas use for a numeric field ("" for others).</summary>
        Public Property Letra As String = ""
        Public Property OrdenCalculo As Integer

        ''' <summary>Stores the field; returns the rows added (1), -1 when it could not be stored.</summary>
        Public Function Insert() As Integer
            Try
                Return CLS_QUERY.Execute_(
                    "INSERT INTO dbDOC_NUM03 (CVE_DOC, NOMBRE, DESCRIPCION, TIPOCAMPO, TIPO_SEC, LETRA, ORDENCALCULO, FORMULA, TOTALIZABLE, COORDX, COORDY, TABINDEX, WIDTH) " &
                    "VALUES (@CveDoc, @Nombre, @Descripcion, @Tipo, 'E', @Letra, @Orden, '', 0, @X, @Y, @TabIndex, @Width)",
                    PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                    CLS_QUERY.Param_("@CveDoc", ID_Plantilla), CLS_QUERY.Param_("@Nombre", If(Nombre, "").Trim),
                    CLS_QUERY.Param_("@Descripcion", If(Descripcion, "").Trim), CLS_QUERY.Param_("@Tipo", If(TipoCampo, "").Trim.ToUpper),
                    CLS_QUERY.Param_("@Letra", If(Letra, "")), CLS_QUERY.Param_("@Orden", OrdenCalculo),
                    CLS_QUERY.Param_("@X", Location.X), CLS_QUERY.Param_("@Y", Location.Y),
                    CLS_QUERY.Param_("@TabIndex", TabIndex), CLS_QUERY.Param_("@Width", Width))
            Catch ex As Exception
                Trace.WriteLine("CLS_ControlBase.Insert: " & ex.Message)
                Return -1
            End Try
        End Function
    End Class
End Namespace
