Imports LORVAVEX.PROCNASA.DataAccess

Namespace PROCNASA.Classes
    ''' <summary>
    ''' A user's shortcut (dbACCESODIRECTO, Estuder database): either a menu option (IDFILE, the
    ''' dbNIVMEN00 id) or a file (ARCHIVO) with its own icon.
    ''' </summary>
    Public Class CLS_AccesoDirecto
        Public Property ID As Integer
        Public Property NOMBRE As String = ""
        Public Property DESCRIPCION As String = ""
        Public Property ARCHIVO As String = ""
        Public Property FILENAME As String = ""
        Public Property PARAMETROS As String = ""
        Public Property IDFILE As Integer
        Public Property COORDX As Integer
        Public Property COORDY As Integer
        Public Property USUARIO As String = ""

        ''' <summary>The shortcut's name; the same value as NOMBRE.</summary>
        Public Property Name As String
            Get
                Return NOMBRE
            End Get
            Set(ByVal value As String)
                NOMBRE = value
            End Set
        End Property

        ''' <summary>The shortcuts of that login, by name.</summary>
        Public Shared Function GetAllAccesosDirectosbyUser(ByVal login As String) As DataTable
            Return CLS_QUERY.Table_("SELECT ID, NOMBRE, DESCRIPCION, ARCHIVO, FILENAME, PARAMETROS, IDFILE, COORDX, COORDY, USUARIO " &
                                    "FROM dbACCESODIRECTO WHERE USUARIO=@Usuario ORDER BY NOMBRE",
                                    [GLOBAL].CONFIG.EstuderConnectionString, CLS_QUERY.Param_("@Usuario", If(login, "").Trim))
        End Function

        ''' <summary>The stored icon of the shortcut, or Nothing when it has none.</summary>
        Public ReadOnly Property obten_Imagen As Image
            Get
                Dim data As Object = CLS_QUERY.Scalar_("SELECT ICONO FROM dbACCESODIRECTO WHERE ID=@Id", [GLOBAL].CONFIG.EstuderConnectionString,
                                                       CLS_QUERY.Param_("@Id", ID))
                Dim bytes As Byte() = TryCast(data, Byte())
                If bytes Is Nothing OrElse bytes.Length = 0 Then Return Nothing
                Using ms As New IO.MemoryStream(bytes)
                    ' A copy, so the image does not depend on the stream staying open.
                    Return New Bitmap(Image.FromStream(ms))
                End Using
            End Get
        End Property

        ''' <summary>Deletes the shortcut.</summary>
        Public Sub delete_()
            CLS_QUERY.Execute_("DELETE FROM dbACCESODIRECTO WHERE ID=@Id", [GLOBAL].CONFIG.EstuderConnectionString, CLS_QUERY.Param_("@Id", ID))
        End Sub
    End Class
End Namespace
