' Report web server stand-in (not the real server): the folder where the SOAP service keeps each report's
' DataSet as XML with its schema: <Nombre>.xml for the report's base XML, <Nombre>.<Temp>.xml for a temporary one.
Imports System.IO
Imports System.Data
Imports System.Linq

Public Class ReportStore
    Private ReadOnly m_Folder As String
    Private ReadOnly m_Lock As New Object

    Public Sub New(folder As String)
        m_Folder = folder
        Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>A name usable as one file name part: no path separators, no invalid characters, no "..".</summary>
    Private Shared Function Safe(name As String) As String
        If String.IsNullOrWhiteSpace(name) Then Throw New ArgumentException("Falta el nombre del reporte.")
        Dim chars = name.Trim().ToCharArray()
        Dim invalid = Path.GetInvalidFileNameChars()
        For i = 0 To chars.Length - 1
            If invalid.Contains(chars(i)) OrElse chars(i) = "\"c OrElse chars(i) = "/"c Then chars(i) = "_"c
        Next
        Return New String(chars).Replace("..", "__")
    End Function

    Public Function FileOf(nombre As String, temp As String) As String
        If String.IsNullOrEmpty(temp) Then Return Path.Combine(m_Folder, Safe(nombre) & ".xml")
        Return Path.Combine(m_Folder, Safe(nombre) & "." & Safe(temp) & ".xml")
    End Function

    Public Function Save(ds As DataSet, nombre As String, temp As String) As Boolean
        SyncLock m_Lock
            ds.WriteXml(FileOf(nombre, temp), XmlWriteMode.WriteSchema)
        End SyncLock
        Return True
    End Function

    ''' <summary>The stored DataSet, or Nothing when there is none.</summary>
    Public Function Load(nombre As String, temp As String) As DataSet
        SyncLock m_Lock
            Dim file = FileOf(nombre, temp)
            If Not IO.File.Exists(file) Then Return Nothing
            Dim ds As New DataSet()
            ds.ReadXml(file, XmlReadMode.ReadSchema)
            Return ds
        End SyncLock
    End Function

    Public Function Exists(nombre As String) As Boolean
        SyncLock m_Lock
            Return File.Exists(FileOf(nombre, Nothing))
        End SyncLock
    End Function

    Public Function Delete(nombre As String, temp As String) As Boolean
        SyncLock m_Lock
            Dim file = FileOf(nombre, temp)
            If Not IO.File.Exists(file) Then Return False
            IO.File.Delete(file)
            Return True
        End SyncLock
    End Function

    ''' <summary>A temporary name not in use yet for that report.</summary>
    Public Function NewTemp(nombre As String) As String
        SyncLock m_Lock
            Dim temp As String
            Do
                temp = Guid.NewGuid().ToString("N").Substring(0, 12)
            Loop While File.Exists(FileOf(nombre, temp))
            Return temp
        End SyncLock
    End Function

    ''' <summary>
    ''' Joins the pieces of a report sent one by one as temporary XML of <paramref name="nombre"/> (in the order they
    ''' were written) into one DataSet stored as <paramref name="nombreOriginal"/> (temporary name
    ''' <paramref name="nombreArchTemp"/> when given), and deletes the pieces. False when there is no piece.
    ''' </summary>
    Public Function Join(nombre As String, nombreOriginal As String, nombreArchTemp As String) As Boolean
        SyncLock m_Lock
            Dim prefix = Safe(nombre) & "."
            Dim target = FileOf(nombreOriginal, nombreArchTemp)
            Dim pieces = New DirectoryInfo(m_Folder).GetFiles(prefix & "*.xml").
                Where(Function(f) f.FullName <> target AndAlso f.Name.Length > prefix.Length + 4).
                OrderBy(Function(f) f.LastWriteTimeUtc).ThenBy(Function(f) f.Name).ToList()
            If pieces.Count = 0 Then Return False
            Dim joined As DataSet = Nothing
            For Each piece In pieces
                Dim ds As New DataSet()
                ds.ReadXml(piece.FullName, XmlReadMode.ReadSchema)
                If joined Is Nothing Then joined = ds Else joined.Merge(ds)
            Next
            joined.WriteXml(target, XmlWriteMode.WriteSchema)
            For Each piece In pieces
                piece.Delete()
            Next
            Return True
        End SyncLock
    End Function
End Class
