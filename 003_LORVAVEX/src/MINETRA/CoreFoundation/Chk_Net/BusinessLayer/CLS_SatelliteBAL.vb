Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    ''' <summary>The installed products (satellites) and their licences (dbSATELITES, System database).</summary>
    Public Class CLS_SatelliteBAL
        ''' <summary>
        ''' Holds a connection string set by the caller. Nothing or "" means the property falls back
        ''' to the current CONFIG.
        ''' </summary>
        Private m_ConnectionString As String

        ''' <summary>The System database; by default the one of the current CONFIG.</summary>
        Public Property ConnectionString As String
            Get
                ' This is checked on every read, so until a value is set, each query uses whatever
                ' System database the current CONFIG names at that moment. Setting "" brings the
                ' fallback back.
                If String.IsNullOrEmpty(m_ConnectionString) Then Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Reads each dbSATELITES row, ordered by PROGRAMCODE, into a CLS_SatelliteInfo. An empty
        ''' table gives an empty list.
        ''' </summary>
        Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
            Dim list As New List(Of CLS_SatelliteInfo)
            For Each r As DataRow In CLS_QUERY.Table_("SELECT PROGRAMCODE, VERSION, EXPIRATIONDATE, SERIALKEY, LICENSEENABLED FROM dbSATELITES ORDER BY PROGRAMCODE",
                                                      ConnectionString).Rows
                ' A NULL EXPIRATIONDATE becomes Date.MaxValue, later than any stored date. A NULL
                ' LICENSEENABLED reads as False. Text columns come back trimmed, with NULL as "".
                list.Add(New CLS_SatelliteInfo With {
                    .ProgramCode = Text(r("PROGRAMCODE")),
                    .Version = Text(r("VERSION")),
                    .ExpirationDate = If(IsDBNull(r("EXPIRATIONDATE")), Date.MaxValue, CDate(r("EXPIRATIONDATE"))),
                    .SerialKey = Text(r("SERIALKEY")),
                    .LicenseEnabled = Not IsDBNull(r("LICENSEENABLED")) AndAlso CBool(r("LICENSEENABLED"))})
            Next
            Return list
        End Function

        ''' <summary>
        ''' Turns a database NULL into "" and trims any other value, so "  A1 " gives "A1".
        ''' </summary>
        Private Shared Function Text(ByVal value As Object) As String
            Return If(IsDBNull(value), "", value.ToString.Trim)
        End Function
    End Class
End Namespace
