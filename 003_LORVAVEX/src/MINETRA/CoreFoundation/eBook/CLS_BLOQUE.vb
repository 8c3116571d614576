Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>
    ''' A book (dbCONF_BLOQ, System database) with its tables (dbMAESTRA) and the fields of its
    ''' template (dbDOC_NUM03).
    ''' </summary>
    Public Class CLS_BLOQUE
        ''' <summary>
        ''' The system columns every book header table (dbENC&lt;n&gt;, dbENCV&lt;n&gt;) starts with; the forms
        ''' append their own columns as ",[name] type null".
        ''' </summary>
        Public Const CamposENC As String =
            "CVE_ENC int IDENTITY(1,1) NOT NULL PRIMARY KEY,NUM_DOC int NULL,CVE_BLOQ int NULL,FHA_ALTA datetime NULL," &
            "FHA_CAMBIO datetime NULL,USUARIO varchar(20) NULL,ULTIMOUSR varchar(20) NULL,ACTUALIZADO int NULL," &
            "NUMDOCPADRE int NULL,BLQPADRE int NULL,CONT_ENC int NULL"

        ''' <summary>The system columns of a book detail table (dbDET&lt;n&gt;, dbDETV&lt;n&gt;); NUM_DOC joins it to its header row.</summary>
        Public Const CamposDET As String =
            "CVE_DET int IDENTITY(1,1) NOT NULL PRIMARY KEY,NUM_DOC int NULL,CVE_BLOQ int NULL,FHA_ALTA datetime NULL," &
            "FHA_CAMBIO datetime NULL,USUARIO varchar(20) NULL,ULTIMOUSR varchar(20) NULL,CONT_DET int NULL"

        Public Property CVE_BLOQ As Integer
        Public Property DES_BLOQ As String = ""
        ''' <summary>The book's template.</summary>
        Public Property CVE_DOC As Integer
        ''' <summary>True for a book made from an Excel or DBF file.</summary>
        Public Property EXCEL As Boolean
        ''' <summary>1 for a virtual book.</summary>
        Public Property BOOKVIRTUAL As Integer
        ''' <summary>The header table ("" when the book has none).</summary>
        Public Property TAB_ENC As String = ""

        Public Sub New()
        End Sub

        ''' <summary>Loads book bookId; a book that does not exist leaves the fields empty.</summary>
        Public Sub New(ByVal bookId As Integer)
            Dim dt As DataTable = CLS_QUERY.Table_(
                "SELECT b.CVE_BLOQ, b.DES_BLOQ, b.CVE_DOC, b.EXCEL, b.BOOKVIRTUAL, m.ID_DOC, m.TAB_ENC " &
                "FROM dbCONF_BLOQ b LEFT JOIN dbMAESTRA m ON m.CVE_BLOQ = b.CVE_BLOQ WHERE b.CVE_BLOQ = @Id",
                ConnectionString, CLS_QUERY.Param_("@Id", bookId))
            If dt.Rows.Count = 0 Then Return
            Dim r As DataRow = dt.Rows(0)
            CVE_BLOQ = CInt(r("CVE_BLOQ"))
            DES_BLOQ = Text(r("DES_BLOQ"))
            CVE_DOC = If(IsDBNull(r("CVE_DOC")), If(IsDBNull(r("ID_DOC")), 0, CInt(r("ID_DOC"))), CInt(r("CVE_DOC")))
            EXCEL = Not IsDBNull(r("EXCEL")) AndAlso CBool(r("EXCEL"))
            BOOKVIRTUAL = If(IsDBNull(r("BOOKVIRTUAL")), 0, If(CBool(r("BOOKVIRTUAL")), 1, 0))
            TAB_ENC = Text(r("TAB_ENC"))
        End Sub

        ''' <summary>The column definitions of a new header table (see CamposENC).</summary>
        Public ReadOnly Property sqlCamposENC As String
            Get
                Return CamposENC
            End Get
        End Property

        ''' <summary>The column definitions of a new detail table (see CamposDET).</summary>
        Public ReadOnly Property sqlCamposDET As String
            Get
                Return CamposDET
            End Get
        End Property

        ''' <summary>
        ''' Adds the book (active, folios from 1) and returns its new key, which is also kept in
        ''' CVE_BLOQ; -1 when it could not be added.
        ''' </summary>
        Public Function insert() As Integer
            Try
                Dim id As Object = CLS_QUERY.Scalar_(
                    "INSERT INTO dbCONF_BLOQ (DES_BLOQ, ESTATUS, FOL_INIT, FOL_ACT, INTERNO, BOOKVIRTUAL, AREATRABAJO, CVE_DOC, EXCEL) " &
                    "VALUES (@Des, 'A', 1, 0, 0, @Virtual, 0, @CveDoc, @Excel); SELECT @@IDENTITY",
                    ConnectionString,
                    CLS_QUERY.Param_("@Des", If(DES_BLOQ, "").Trim), CLS_QUERY.Param_("@Virtual", BOOKVIRTUAL <> 0),
                    CLS_QUERY.Param_("@CveDoc", CVE_DOC), CLS_QUERY.Param_("@Excel", EXCEL))
                If id Is Nothing OrElse IsDBNull(id) Then Return -1
                CVE_BLOQ = CInt(id)
                Return CVE_BLOQ
            Catch ex As Exception
                Trace.WriteLine("CLS_BLOQUE.insert: " & ex.Message)
                Return -1
            End Try
        End Function

        ''' <summary>Every active book (des_bloq, cve_bloq), by description.</summary>
        Public Shared Function GetAllDescBloques() As DataTable
            Return CLS_QUERY.Table_("SELECT DES_BLOQ, CVE_BLOQ FROM dbCONF_BLOQ WHERE ISNULL(ESTATUS,'A') = 'A' ORDER BY DES_BLOQ",
                                    ConnectionString)
        End Function

        ''' <summary>The key of the book with that description, -1 when there is none.</summary>
        Public Shared Function getBookIdFromName(ByVal name As String) As Integer
            Dim id As Object = CLS_QUERY.Scalar_("SELECT CVE_BLOQ FROM dbCONF_BLOQ WHERE DES_BLOQ = @Des", ConnectionString,
                                                 CLS_QUERY.Param_("@Des", If(name, "").Trim))
            Return If(id Is Nothing OrElse IsDBNull(id), -1, CInt(id))
        End Function

        ''' <summary>The key of the template with that description, 0 when there is none.</summary>
        Public Function GetPlantillabyNombre(ByVal name As String) As Integer
            Dim id As Object = CLS_QUERY.Scalar_("SELECT CVE_DOC FROM dbCONF_DOC WHERE DESC_DOC = @Desc", ConnectionString,
                                                 CLS_QUERY.Param_("@Desc", If(name, "").Trim))
            Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
        End Function

        ''' <summary>
        ''' Every field of the book's template: NOMBRE, COLUMNA (the header table column as a quoted
        ''' identifier), TIPOCAMPO, TIPOSEC ("E" header, "D" detail), DESCRIPCION.
        ''' </summary>
        Public Function GetAllTemplateFields() As DataTable
            Return TemplateFields("")
        End Function

        ''' <summary>The template fields a user may change: those without a formula (same columns as GetAllTemplateFields).</summary>
        Public Function GetCamposPlantilla() As DataTable
            Return TemplateFields(" AND (FORMULA IS NULL OR FORMULA = '')")
        End Function

        Private Function TemplateFields(ByVal condition As String) As DataTable
            Dim dt As DataTable = CLS_QUERY.Table_(
                "SELECT NOMBRE, TIPOCAMPO, ISNULL(TIPO_SEC,'E') AS TIPOSEC, DESCRIPCION FROM dbDOC_NUM03 WHERE CVE_DOC = @CveDoc" &
                condition & " ORDER BY TABINDEX, NOMBRE", ConnectionString, CLS_QUERY.Param_("@CveDoc", CVE_DOC))
            dt.Columns.Add("COLUMNA", GetType(String)).SetOrdinal(1)
            For Each r As DataRow In dt.Rows
                r("NOMBRE") = Text(r("NOMBRE"))
                r("TIPOCAMPO") = Text(r("TIPOCAMPO"))
                r("TIPOSEC") = Text(r("TIPOSEC"))
                r("COLUMNA") = "[" & r("NOMBRE").ToString.Replace("]", "]]") & "]"
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        Private Shared Function Text(ByVal value As Object) As String
            Return If(value Is Nothing OrElse IsDBNull(value), "", value.ToString.Trim)
        End Function

        Private Shared ReadOnly Property ConnectionString As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property
    End Class
End Namespace
