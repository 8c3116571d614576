Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    ''' <summary>The product catalogue stored in the System database (dbPRODUCTOS), used when offline.</summary>
    Public Class CLS_ProductoSatelliteBAL
        ''' <summary>
        ''' Nothing or "" here means no override, and the property falls back.
        ''' </summary>
        Private m_ConnectionString As String

        ''' <summary>The System database; by default the one of the current CONFIG.</summary>
        Public Property ConnectionString As String
            Get
                ' Checked on every read, so an unset instance follows whatever System connection
                ' CONFIG holds at that moment. Setting "" brings back that fallback.
                If String.IsNullOrEmpty(m_ConnectionString) Then Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Builds one object per dbPRODUCTOS row, in NAME order; an empty table gives an empty
        ''' list.
        ''' </summary>
        Public Function GetProductos() As List(Of CLS_ProductoSatelliteInfo)
            Dim list As New List(Of CLS_ProductoSatelliteInfo)
            For Each r As DataRow In CLS_QUERY.Table_("SELECT NAME, EXEFILE, VERSION, ICON, URL, TIPOINSTALACION, PRODUCTOSPORBLOQUEAR, URLBOLETIN " &
                                                      "FROM dbPRODUCTOS ORDER BY NAME", ConnectionString).Rows
                ' NULL text columns become "" and the others are trimmed. A NULL TIPOINSTALACION
                ' becomes 1, not 0.
                list.Add(New CLS_ProductoSatelliteInfo With {
                    .Name = Text(r("NAME")),
                    .ExeFile = Text(r("EXEFILE")),
                    .Version = Text(r("VERSION")),
                    .Icon = Text(r("ICON")),
                    .URL = Text(r("URL")),
                    .TipoInstalacion = If(IsDBNull(r("TIPOINSTALACION")), 1, CInt(r("TIPOINSTALACION"))),
                    .ProductosPorBloquear = Text(r("PRODUCTOSPORBLOQUEAR")),
                    .URLBoletin = Text(r("URLBOLETIN"))})
            Next
            Return list
        End Function

        Private Shared Function Text(ByVal value As Object) As String
            ' DBNull gives ""; any other value gives its trimmed text.
            Return If(IsDBNull(value), "", value.ToString.Trim)
        End Function
    End Class
End Namespace
