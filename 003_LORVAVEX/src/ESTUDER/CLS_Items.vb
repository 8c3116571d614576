' Represents one menu item row of dbNIVMEN00, whose fields mirror its columns. Items form a tree
' through IDPADRE00, the parent item's ID. Insert and Update build SQL text from the fields,
' doubling single quotes in string values. Delete goes through the CLS_MENU business object that
' each constructor creates. Shared helpers read menu rows, an item's attached file rows
' (dbDBFILE01 joined to the type table dbDBEXEC02) and the type table itself. Each data method
' catches its own exceptions, shows a message box and returns its preset or default value.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder


Namespace ESTUDER

Public Class CLS_ITEMS
    ''' <summary>
    ''' The Protected fields are read directly by CLS_ITEMS_FILE, which uses IDPADRE00 as the menu
    ''' item its files belong to.
    ''' </summary>
    Protected m_ID As Integer
    Private CVEITEM00 As String
    Protected OPCITEM00 As String
    Protected DESITEM00 As String
    Private ACTITEM00 As Boolean
    Private ACCITEM00 As Boolean
    Private PERITEM00 As Integer
    Private SISITEM00 As Integer
    Protected IDPADRE00 As Integer

    ''' <summary>
    ''' Used only by Delete.
    ''' </summary>
    Private m_MenuBAL As BusinessLayer.CLS_MENU


#Region "Constructores"

    ''' <summary>
    ''' m_ID stays 0 until the ID property is set, so Update and Delete() would target ID 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_MenuBAL = New BusinessLayer.CLS_MENU()
    End Sub

    Public Sub New(ByVal Id As Integer)
        MyBase.New()
        m_ID = Id
        m_MenuBAL = New BusinessLayer.CLS_MENU()
    End Sub
#End Region


#Region "Nuevas Propiedades: Febrero 2023"

    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(Value As Integer)
            m_ID = Value
        End Set
    End Property


    ''' <summary>
    ''' The parent item's ID; GetMenu_ lists an item's children by matching this value.
    ''' </summary>
    Public Property Parent() As Integer
        Get
            Return IDPADRE00
        End Get
        Set(ByVal Value As Integer)
            IDPADRE00 = Value
        End Set
    End Property

    Public Property Clave() As String
        Get
            Return CVEITEM00
        End Get
        Set(ByVal Value As String)
            CVEITEM00 = Value
        End Set
    End Property

    Public Property Opcion() As String
        Get
            Return OPCITEM00
        End Get
        Set(ByVal Value As String)
            OPCITEM00 = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return DESITEM00
        End Get
        Set(ByVal Value As String)
            DESITEM00 = Value
        End Set
    End Property

    Public Property Activo() As Boolean
        Get
            Return ACTITEM00
        End Get
        Set(ByVal Value As Boolean)
            ACTITEM00 = Value
        End Set
    End Property

    Public Property Acceso() As Boolean
        Get
            Return ACCITEM00
        End Get
        Set(ByVal Value As Boolean)
            ACCITEM00 = Value
        End Set
    End Property

    Public Property Permiso() As Integer
        Get
            Return PERITEM00
        End Get
        Set(ByVal Value As Integer)
            PERITEM00 = Value
        End Set
    End Property

    Public Property Sistema() As Integer
        Get
            Return SISITEM00
        End Get
        Set(ByVal Value As Integer)
            SISITEM00 = Value
        End Set
    End Property

    Public Function Insert() As Integer
        Try
            Insert = SqlHelper.ExecuteScalar("INSERT INTO dbNIVMEN00 " & _
                                                 "(" & _
                                                 "IDPADRE00,CLAVES00,OPCION00,DESCRI00," & _
                                                 "ACTIVA00,ACCESO00,PERMIT00,SISTEM00" & _
                                                 ") " & _
                                             "VALUES(" & IDPADRE00.ToString & ",'" & Replace(CVEITEM00, "'", "''") & "','" & Replace(OPCITEM00, "'", "''") & "','" & Replace(DESITEM00, "'", "''") & "'," & _
                                                 IIf(ACTITEM00, "1", "0") & "," & IIf(ACCITEM00, "1", "0") & "," & PERITEM00.ToString & "," & SISITEM00.ToString & ") " & _
                                             "SELECT @@IDENTITY As 'Identity'", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)

        Catch ex As Exception
            MessageBox.Show("Insert: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose ID equals m_ID, including the parent. Returns 0 when
    ''' done and -1 on failure.
    ''' </summary>
    Public Function Update() As Integer
        ' Set m_ID first, either through New(Id) or ID, because the WHERE clause uses only m_ID.
        Try
            Update = SqlHelper.ExecuteNonQuery("UPDATE dbNIVMEN00 SET " & _
                                                   "IDPADRE00=" & IDPADRE00.ToString & "," & _
                                                   "CLAVES00='" & Replace(CVEITEM00, "'", "''") & "'," & _
                                                   "OPCION00='" & Replace(OPCITEM00, "'", "''") & "'," & _
                                                   "DESCRI00='" & Replace(DESITEM00, "'", "''") & "'," & _
                                                   "ACTIVA00=" & IIf(ACTITEM00, "1", "0") & "," & _
                                                   "ACCESO00=" & IIf(ACCITEM00, "1", "0") & "," & _
                                                   "PERMIT00=" & PERITEM00.ToString & "," & _
                                                   "SISTEM00=" & SISITEM00.ToString & " " & _
                                               "WHERE ID=" & m_ID & ";", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            MessageBox.Show("Update: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Deletes the row named by m_ID through the overload below.
    ''' </summary>
    Public Sub Delete()
        Delete(m_ID)
    End Sub

    Public Sub Delete(ByVal Id As Integer)
        Try
            m_MenuBAL.Delete(Id)
        Catch ex As Exception
            MessageBox.Show("Insert: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the direct children of Id ordered by CLAVES00, or Nothing on error.
    ''' </summary>
    Public Shared Function GetMenu_(ByVal Id As Integer) As DataTable
        GetMenu_ = Nothing
        Try
            Return SqlHelper.ExecuteDatatable("SELECT * FROM dbNIVMEN00 WHERE IDPADRE00=" & _
                                                 Id.ToString & " ORDER BY CLAVES00;", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            MessageBox.Show("GetMenu_: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row whose CLAVES00 equals the key, or Nothing when there is no match or an
    ''' error occurs. Quotes in the key are doubled before it is placed in the SQL text.
    ''' </summary>
    Public Shared Function GetItemByClave_(ByVal cClave As String) As DataRow
        GetItemByClave_ = Nothing
        Try
            Dim dt = SqlHelper.ExecuteDatatable("SELECT * FROM dbNIVMEN00 WHERE CLAVES00='" & Replace(cClave.ToString, "'", "''") & "';", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            If Not (dt Is Nothing) Then
                If (dt.Rows.Count > 0) Then Return dt.Rows(0) Else Return Nothing
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("GetItemByClave_: " & ex.Message)
        End Try
    End Function

    Public Shared Function GetTiposArchivo_() As DataTable
        GetTiposArchivo_ = Nothing
        Try
            Return SqlHelper.ExecuteDatatable("SELECT * FROM dbDBEXEC02;", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            MessageBox.Show("GetItemOptions_: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed TIPO02 for a type ID. Because retValue starts empty, a missing row, a
    ''' DBNull value or an error all give "".
    ''' </summary>
    Public Shared Function GetTipoArchivobyId_(ByVal idTipo As Integer) As String
        Dim retValue As String = ""
        Try
            Dim dt = SqlHelper.ExecuteDatatable("SELECT TIPO02 FROM dbDBEXEC02 WHERE ID = " & CStr(idTipo) & ";", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                retValue = dt.Rows(0)("TIPO02").ToString.Trim
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show("GetItemOptions_: " & ex.Message)
        End Try
        Return retValue
    End Function


    ''' <summary>
    ''' Lists the file rows attached to menu item Id, together with each file's type columns from
    ''' dbDBEXEC02. The inner join leaves out any file whose TIPO01 has no matching type ID.
    ''' </summary>
    Public Shared Function GetItemOptions_(ByVal Id As Integer, ByVal includeFile As Boolean) As DataTable
        GetItemOptions_ = Nothing

        Try
            Dim Query As String
            Query = "SELECT     dbo.dbDBFILE01.id, dbo.dbDBFILE01.IDPADRE01,dbo.dbDBFILE01.tipo01,dbo.dbDBFILE01.archivo01,dbo.dbDBFILE01.DESCCT01,dbo.dbDBFILE01.DESCLG01,dbo.dbDBFILE01.PARAM01,dbo.dbDBFILE01.ICONO01,dbo.dbDBFILE01.FHAALTA01,dbo.dbDBFILE01.FHAMOD01,dbo.dbDBFILE01.USRALTA01,dbo.dbDBFILE01.USRMOD01,dbo.dbDBFILE01.FHAFILE01,dbo.dbDBFILE01.FILELEN01,dbo.dbDBFILE01.UrlDocumentation,"
            ' FILE01 holds the bytes that CLS_ITEMS_FILE.Insert stores from ActualFile, so it is
            ' added only when the caller asks for it. The trailing comma is needed because TIPO02
            ' follows.
            If includeFile Then Query = Query + "dbo.dbDBFILE01.FILE01,"
            Query = Query + "dbo.dbDBEXEC02.TIPO02, " & _
                "dbo.dbDBEXEC02.RUTA02, dbo.dbDBEXEC02.ICON02 " & _
                "FROM dbo.dbDBFILE01 INNER JOIN " & _
                "dbo.dbDBEXEC02 ON dbo.dbDBFILE01.TIPO01 = dbo.dbDBEXEC02.ID " & _
                "WHERE(dbo.dbDBFILE01.IDPADRE01 = " & Id.ToString & ")"
            Return SqlHelper.ExecuteDatatable(Query, PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            MessageBox.Show("GetItemOptions_: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Three results: the parent ID when the row exists, 0 when it does not, and -1 when the query
    ''' fails or IDPADRE00 is DBNull, because CInt then throws.
    ''' </summary>
    Public Shared Function GetPadre_(ByVal Id As Integer) As Integer
        GetPadre_ = -1
        Try
            Dim dtLocal As DataTable = SqlHelper.ExecuteDatatable("SELECT IDPADRE00 FROM dbNIVMEN00 WHERE ID=" & Id.ToString, PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            If dtLocal.Rows.Count > 0 Then
                Return CInt(dtLocal.Rows(0)("IDPADRE00"))
            Else
                Return 0
            End If
        Catch ex As Exception
            MessageBox.Show("GetPadre_: " & ex.Message)
        End Try
    End Function


    Public Shared Function GetMenu() As DataTable
        GetMenu = Nothing
        Try
            Return SqlHelper.ExecuteDatatable("SELECT * FROM dbNIVMEN00 ORDER BY CLAVES00;", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            MessageBox.Show("CLS_ITEM.GetMenu: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other readers, this one passes the ID as a parameter. Fill opens and closes the
    ''' connection itself, and the Using blocks dispose of the connection, command and adapter.
    ''' </summary>
    Public Shared Function GetItemById_(ByVal id As String) As DataRow
        GetItemById_ = Nothing
        Try
            Dim dt As New DataTable
            Using Conn As New Data.SqlClient.SqlConnection(PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
                Using Command As New Data.SqlClient.SqlCommand("SELECT * FROM dbNIVMEN00 WHERE id=@Id;", Conn)
                    Command.CommandType = CommandType.Text
                    Command.Parameters.AddWithValue("@Id", id)
                    Using adapter As New Data.SqlClient.SqlDataAdapter(Command)
                        adapter.Fill(dt)
                    End Using
                End Using
            End Using
            ' dt was created with New, so only the row count decides the result: the first row, or
            ' Nothing for no match.
            If Not (dt Is Nothing) Then
                If (dt.Rows.Count > 0) Then Return dt.Rows(0) Else Return Nothing
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("GetItemById_: " & ex.Message)
        End Try
    End Function


#End Region

End Class
End Namespace
