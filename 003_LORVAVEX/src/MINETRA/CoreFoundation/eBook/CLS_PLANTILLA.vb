Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>A template (dbCONF_DOC, System database): the field layout books are made from.</summary>
    Public Class CLS_PLANTILLA
        Public Property DESC_DOC As String = ""
        ''' <summary>1 for a common template (shared by several books), 0 otherwise.</summary>
        Public Property CommonTemplate As Integer

        ''' <summary>Adds the template (active, no parent) and returns its new key, -1 when it could not be added.</summary>
        Public Function insert() As Integer
            Try
                Dim id As Object = CLS_QUERY.Scalar_(
                    "INSERT INTO dbCONF_DOC (DESC_DOC, PLANTILLAPADRE, ESTATUS, PLANTILLACOMUN) VALUES (@Desc, 0, 'A', @Comun); SELECT @@IDENTITY",
                    PROCNASA.GLOBAL.CONFIG.SystemConnectionString,
                    CLS_QUERY.Param_("@Desc", If(DESC_DOC, "").Trim), CLS_QUERY.Param_("@Comun", CommonTemplate))
                If id Is Nothing OrElse IsDBNull(id) Then Return -1
                Return CInt(id)
            Catch ex As Exception
                Trace.WriteLine("CLS_PLANTILLA.insert: " & ex.Message)
                Return -1
            End Try
        End Function
    End Class
End Namespace
