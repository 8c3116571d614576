' Extends a menu item with a file attached to it, stored as one row of dbDBFILE01 whose IDPADRE01
' is the menu item's ID, held in the inherited parent field. A caller constructs it with that item
' ID, fills the properties and the public Icono and ActualFile byte arrays, then calls Insert to
' add the row. Clear removes every file row of that item, and GetAllFiles_ reads them all back.
' Insert is declared without Overrides, so it hides the base Insert: through a CLS_ITEMS variable
' the base version runs and writes to dbNIVMEN00 instead.
Imports LORVAVEX.PROCNASA.DataAccess

Namespace ESTUDER

Public Class CLS_ITEMS_FILE
    Inherits CLS_ITEMS

    Private ARCHITEM00 As String
    Private TIPITEM00 As Integer
    Private PARITEM00 As String
    Private user00 As String
    Private fileLength00 As Integer
    Private fileDate00 As Date

    Public Icono As Byte()
    Public ActualFile As Byte()


#Region "Constructores"

    ''' <summary>
    ''' The base parameterless constructor runs implicitly, so m_MenuBAL exists and m_ID is 0.
    ''' </summary>
    Public Sub New(ByVal IDparent As Integer)
        Me.Parent = IDparent
    End Sub

#End Region

#Region "Propiedades"

    Public Property Archivo() As String
        Get
            Return ARCHITEM00
        End Get
        Set(ByVal Value As String)
            ARCHITEM00 = Value
        End Set
    End Property

    Public Property Tipo() As Integer
        Get
            Return TIPITEM00
        End Get
        Set(ByVal Value As Integer)
            TIPITEM00 = Value
        End Set
    End Property

    Public Property FileLength() As Integer
        Get
            Return fileLength00
        End Get
        Set(ByVal Value As Integer)
            fileLength00 = Value
        End Set
    End Property

    Public Property Parametros() As String
        Get
            Return PARITEM00
        End Get
        Set(ByVal Value As String)
            PARITEM00 = Value
        End Set
    End Property

    Public Property User() As String
        Get
            Return user00
        End Get
        Set(ByVal Value As String)
            user00 = Value
        End Set
    End Property

    Public Property FileDate() As Date
        Get
            Return fileDate00
        End Get
        Set(ByVal Value As Date)
            fileDate00 = Value
        End Set
    End Property


    Private m_UrlDocumentation As String

    Public Property UrlDocumentation() As String
        Get
            Return m_UrlDocumentation
        End Get
        Set(Value As String)
            m_UrlDocumentation = Value
        End Set
    End Property


    Public Function Insert() As Integer
        Dim dtLocal As New DataTable
        Try
            Dim Command As New CLS_DATA(PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
            ' The false condition returns no rows but still loads the table's schema, giving
            ' NewRow the dbDBFILE01 columns.
            Command.SetDataAdapter_("SELECT * FROM dbDBFILE01 WHERE 1 > 2")
            Command.DataAdapter.Fill(dtLocal)
            Dim newRow As DataRow = dtLocal.NewRow
            ' The values are assigned as text, and the DataRow converts them to each column's
            ' type.
            newRow("IDPADRE01") = IDPADRE00.ToString.Trim
            newRow("TIPO01") = TIPITEM00.ToString.Trim
            newRow("ARCHIVO01") = ARCHITEM00
            ' Only the first 30 characters of the option text are kept; a 45-character text is cut
            ' to 30.
            newRow("DESCCT01") = Mid(OPCITEM00, 1, 30)
            newRow("DESCLG01") = DESITEM00
            newRow("PARAM01") = PARITEM00
            ' Optional columns are assigned only when a value is present, so the rest keep the
            ' row's column default.
            If Icono IsNot Nothing Then newRow("ICONO01") = Icono
            newRow("FHAALTA01") = Now
            newRow("USRALTA01") = user00
            ' Nothing for a Date is its default value, so FHAFILE01 is written only once FileDate
            ' has been set.
            If fileDate00 <> Nothing Then newRow("FHAFILE01") = fileDate00
            If fileLength00 <> 0 Then newRow("FILELEN01") = fileLength00
            If ActualFile IsNot Nothing Then newRow("FILE01") = ActualFile
            newRow("UrlDocumentation") = UrlDocumentation
            dtLocal.Rows.Add(newRow)
            ' The rows stored: 1, or 0 when the insert failed.
            Return Command.DataAdapter.Update(dtLocal)
        Catch ex As Exception
            MessageBox.Show("Insert: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Deletes every file row of the parent item, not just the one this object inserted.
    ''' </summary>
    Public Sub Clear()
        Try
            SqlHelper.ExecuteNonQuery("DELETE FROM dbDBFILE01 WHERE IDPADRE01=" & _
                                                 IDPADRE00.ToString & ";", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            MessageBox.Show("Insert: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns every column, FILE01 included, with no join, so files of any type are returned.
    ''' Returns Nothing on error.
    ''' </summary>
    Public Shared Function GetAllFiles_(ByVal Id As Integer) As DataTable
        GetAllFiles_ = Nothing
        Try
            Return SqlHelper.ExecuteDatatable("SELECT * FROM dbDBFILE01 WHERE IDPADRE01=" & Id.ToString & ";", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)
        Catch ex As Exception
            MessageBox.Show("GetAllFiles_: " & ex.Message)
        End Try
    End Function

#End Region

End Class
End Namespace
