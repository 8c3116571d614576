Namespace MINETRA.WinForms.eBOOK.Forms
    ''' <summary>
    ''' The configuration of a book (its keys and indexes), opened for the book just made by the
    ''' virtual book wizard.
    ''' </summary>
    Public Class xEBC100013
        Private ReadOnly m_Id As Integer

        ''' <summary>True when the book configured is a virtual book.</summary>
        Public Property esVirtual As Boolean

        Public Sub New(ByVal id As Integer)
            InitializeComponent()
            m_Id = id
        End Sub

        Private Sub xEBC100013_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Throw New NotImplementedException("issue 9: configuración del book (xEBC100013) para la clave " & m_Id)
        End Sub
    End Class
End Namespace
