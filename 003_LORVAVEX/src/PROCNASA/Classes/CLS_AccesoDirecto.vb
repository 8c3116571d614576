Imports System.Data.SqlClient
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

        ''' <summary>The image to store with the shortcut (a file's icon) by save_; Nothing for none.</summary>
        Public Property Imagen As Image

        ''' <summary>Stores the shortcut with Imagen as its icon: a new one (ID 0) is added and gets its ID.</summary>
        Public Sub save_()
            Dim icon As Object = DBNull.Value
            If Imagen IsNot Nothing Then
                Using ms As New IO.MemoryStream
                    Imagen.Save(ms, Imaging.ImageFormat.Png)
                    icon = ms.ToArray
                End Using
            End If
            Dim values As SqlParameter() = {CLS_QUERY.Param_("@Nombre", NOMBRE), CLS_QUERY.Param_("@Descripcion", DESCRIPCION),
                CLS_QUERY.Param_("@Archivo", ARCHIVO), CLS_QUERY.Param_("@FileName", FILENAME), CLS_QUERY.Param_("@Parametros", PARAMETROS),
                CLS_QUERY.Param_("@IdFile", IDFILE), CLS_QUERY.Param_("@CoordX", COORDX), CLS_QUERY.Param_("@CoordY", COORDY),
                CLS_QUERY.Param_("@Usuario", USUARIO), New SqlParameter("@Icono", SqlDbType.VarBinary) With {.Value = icon}, CLS_QUERY.Param_("@Id", ID)}
            If ID = 0 Then
                ID = CInt(CLS_QUERY.Scalar_("INSERT INTO dbACCESODIRECTO (NOMBRE, DESCRIPCION, ARCHIVO, FILENAME, PARAMETROS, IDFILE, COORDX, COORDY, USUARIO, ICONO) " &
                                            "VALUES (@Nombre, @Descripcion, @Archivo, @FileName, @Parametros, @IdFile, @CoordX, @CoordY, @Usuario, @Icono); SELECT @@IDENTITY",
                                            [GLOBAL].CONFIG.EstuderConnectionString, values))
            Else
                CLS_QUERY.Execute_("UPDATE dbACCESODIRECTO SET NOMBRE=@Nombre, DESCRIPCION=@Descripcion, ARCHIVO=@Archivo, FILENAME=@FileName, PARAMETROS=@Parametros, " &
                                   "IDFILE=@IdFile, COORDX=@CoordX, COORDY=@CoordY, USUARIO=@Usuario, ICONO=@Icono WHERE ID=@Id", [GLOBAL].CONFIG.EstuderConnectionString, values)
            End If
        End Sub

        ''' <summary>Deletes the shortcut.</summary>
        Public Sub delete_()
            CLS_QUERY.Execute_("DELETE FROM dbACCESODIRECTO WHERE ID=@Id", [GLOBAL].CONFIG.EstuderConnectionString, CLS_QUERY.Param_("@Id", ID))
        End Sub
    End Class
End Namespace
