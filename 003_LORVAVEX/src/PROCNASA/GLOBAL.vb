Namespace PROCNASA
    ''' <summary>
    ''' Process-wide state: the project configuration, the corporate configuration and the signed-in user.
    ''' </summary>
    Partial Public Module [GLOBAL]
        Public CONFIG As BusinessLayer.CLS_Config99
        Public CONFIG_CORP As BusinessLayer.CLS_ConfigCorp
        Public gUsuario As Classes.CLS_USUARIO
    End Module
End Namespace
