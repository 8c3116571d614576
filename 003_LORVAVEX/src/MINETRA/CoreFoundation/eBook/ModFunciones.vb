Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>Checks on the names users give to book columns.</summary>
    Public Module ModFunciones
        ''' <summary>T-SQL reserved keywords, which cannot name a column without brackets in the program's SQL.</summary>
        Private ReadOnly SqlReservedWords As String() = {
            "ADD", "ALL", "ALTER", "AND", "ANY", "AS", "ASC", "AUTHORIZATION", "BACKUP", "BEGIN", "BETWEEN", "BREAK", "BROWSE",
            "BULK", "BY", "CASCADE", "CASE", "CHECK", "CHECKPOINT", "CLOSE", "CLUSTERED", "COALESCE", "COLLATE", "COLUMN",
            "COMMIT", "COMPUTE", "CONSTRAINT", "CONTAINS", "CONTAINSTABLE", "CONTINUE", "CONVERT", "CREATE", "CROSS",
            "CURRENT", "CURRENT_DATE", "CURRENT_TIME", "CURRENT_TIMESTAMP", "CURRENT_USER", "CURSOR", "DATABASE", "DBCC",
            "DEALLOCATE", "DECLARE", "DEFAULT", "DELETE", "DENY", "DESC", "DISK", "DISTINCT", "DISTRIBUTED", "DOUBLE", "DROP",
            "DUMP", "ELSE", "END", "ERRLVL", "ESCAPE", "EXCEPT", "EXEC", "EXECUTE", "EXISTS", "EXIT", "EXTERNAL", "FETCH", "FILE",
            "FILLFACTOR", "FOR", "FOREIGN", "FREETEXT", "FREETEXTTABLE", "FROM", "FULL", "FUNCTION", "GOTO", "GRANT", "GROUP",
            "HAVING", "HOLDLOCK", "IDENTITY", "IDENTITY_INSERT", "IDENTITYCOL", "IF", "IN", "INDEX", "INNER", "INSERT",
            "INTERSECT", "INTO", "IS", "JOIN", "KEY", "KILL", "LEFT", "LIKE", "LINENO", "LOAD", "MERGE", "NATIONAL", "NOCHECK",
            "NONCLUSTERED", "NOT", "NULL", "NULLIF", "OF", "OFF", "OFFSETS", "ON", "OPEN", "OPENDATASOURCE", "OPENQUERY",
            "OPENROWSET", "OPENXML", "OPTION", "OR", "ORDER", "OUTER", "OVER", "PERCENT", "PIVOT", "PLAN", "PRECISION",
            "PRIMARY", "PRINT", "PROC", "PROCEDURE", "PUBLIC", "RAISERROR", "READ", "READTEXT", "RECONFIGURE", "REFERENCES",
            "REPLICATION", "RESTORE", "RESTRICT", "RETURN", "REVERT", "REVOKE", "RIGHT", "ROLLBACK", "ROWCOUNT", "ROWGUIDCOL",
            "RULE", "SAVE", "SCHEMA", "SELECT", "SESSION_USER", "SET", "SETUSER", "SHUTDOWN", "SOME", "STATISTICS",
            "SYSTEM_USER", "TABLE", "TABLESAMPLE", "TEXTSIZE", "THEN", "TO", "TOP", "TRAN", "TRANSACTION", "TRIGGER",
            "TRUNCATE", "TRY_CONVERT", "TSEQUAL", "UNION", "UNIQUE", "UNPIVOT", "UPDATE", "UPDATETEXT", "USE", "USER", "VALUES",
            "VARYING", "VIEW", "WAITFOR", "WHEN", "WHERE", "WHILE", "WITH", "WRITETEXT"}

        ''' <summary>
        ''' True when the name (any case) is a T-SQL reserved keyword or one of the system columns
        ''' every book table already has (CLS_BLOQUE.CamposENC / CamposDET).
        ''' </summary>
        Public Function isReservedName(ByVal name As String) As Boolean
            ' A Nothing name becomes an empty string and the name is trimmed, so " select " is
            ' checked as "SELECT" would be.
            Dim candidate As String = If(name, "").Trim()
            ' A blank name is not reported as reserved, so the function returns False for it.
            If candidate.Length = 0 Then Return False
            ' The keyword list is compared ordinally and ignoring case, so "Select", "select" and
            ' "SELECT" all match the same entry.
            If SqlReservedWords.Contains(candidate, StringComparer.OrdinalIgnoreCase) Then Return True
            ' Names that are not keywords are then checked against the columns every book table
            ' already has, with the same case-insensitive comparison.
            Return SystemColumns().Contains(candidate, StringComparer.OrdinalIgnoreCase)
        End Function

        ''' <summary>The column names in the system column definitions of the book tables.</summary>
        Private Function SystemColumns() As IEnumerable(Of String)
            ' Both definition lists are joined with a comma, split on commas, and each definition
            ' is trimmed and cut at its first space, leaving the column name. For example, "ID
            ' INT, FECHA DATETIME" gives "ID" and "FECHA". The sequence is built again on each
            ' call, when Contains enumerates it.
            Return (CLS_BLOQUE.CamposENC & "," & CLS_BLOQUE.CamposDET).Split(","c).
                Select(Function(definition) definition.Trim().Split(" "c)(0))
        End Function
    End Module
End Namespace
