' SQL Server stand-in (not the real server): BACKUP DATABASE name TO DISK = 'file' [WITH INIT | NOINIT | FORMAT].
' The backup file is a zip archive holding one backup set per database, the entry <name>.db: a consistent
' copy of that database's SQLite file (SQLite's online backup). INIT and FORMAT start the file anew; otherwise (NOINIT,
' the default) the set is added to the file, in place of an earlier set of the same database.
Option Strict On
Imports System.IO
Imports System.IO.Compression
Imports System.Linq
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Partial Class SqlSession

    Private Sub DoBackup(st As BackupDatabaseStatement)
        If _tranCount > 0 Then Throw New SqlEngineException(3021, "Cannot perform a backup or restore operation within a transaction.")
        Dim name = If(st.DatabaseName.Identifier IsNot Nothing, st.DatabaseName.Identifier.Value, Convert.ToString(EvalScalar(st.DatabaseName.ValueExpression), Inv))
        Dim source = _engine.FindFile(name)
        If source Is Nothing Then Throw New SqlEngineException(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.")
        If st.Devices.Count <> 1 OrElse st.Devices(0).DeviceType <> DeviceType.Disk OrElse st.Devices(0).PhysicalDevice Is Nothing Then Throw TSqlTranslator.Unsupported(st)
        Dim target = Convert.ToString(EvalScalar(st.Devices(0).PhysicalDevice), Inv)
        Dim init = st.Options.Any(Function(o) o.OptionKind = BackupOptionKind.Init OrElse o.OptionKind = BackupOptionKind.Format)
        Dim copy = Path.Combine(Path.GetTempPath(), $"backup-{Spid}-{Guid.NewGuid():N}.db")
        Try
            Using c As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = source, .Pooling = False}.ToString()),
                  d As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = copy, .Pooling = False}.ToString())
                c.Open()
                c.BackupDatabase(d)
            End Using
            If init Then File.Delete(target)
            Dim entry = Path.GetFileNameWithoutExtension(source) & ".db"
            Using zip = ZipFile.Open(target, ZipArchiveMode.Update)
                zip.GetEntry(entry)?.Delete()
                zip.CreateEntryFromFile(copy, entry)
            End Using
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is InvalidDataException
            Throw New SqlEngineException(3201, $"Cannot open backup device '{target}'. {ex.Message}")
        Finally
            File.Delete(copy)
        End Try
        _rowCount = 0
    End Sub
End Class
