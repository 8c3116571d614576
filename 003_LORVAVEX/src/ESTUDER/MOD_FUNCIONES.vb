' Helper routines for the ESTUDER side: loading configuration and checking database connectivity,
' granting a menu option to every user, writing a menu item's stored file to disk, and getting the
' shell icon for a file. GetConfiguracionGeneral fills the CONN_STRING_* values on CONFIG and on
' PROCNASA.GLOBAL.CONFIG, and validateDataBase_ and AgregaOpcionaTodos later read them. Most
' failures are caught and shown in a message box instead of being thrown, so callers see only
' False, an empty string or Nothing.
Imports LORVAVEX.PROCNASA.Classes
Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace ESTUDER
Module MOD_FUNCIONES
    ''' <summary>
    ''' Returns True only when all seven CONFIG values are non-blank and each of the three
    ''' connection strings opens in turn; any failure to open drops into the Catch and returns
    ''' False.
    ''' </summary>
    Public Function validateDataBase_() As Boolean
        Dim oConn As New System.Data.SqlClient.SqlConnection

        Try

            If Not Trim(CONFIG.CONN_STRING_BOOK) = "" AndAlso
                Not Trim(CONFIG.CONN_STRING_PASS) = "" AndAlso
                Not Trim(CONFIG.CONN_STRING_SIST) = "" AndAlso
                Not Trim(CONFIG.Server) = "" AndAlso
                Not Trim(CONFIG.DbEstuder) = "" AndAlso
                Not Trim(CONFIG.DbPass) = "" AndAlso
                Not Trim(CONFIG.DbSystem) = "" Then

                ' The appended setting gives each attempt a 99-second connection timeout. The same
                ' SqlConnection is reused, so it is closed before its ConnectionString is changed,
                ' because that property cannot be set while the connection is open.
                oConn.ConnectionString = CONFIG.CONN_STRING_BOOK & ";Connection Timeout=99"
                oConn.Open()
                oConn.Close()

                oConn.ConnectionString = CONFIG.CONN_STRING_PASS & ";Connection Timeout=99"
                oConn.Open()
                oConn.Close()

                oConn.ConnectionString = CONFIG.CONN_STRING_SIST & ";Connection Timeout=99"
                oConn.Open()
                oConn.Close()

            Else
                Return False
            End If

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Grants option opcion to every user, then calls itself with the item's parent so the whole
    ''' chain of ancestors is granted too. The recursion stops when GetPadre_ returns 0 or less.
    ''' Example: option 12 with parent 5, whose parent is 0, gives PERMISO = 1 rows for 12 and 5 for
    ''' each user.
    ''' </summary>
    Public Sub AgregaOpcionaTodos(opcion As Integer)

        Try

            Dim oDT As DataTable = CLS_USUARIO.GetAllUsuario_()
            If oDT IsNot Nothing AndAlso oDT.Rows.Count > 0 Then
                For Each oUser As DataRow In oDT.Rows
                    ' Updates the user's existing row, or inserts a new one, so each user and item
                    ' pair never gets a duplicate row. Single quotes in INICPW are doubled so the
                    ' value stays inside the SQL literal, turning AB'C into 'AB''C'.
                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery("IF EXISTS(SELECT INICPW FROM dbPERMITMENU WHERE INICPW = '" & oUser.Item("INICPW").ToString.Trim.Replace("'", "''") & "' AND ID_ITEM = " & opcion & ") UPDATE dbPERMITMENU SET PERMISO = 1 WHERE INICPW = '" & oUser.Item("INICPW").ToString.Trim.Replace("'", "''") & "' AND ID_ITEM = " & opcion & "; ELSE INSERT INTO dbPERMITMENU (INICPW, ID_ITEM, PERMISO) VALUES('" & oUser.Item("INICPW").ToString.Trim.Replace("'", "''") & "', " & opcion & ", 1)", CONFIG.CONN_STRING_SIST)
                Next
            End If

            Dim padre As Integer = CLS_ITEMS.GetPadre_(opcion)

            If padre > 0 Then
                AgregaOpcionaTodos(padre)
            End If
        Catch ex As Exception
            ' Each recursion level has its own Try, so an error only stops the climb from that
            ' level upward.
            MessageBox.Show("Error en la función AgregaPermiso(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the path of the written file. It returns "" when the item is missing or inactive,
    ''' when its options table has no rows, when FILE01 is null, or on any error.
    ''' </summary>
    Public Function saveFile(ByVal menuItemId As Integer) As String
        Dim fFinal As String = ""

        Try
            Dim item As DataRow = CLS_ITEMS.GetItemById_(menuItemId)
            If item Is Nothing Then
                fFinal = ""
                Return fFinal
            End If

            If Not item.Item("ACTIVA00") Then
                fFinal = ""
                Return fFinal
            End If

            Dim oDT As DataTable
            ' Only the first options row is used.
            oDT = CLS_ITEMS.GetItemOptions_(item.Item("ID").ToString.Trim, True)

            If oDT.Rows.Count > 0 Then
                If Not IsDBNull(oDT.Rows(0)("FILE01")) Then

                    Dim fName As String
                    Dim myBinaryData As Byte()
                    Dim myDate As DateTime
                    Dim _date As String
                    Dim fFic As FileInfo
                    Dim tempFolder As String
                    Dim oDir As DirectoryInfo

                    Dim fName01 As String = Path.GetFileName(oDT.Rows(0).Item("ARCHIVO01").ToString.Trim)

                    ' Using the stored file date keeps the name stable across calls. Falling back
                    ' to Now gives a new name on each call.
                    If Not IsDBNull(oDT.Rows(0).Item("FHAFILE01")) Then
                        myDate = CDate(oDT.Rows(0).Item("FHAFILE01"))
                    Else
                        myDate = Now()
                    End If

                    _date = Format(myDate, "yyyyMMddHHmmss")

                    myBinaryData = CType(oDT.Rows(0).Item("FILE01"), Byte())

                    tempFolder = System.Environment.CurrentDirectory & "\MINETRATEMP\"
                    oDir = New DirectoryInfo(tempFolder)

                    If Not oDir.Exists Then
                        oDir.Create()
                    End If

                    ' The name is the 14-digit yyyyMMddHHmmss stamp, then the item id, then the
                    ' original file name, so id 7 with guia.pdf gives the stamp followed by
                    ' 7guia.pdf.
                    fName = tempFolder & _date & menuItemId & fName01

                    fFic = New FileInfo(fName)

                    ' If that file already exists it is reused, not rewritten.
                    If Not fFic.Exists Then
                        Dim mystream1 As System.IO.MemoryStream = New System.IO.MemoryStream(myBinaryData)

                        Dim mystream2 As System.IO.FileStream = New System.IO.FileStream(fName, FileMode.Create)
                        mystream1.WriteTo(mystream2)
                        mystream2.Close()

                    End If

                    fFinal = fName

                Else

                    fFinal = ""

                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Error al tratar de salvar archivo: " & ex.Message)
            fFinal = ""
        End Try

        Return fFinal
    End Function

    ''' <summary>
    ''' Sets imgFic.Image through late binding, so imgFic must expose an Image property that accepts
    ''' a Bitmap.
    ''' </summary>
    Public Sub ExtraerIcono(txtFic As String, imgFic As Object)
        Try
            Dim hInst As IntPtr
            Dim Index As Integer
            Dim hIcon As IntPtr
            Dim MyIcon As Icon

            hInst = System.Diagnostics.Process.GetCurrentProcess.Handle
            Index = 1

            hIcon = ExtractAssociatedIcon(hInst, txtFic, Index)
            MyIcon = SystemIcons.WinLogo
            MyIcon = Drawing.Icon.FromHandle(hIcon)
            imgFic.Image = New System.Drawing.Bitmap(MyIcon.ToBitmap)

        Catch ex As Exception
            MessageBox.Show(String.Format("ExtraerIcono : {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same extraction as ExtraerIcono but returns the bitmap. It returns Nothing on failure,
    ''' because the return value is set to Nothing before the Try.
    ''' </summary>
    Public Function ExtraerImagenIcono(txtFic As String) As Image
        ExtraerImagenIcono = Nothing
        Try
            Dim hInst As IntPtr
            Dim Index As Integer
            Dim hIcon As IntPtr
            Dim MyIcon As Icon

            hInst = System.Diagnostics.Process.GetCurrentProcess.Handle
            Index = 1

            hIcon = ExtractAssociatedIcon(hInst, txtFic, Index)
            MyIcon = SystemIcons.WinLogo
            MyIcon = Drawing.Icon.FromHandle(hIcon)
            ExtraerImagenIcono = New System.Drawing.Bitmap(MyIcon.ToBitmap)

        Catch ex As Exception
            MessageBox.Show(String.Format("ExtraerIcono : {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Binds to the ANSI variant of the shell32 call. lpiIcon is ByRef because the API can write an
    ''' icon index back.
    ''' </summary>
    Declare Function ExtractAssociatedIcon Lib "shell32.dll" _
            Alias "ExtractAssociatedIconA" (ByVal hInst As IntPtr, _
            ByVal lpIconPath As String, _
            ByRef lpiIcon As Integer) _
            As IntPtr

    ''' <summary>
    ''' Reads the configuration and copies the connection strings and system key onto both CONFIG
    ''' and PROCNASA.GLOBAL.CONFIG. It then tries the Estuder database and then the Pass database,
    ''' returning False with a message at the first one that cannot be opened.
    ''' </summary>
    Public Function GetConfiguracionGeneral() As Boolean

        Dim oConnC As SqlConnection = Nothing

        Try

            'Información de las conexiones a base de datos

            CONFIG.Read()

            ' CONN_STRING_SIST takes the Estuder string and CONN_STRING_BOOK takes the System
            ' string.
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString

            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString

            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            CONFIG.CLAVE_SISTEMA = gSISTEMA

            PROCNASA.GLOBAL.CONFIG = CONFIG

            PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString

            PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString

            PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = gSISTEMA

            PROCNASA.GLOBAL.CONFIG.DbPass = CONFIG.DbPass

            Try

                oConnC = New SqlConnection(CONFIG.EstuderConnectionString)

                oConnC.Open()

                oConnC.Close()

            Catch ex As Exception

                MessageBox.Show("No se encuentra disponible la Base de Datos del Sistema. Consulte con su administrador de sistemas", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                ' The Finally still runs after this Return.
                Return False

            Finally

                oConnC.Dispose()

            End Try

            Try

                oConnC = New SqlConnection(CONFIG.PassConnectionString)

                oConnC.Open()

                oConnC.Close()

            Catch ex As Exception

                MessageBox.Show("No se encuentra disponible la Base de Datos de Usuarios. Consulte con su administrador de sistemas", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Return False

            Finally

                oConnC.Close()

            End Try

            Return True

        Catch ex As Exception

            ' After this message the function ends without a Return, so it yields the default
            ' False.
            MessageBox.Show(String.Format("GetConfiguracionGeneral : {0}", ex.Message))

        End Try

    End Function

End Module
End Namespace
