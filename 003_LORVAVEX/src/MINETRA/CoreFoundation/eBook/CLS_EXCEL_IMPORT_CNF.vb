Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>
    ''' The saved configuration of a book imported from an Excel or DBF file (System database):
    ''' dbCONF_IMPORT holds the book's row (template, name, sheet, last file and date) and
    ''' dbCONF_IMPORT_COL one row per sheet column (name, type C/N/T/F, included I/N). ColumnCode
    ''' lists the 0-based indexes of the included columns.
    ''' </summary>
    Public Class CLS_EXCEL_IMPORT_CNF
        ''' <summary>
        ''' The key of both tables (BOOKCODE); Load reads by it and saveConf deletes and rewrites by
        ''' it.
        ''' </summary>
        Public Property bookCode As Integer
        Public Property templateCode As Integer
        Public Property BookName As String = ""
        Public Property WorkSheetName As String = ""
        Public Property lastFileImported As String = ""
        ''' <summary>
        ''' Date.MinValue, the default, means no import date. saveConf stores it as NULL, and Load
        ''' leaves the field alone when the column is NULL.
        ''' </summary>
        Public Property lastImportDate As Date
        ''' <summary>
        ''' Not saved: Load rebuilds it from the column rows whose INCLUDECOLUMN is "I".
        ''' </summary>
        Public Property ColumnCode As Integer() = New Integer() {}
        ''' <summary>
        ''' ColumnName, ColumnType, IncludeColumn and the two protected arrays run in parallel, one
        ''' entry per sheet column at the same index.
        ''' </summary>
        Public Property ColumnName As String() = New String() {}
        Public Property ColumnType As String() = New String() {}
        Public Property IncludeColumn As String() = New String() {}

        ''' <summary>Per-column key flags ("SI"/"NO"); only virtual books use them.</summary>
        Protected m_KeyColumn As String() = New String() {}
        ''' <summary>Per-column names in the source file; only virtual books use them.</summary>
        Protected m_OriginalName As String() = New String() {}

        ''' <summary>
        ''' Loads nothing, so every array stays empty.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>The configuration saved for the book; a book without one keeps the given values and no columns.</summary>
        Public Sub New(ByVal bookCode As Integer, ByVal templateCode As Integer, ByVal bookName As String)
            Me.bookCode = bookCode
            Me.templateCode = templateCode
            Me.BookName = If(bookName, "")
            ' Runs after the given values are set, so a stored TEMPLATECODE or BOOKNAME that is
            ' not NULL replaces them.
            Load()
        End Sub

        Private Sub Load()
            Dim cs As String = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim head As DataTable = CLS_QUERY.Table_("SELECT * FROM dbCONF_IMPORT WHERE BOOKCODE = @Book", cs, CLS_QUERY.Param_("@Book", bookCode))
            ' With no header row the method stops before the column query, so any column rows for
            ' the book are not read and the arrays stay empty.
            If head.Rows.Count = 0 Then Return
            Dim r As DataRow = head.Rows(0)
            If Not IsDBNull(r("TEMPLATECODE")) Then templateCode = CInt(r("TEMPLATECODE"))
            If Not IsDBNull(r("BOOKNAME")) Then BookName = r("BOOKNAME").ToString.Trim
            ' Unlike template and name, a NULL sheet or file name overwrites the field with "".
            WorkSheetName = If(IsDBNull(r("WORKSHEETNAME")), "", r("WORKSHEETNAME").ToString.Trim)
            lastFileImported = If(IsDBNull(r("LASTFILEIMPORTED")), "", r("LASTFILEIMPORTED").ToString.Trim)
            If Not IsDBNull(r("LASTIMPORTDATE")) Then lastImportDate = CDate(r("LASTIMPORTDATE"))

            ' Sorted by COLUMNINDEX so that array position i follows the sheet's column order.
            Dim cols As DataTable = CLS_QUERY.Table_("SELECT * FROM dbCONF_IMPORT_COL WHERE BOOKCODE = @Book ORDER BY COLUMNINDEX", cs,
                                                     CLS_QUERY.Param_("@Book", bookCode))
            Dim n As Integer = cols.Rows.Count
            ' With n = 0 this is New String(-1) {}, an empty array rather than Nothing.
            ColumnName = New String(n - 1) {}
            ColumnType = New String(n - 1) {}
            IncludeColumn = New String(n - 1) {}
            m_KeyColumn = New String(n - 1) {}
            m_OriginalName = New String(n - 1) {}
            Dim included As New List(Of Integer)
            For i As Integer = 0 To n - 1
                Dim c As DataRow = cols.Rows(i)
                ColumnName(i) = Text(c("COLUMNNAME"))
                ColumnType(i) = Text(c("COLUMNTYPE"))
                IncludeColumn(i) = Text(c("INCLUDECOLUMN"))
                m_KeyColumn(i) = Text(c("KEYCOLUMN"))
                m_OriginalName(i) = Text(c("ORIGINALNAME"))
                ' Only an exact "I" after trimming counts as included. For rows with indexes 0, 1
                ' and 2 marked I, N and I, ColumnCode becomes {0, 2}. A NULL COLUMNINDEX falls
                ' back to the row's position i.
                If IncludeColumn(i) = "I" Then included.Add(If(IsDBNull(c("COLUMNINDEX")), i, CInt(c("COLUMNINDEX"))))
            Next
            ColumnCode = included.ToArray()
        End Sub

        ''' <summary>Replaces the book's saved configuration with the current values.</summary>
        Public Sub saveConf()
            ' Every statement runs on this one open connection with no transaction around them, so
            ' each one commits on its own.
            Using conn As New SqlConnection(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                conn.Open()
                ' The column rows are removed before the header, and everything is inserted again,
                ' so a save rewrites the whole configuration instead of updating it.
                Run(conn, "DELETE FROM dbCONF_IMPORT_COL WHERE BOOKCODE = @Book", CLS_QUERY.Param_("@Book", bookCode))
                Run(conn, "DELETE FROM dbCONF_IMPORT WHERE BOOKCODE = @Book", CLS_QUERY.Param_("@Book", bookCode))
                Run(conn, "INSERT INTO dbCONF_IMPORT (BOOKCODE, TEMPLATECODE, BOOKNAME, WORKSHEETNAME, LASTFILEIMPORTED, LASTIMPORTDATE) " &
                          "VALUES (@Book, @Template, @Name, @Sheet, @File, @Date)",
                    CLS_QUERY.Param_("@Book", bookCode), CLS_QUERY.Param_("@Template", templateCode),
                    CLS_QUERY.Param_("@Name", If(BookName, "")), CLS_QUERY.Param_("@Sheet", If(WorkSheetName, "")),
                    CLS_QUERY.Param_("@File", If(lastFileImported, "")),
                    CLS_QUERY.Param_("@Date", If(lastImportDate = Date.MinValue, CObj(DBNull.Value), lastImportDate)))
                ' Loops to the longest of the three public arrays; Item supplies Nothing for
                ' shorter ones. With 3 names and 2 types, the third row gets a NULL type.
                Dim count As Integer = Math.Max(Length(ColumnName), Math.Max(Length(ColumnType), Length(IncludeColumn)))
                For i As Integer = 0 To count - 1
                    ' COLUMNINDEX is written as position i, so the saved indexes always run from 0
                    ' to count - 1.
                    Run(conn, "INSERT INTO dbCONF_IMPORT_COL (BOOKCODE, COLUMNINDEX, COLUMNNAME, ORIGINALNAME, COLUMNTYPE, INCLUDECOLUMN, KEYCOLUMN) " &
                              "VALUES (@Book, @Index, @Name, @Original, @Type, @Include, @Key)",
                        CLS_QUERY.Param_("@Book", bookCode), CLS_QUERY.Param_("@Index", i),
                        CLS_QUERY.Param_("@Name", Item(ColumnName, i)), CLS_QUERY.Param_("@Original", Item(m_OriginalName, i)),
                        CLS_QUERY.Param_("@Type", Item(ColumnType, i)), CLS_QUERY.Param_("@Include", Item(IncludeColumn, i)),
                        CLS_QUERY.Param_("@Key", Item(m_KeyColumn, i)))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' A new command is made for each statement on the caller's open connection. Each call to
        ''' Run gets freshly built parameters, because a SqlParameter cannot belong to two commands.
        ''' </summary>
        Private Shared Sub Run(ByVal conn As SqlConnection, ByVal sql As String, ParamArray parameters As SqlParameter())
            Using cmd As New SqlCommand(sql, conn)
                cmd.Parameters.AddRange(parameters)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function Length(ByVal values As String()) As Integer
            ' Treats Nothing as length 0, so the Math.Max in saveConf works on arrays that were
            ' never set.
            Return If(values Is Nothing, 0, values.Length)
        End Function

        ''' <summary>The value at i, or Nothing (stored as NULL) past the end.</summary>
        Private Shared Function Item(ByVal values As String(), ByVal i As Integer) As String
            ' A Nothing array also gives Nothing.
            Return If(values IsNot Nothing AndAlso i < values.Length, values(i), Nothing)
        End Function

        Private Shared Function Text(ByVal value As Object) As String
            ' DBNull gives ""; other values are trimmed, so a padded "I " still counts as included
            ' in Load.
            Return If(IsDBNull(value), "", value.ToString.Trim)
        End Function
    End Class
End Namespace
