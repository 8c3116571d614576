Namespace MINETRA.CoreFoundation.eBook
    ''' <summary>
    ''' The saved configuration of a virtual book made from a file: the import configuration plus,
    ''' per column, whether it is a key ("SI"/"NO") and its name in the source file.
    ''' </summary>
    Public Class CLS_FILE_VIRTUAL_CNF
        Inherits CLS_EXCEL_IMPORT_CNF

        Public Sub New()
        End Sub

        Public Property KeyColumn As String()
            Get
                Return m_KeyColumn
            End Get
            Set(ByVal value As String())
                m_KeyColumn = If(value, New String() {})
            End Set
        End Property

        Public Property OriginalName As String()
            Get
                Return m_OriginalName
            End Get
            Set(ByVal value As String())
                m_OriginalName = If(value, New String() {})
            End Set
        End Property
    End Class
End Namespace
