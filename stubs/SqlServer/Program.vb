' SQL Server stand-in (not the real server): entry point.
'   SqlServerStandIn <port> <dataFolder> [Name=script.sql ...]
' Creates each named database that does not exist yet by running its script (batches split on GO lines),
' then serves TDS on 127.0.0.1:<port> until killed.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions

Public Module Program
    Public Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length < 2 OrElse Not Integer.TryParse(args(0), port) OrElse port < 0 OrElse port > 65535 Then
            Console.Error.WriteLine("usage: SqlServerStandIn <port> <dataFolder> [Name=script.sql ...]")
            Return 2
        End If
        Dim dataFolder = Path.GetFullPath(args(1))
        Directory.CreateDirectory(dataFolder)
        Dim engine As New SqlEngine(dataFolder)

        For i = 2 To args.Length - 1
            Dim eq = args(i).IndexOf("="c)
            If eq <= 0 Then
                Console.Error.WriteLine("expected Name=script.sql, got: " & args(i))
                Return 2
            End If
            Dim name = args(i).Substring(0, eq)
            Dim script = args(i).Substring(eq + 1)
            Dim dbFile = Path.Combine(dataFolder, name & ".db")
            If File.Exists(dbFile) Then Continue For
            If Not CreateDatabase(engine, name, script, dbFile) Then Return 1
        Next

        Dim server As New TdsServer(engine, port)
        Dim boundPort = server.Start()
        Console.WriteLine("listening on 127.0.0.1:" & boundPort)
        Console.Out.Flush()
        server.AcceptLoop()
        Return 0
    End Function

    Private Function CreateDatabase(engine As SqlEngine, name As String, script As String, dbFile As String) As Boolean
        Dim batches = SplitBatches(File.ReadAllText(script))
        Dim n = 0
        Try
            Using session = engine.OpenSession(name)
                For Each batch In batches
                    n += 1
                    session.Execute(batch, New List(Of SqlParameterValue))
                Next
            End Using
            Return True
        Catch ex As Exception
            Console.Error.WriteLine("creating database " & name & " from " & script & ": batch " & n & " failed: " & ex.Message)
            Try
                File.Delete(dbFile)
            Catch
            End Try
            Return False
        End Try
    End Function

    ''' <summary>Splits a script on lines that are just GO (any case); blank batches are dropped.</summary>
    Public Function SplitBatches(text As String) As List(Of String)
        Dim batches As New List(Of String)
        Dim current As New Text.StringBuilder
        For Each line In Regex.Split(text, "\r?\n")
            ' Only a line that is exactly GO ends a batch; unlike sqlcmd, a count such as GO 5 is
            ' not read, and that line stays in the batch text.
            If line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                If current.ToString().Trim() <> "" Then batches.Add(current.ToString())
                current.Clear()
            Else
                current.Append(line).Append(vbLf)
            End If
        Next
        If current.ToString().Trim() <> "" Then batches.Add(current.ToString())
        Return batches
    End Function
End Module
