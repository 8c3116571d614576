Namespace MINETRA.WinForms.eBOOK
    ''' <summary>
    ''' F4 helps of the menu configuration for the option types SUBSET and OLAPCUBE. No table of the
    ''' project's databases holds subsets or data cubes, so these helps have nothing to list: they tell
    ''' the user so and leave sender's Text and Tag as they are.
    ''' </summary>
    Public Class CLS_BasicHelps

        ''' <summary>Help of the SUBSET option type.</summary>
        Public Shared Sub SubSetHelp(ByVal sender As Object)
            MessageBox.Show("La ayuda de subconjuntos no tiene origen de datos: ninguna tabla del proyecto guarda subconjuntos. Escriba la clave a mano.",
                            "Ayuda de Subconjuntos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ''' <summary>Help of the OLAPCUBE option type.</summary>
        Public Shared Sub OLAPCubeHelp(ByVal sender As Object)
            MessageBox.Show("La ayuda de cubos de datos no tiene origen de datos: ninguna tabla del proyecto guarda cubos OLAP. Escriba la clave a mano.",
                            "Ayuda de Cubos de Datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class
End Namespace
