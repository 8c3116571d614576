Imports System.IO

Namespace PROCNASA.BusinessLayer
    ''' <summary>
    ''' Project configuration: an XML file "&lt;name&gt;.xml" in the program's folder holding the server, the
    ''' database names, the credentials, the project and the licence identifiers.
    ''' </summary>
    Partial Public Class CLS_Config99
        ''' <summary>
        ''' The XML holds a DataSet with this one table. Its row 0 carries every setting.
        ''' </summary>
        Private Const TableName As String = "CONFIGURACION"
        ''' <summary>
        ''' Each name here becomes a string column. A new setting needs its name here plus a
        ''' property that goes through Value.
        ''' </summary>
        Private Shared ReadOnly Fields As String() = {"Server", "DbEstuder", "DbPass", "DbSystem", "UserId", "Password",
            "ProjectName", "ProjectCode", "ProjectStatus", "LicenseSerial", "LicenseCode", "LicenseObjectId"}

        Private ReadOnly m_Name As String
        Private ReadOnly m_Folder As String
        ''' <summary>
        ''' Read replaces this DataSet with a new one, and LoadXMLSchema then restores the expected
        ''' table, columns and row.
        ''' </summary>
        Private m_Data As DataSet

        ''' <summary>
        ''' These four are plain in-memory values, not columns of the table, so Read and Save
        ''' neither load nor write them.
        ''' </summary>
        Public Property CONN_STRING_SIST As String = ""
        Public Property CONN_STRING_PASS As String = ""
        Public Property CONN_STRING_BOOK As String = ""
        Public Property CLAVE_SISTEMA As String = ""

        Public Sub New(ByVal name As String)
            ' The folder is the working directory at the moment of construction, not at the moment
            ' of Read or Save.
            Me.New(name, Environment.CurrentDirectory)
        End Sub

        Public Sub New(ByVal name As String, ByVal folder As String)
            m_Name = name
            m_Folder = folder
            ' The table and its empty row exist from the start, so every getter returns "" before
            ' any Read.
            LoadXMLSchema()
        End Sub

        Public ReadOnly Property FileName As String
            Get
                ' For example, name "Config" and folder "C:\App" give "C:\App\Config.xml".
                Return Path.Combine(m_Folder, m_Name & ".xml")
            End Get
        End Property

        ''' <summary>Makes sure the configuration table, its columns and its one row exist; keeps the values.</summary>
        Public Sub LoadXMLSchema()
            If m_Data Is Nothing Then m_Data = New DataSet(m_Name)
            If Not m_Data.Tables.Contains(TableName) Then m_Data.Tables.Add(TableName)
            Dim table As DataTable = m_Data.Tables(TableName)
            For Each field As String In Fields
                ' A column added when rows already exist leaves those rows DBNull. The Value
                ' getter turns that into "", so a file lacking a field still reads as "".
                If Not table.Columns.Contains(field) Then table.Columns.Add(field, GetType(String)).DefaultValue = ""
            Next
            ' Row 0 must exist because Value indexes it directly.
            If table.Rows.Count = 0 Then table.Rows.Add(table.NewRow())
        End Sub

        Public Sub Read()
            Dim data As New DataSet(m_Name)
            ' When the file is missing, the new DataSet is empty and every setting resets to "".
            ' If ReadXml throws, m_Data is untouched, because it is only replaced on the next
            ' line.
            If File.Exists(FileName) Then data.ReadXml(FileName)
            m_Data = data
            LoadXMLSchema()
        End Sub

        Public Sub Save()
            ' The shape is ensured first so the written file always has every column. WriteXml
            ' overwrites the whole file.
            LoadXMLSchema()
            m_Data.WriteXml(FileName)
        End Sub

        Private Property Value(ByVal field As String) As String
            Get
                Dim v As Object = m_Data.Tables(TableName).Rows(0)(field)
                ' A DBNull value reads as "", the same as a never-set field.
                Return If(IsDBNull(v), "", CStr(v))
            End Get
            Set(ByVal v As String)
                ' Nothing is stored as "", so getters never see a null string.
                m_Data.Tables(TableName).Rows(0)(field) = If(v, "")
            End Set
        End Property

        Private Function ConnectionString(ByVal database As String) As String
            ' Built from the current values at each call. Server "srv", database "BOOK", user "u"
            ' and password "p" give "Data Source=srv;Initial Catalog=BOOK;User ID=u;Password=p".
            Return "Data Source=" & Server & ";Initial Catalog=" & database & ";User ID=" & UserId & ";Password=" & Password
        End Function

        Public ReadOnly Property EstuderConnectionString As String
            Get
                ' The three connection strings share server and credentials and differ only in the
                ' catalog. They follow property changes without a reload.
                Return ConnectionString(DbEstuder)
            End Get
        End Property

        Public ReadOnly Property PassConnectionString As String
            Get
                Return ConnectionString(DbPass)
            End Get
        End Property

        Public ReadOnly Property SystemConnectionString As String
            Get
                Return ConnectionString(DbSystem)
            End Get
        End Property

        Public Property Server As String
            Get
                Return Value("Server")
            End Get
            Set(ByVal v As String)
                Value("Server") = v
            End Set
        End Property

        Public Property DbEstuder As String
            Get
                Return Value("DbEstuder")
            End Get
            Set(ByVal v As String)
                Value("DbEstuder") = v
            End Set
        End Property

        Public Property DbPass As String
            Get
                Return Value("DbPass")
            End Get
            Set(ByVal v As String)
                Value("DbPass") = v
            End Set
        End Property

        Public Property DbSystem As String
            Get
                Return Value("DbSystem")
            End Get
            Set(ByVal v As String)
                Value("DbSystem") = v
            End Set
        End Property

        Public Property UserId As String
            Get
                Return Value("UserId")
            End Get
            Set(ByVal v As String)
                Value("UserId") = v
            End Set
        End Property

        Public Property Password As String
            Get
                Return Value("Password")
            End Get
            Set(ByVal v As String)
                Value("Password") = v
            End Set
        End Property

        Public Property ProjectName As String
            Get
                Return Value("ProjectName")
            End Get
            Set(ByVal v As String)
                Value("ProjectName") = v
            End Set
        End Property

        Public Property ProjectCode As Integer
            Get
                ' Val reads the leading number and CInt rounds it: "12abc" gives 12, "" or "abc"
                ' gives 0, and "12.6" gives 13.
                Return CInt(Val(Value("ProjectCode")))
            End Get
            Set(ByVal v As Integer)
                ' Kept as text like every other field.
                Value("ProjectCode") = CStr(v)
            End Set
        End Property

        Public Property ProjectStatus As String
            Get
                Return Value("ProjectStatus")
            End Get
            Set(ByVal v As String)
                Value("ProjectStatus") = v
            End Set
        End Property

        Public Property LicenseSerial As String
            Get
                Return Value("LicenseSerial")
            End Get
            Set(ByVal v As String)
                Value("LicenseSerial") = v
            End Set
        End Property

        Public Property LicenseCode As String
            Get
                Return Value("LicenseCode")
            End Get
            Set(ByVal v As String)
                Value("LicenseCode") = v
            End Set
        End Property

        Public Property LicenseObjectId As String
            Get
                Return Value("LicenseObjectId")
            End Get
            Set(ByVal v As String)
                Value("LicenseObjectId") = v
            End Set
        End Property
    End Class
End Namespace
