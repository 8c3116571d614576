Namespace MINETRA.WinForms.eBOOK
    ''' <summary>F4 helps of the menu configuration for the option types that have no table of their own yet.</summary>
    Public Class CLS_BasicHelps

        ''' <summary>Help of the SUBSET option type: the choice goes into sender's Text and Tag.</summary>
        Public Shared Sub SubSetHelp(ByVal sender As Object)
            Throw New NotImplementedException("issue 6: ayuda de subconjuntos (SUBSET) de la configuración de menús")
        End Sub

        ''' <summary>Help of the OLAPCUBE option type: the choice goes into sender's Text and Tag.</summary>
        Public Shared Sub OLAPCubeHelp(ByVal sender As Object)
            Throw New NotImplementedException("issue 6: ayuda de cubos de datos (OLAPCUBE) de la configuración de menús")
        End Sub
    End Class
End Namespace
