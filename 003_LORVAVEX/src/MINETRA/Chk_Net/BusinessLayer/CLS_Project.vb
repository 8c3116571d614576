Imports System.IO
Imports System.Text.RegularExpressions
Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.Chk_Net.BusinessLayer
    ''' <summary>Creates or upgrades the databases of a project, step by step, into ProgressTable.</summary>
    Public Class CLS_Project
        ''' <summary>The database version of this program (dbPRODUCTINFO.ESTUDERVERSION once upgraded).</summary>
        Public Const DatabaseVersion As String = "5.2.7.5"

        ''' <summary>One row per step done: Paso (Integer) and Descripcion (String); xFrmProgress shows it.</summary>
        Public ReadOnly Property ProgressTable As DataTable

        Public Sub New()
            ProgressTable = New DataTable("Progreso")
            ProgressTable.Columns.Add("Paso", GetType(Integer))
            ProgressTable.Columns.Add("Descripcion", GetType(String))
        End Sub

        Private Sub AddStep(ByVal text As String)
            ProgressTable.Rows.Add(ProgressTable.Rows.Count + 1, text)
        End Sub

        ''' <summary>
        ''' Brings the project's Estuder, Pass and System databases up to this program's version: from
        ''' the program's schema scripts (Database/*.sql) the tables missing there are created with
        ''' their shipped rows and the missing columns added; then the version is recorded. Eleven steps.
        ''' </summary>
        Public Sub VerifyProjectDatabases(ByVal project As CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo)
            Dim config As PROCNASA.BusinessLayer.CLS_Config99 = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetConnectionStringsObject(project)
            For Each database As KeyValuePair(Of String, String) In {New KeyValuePair(Of String, String)("Estuder", config.EstuderConnectionString),
                                                                     New KeyValuePair(Of String, String)("Pass", config.PassConnectionString),
                                                                     New KeyValuePair(Of String, String)("System", config.SystemConnectionString)}
                Dim conn As String = database.Value
                AddStep($"Conectando con la base de datos {database.Key}...")
                If Not SqlHelper.VerifyDatabaseConnection(conn) Then Throw New Exception($"No fue posible conectarse con la base de datos {database.Key} del proyecto {project.Id}.")
                Dim created As New List(Of String)
                Dim added As Integer = 0
                For Each statement As String In ScriptStatements(database.Key)
                    Dim table As Match = Regex.Match(statement, "^CREATE\s+TABLE\s+\[?(\w+)\]?", RegexOptions.IgnoreCase)
                    Dim column As Match = Regex.Match(statement, "^ALTER\s+TABLE\s+\[?(\w+)\]?\s+ADD\s+\[?(\w+)\]?", RegexOptions.IgnoreCase)
                    Dim insert As Match = Regex.Match(statement, "^INSERT\s+INTO\s+\[?(\w+)\]?", RegexOptions.IgnoreCase)
                    If table.Success AndAlso Columns(conn, table.Groups(1).Value) Is Nothing Then
                        CLS_QUERY.Execute_(statement, conn)
                        created.Add(table.Groups(1).Value.ToUpper)
                    ElseIf column.Success AndAlso Not created.Contains(column.Groups(1).Value.ToUpper) AndAlso
                           Not Columns(conn, column.Groups(1).Value).Contains(column.Groups(2).Value) Then
                        CLS_QUERY.Execute_(statement, conn)
                        added += 1
                    ElseIf insert.Success AndAlso created.Contains(insert.Groups(1).Value.ToUpper) Then
                        CLS_QUERY.Execute_(statement, conn)
                    End If
                Next
                AddStep($"Base de datos {database.Key}: {created.Count} tablas creadas.")
                AddStep($"Base de datos {database.Key}: {added} columnas agregadas.")
            Next
            If CLS_QUERY.Execute_("UPDATE dbPRODUCTINFO SET ESTUDERVERSION=@Version", config.EstuderConnectionString, CLS_QUERY.Param_("@Version", DatabaseVersion)) = 0 Then
                CLS_QUERY.Execute_("INSERT INTO dbPRODUCTINFO (ESTUDERVERSION) VALUES (@Version)", config.EstuderConnectionString, CLS_QUERY.Param_("@Version", DatabaseVersion))
            End If
            AddStep($"Versión de la base de datos: {DatabaseVersion}.")
            AddStep("Actualización terminada.")
        End Sub

        ''' <summary>The statements of the program's schema script of that database (batches between GO lines, without comment lines).</summary>
        Private Shared Function ScriptStatements(ByVal database As String) As List(Of String)
            Dim text As String
            Using stream As Stream = GetType(CLS_Project).Assembly.GetManifestResourceStream($"LORVAVEX.Database.{database}.sql"), reader As New StreamReader(stream)
                text = reader.ReadToEnd
            End Using
            Dim lines As IEnumerable(Of String) = text.Split({vbCrLf, vbLf}, StringSplitOptions.None).Where(Function(l) Not l.TrimStart.StartsWith("--"))
            Return Regex.Split(String.Join(vbLf, lines), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase).
                Select(Function(s) s.Trim).Where(Function(s) s <> "").ToList
        End Function

        ''' <summary>The columns of the table (upper case), or Nothing when the database has no such table.</summary>
        Private Shared Function Columns(ByVal connectionString As String, ByVal table As String) As List(Of String)
            If CInt(CLS_QUERY.Scalar_("SELECT COUNT(*) FROM sysobjects WHERE name=@Tabla", connectionString, CLS_QUERY.Param_("@Tabla", table))) = 0 Then Return Nothing
            Return CLS_QUERY.Table_($"SELECT TOP 0 * FROM [{table}]", connectionString).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName.ToUpper).ToList
        End Function
    End Class
End Namespace
