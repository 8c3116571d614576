Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    ''' <summary>Reads the product row (dbPRODUCTINFO) of an Estuder database.</summary>
    Public Class CLS_ProductInfo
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

        ''' <summary>The product row; EstuderVersion is "" when the database has none.</summary>
        Public Function GetEntityObject() As EntityObjects.CLS_ProductInfo
            Dim version As Object = CLS_QUERY.Scalar_("SELECT TOP 1 ESTUDERVERSION FROM dbPRODUCTINFO", ConnectionString)
            Return New EntityObjects.CLS_ProductInfo With {.EstuderVersion = If(version Is Nothing OrElse IsDBNull(version), "", version.ToString.Trim)}
        End Function
    End Class
End Namespace
