Namespace PROCNASA
    Partial Public Module [GLOBAL]
        ''' <summary>
        ''' The process-wide settings reached as Configuracion.X by the eBOOK forms (which import
        ''' PROCNASA.GLOBAL): the same values as the module's own fields.
        ''' </summary>
        Public NotInheritable Class Configuracion
            Private Sub New()
            End Sub

            ''' <summary>The signed-in user: [GLOBAL].gUsuario.</summary>
            Public Shared Property gUSUARIO As Classes.CLS_USUARIO
                Get
                    Return [GLOBAL].gUsuario
                End Get
                Set(ByVal value As Classes.CLS_USUARIO)
                    [GLOBAL].gUsuario = value
                End Set
            End Property
        End Class
    End Module
End Namespace
