Namespace MINETRA.CoreFoundation.eBook.EntityObjects
    ''' <summary>A file kept with a record of the program (dbFILEATTACH): ProgramSec names the table, IdSec the record.</summary>
    Public Class CLS_FileAttachInfo
        Public Property ProgramSec As String = ""
        Public Property IdSec As Integer
        Public Property FileName As String = ""
        ''' <summary>The file's extension, e.g. ".xls".</summary>
        Public Property ContentType As String = ""
        Public Property AttachDate As Date = Now
        Public Property FileData As Byte()
    End Class
End Namespace
