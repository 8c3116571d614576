Namespace ESTUDER
    ''' <summary>The client configuration wizard, for a project whose client name is not yet set.</summary>
    Public Class xESC320010
    End Class
End Namespace
