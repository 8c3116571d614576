Namespace MINETRA.WinForms
    ''' <summary>
    ''' Splash window of the start: the program's name and, in lblInfo, the step the start is on.
    ''' </summary>
    Public Class SP100011
        Public Sub New()
            InitializeComponent()
            Dim programName As String = GetType(SP100011).Assembly.GetName().Name
            lblTitle.Text = programName
            Text = programName
        End Sub
    End Class
End Namespace
