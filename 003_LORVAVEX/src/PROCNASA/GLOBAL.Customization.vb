Namespace PROCNASA
    Partial Public Module [GLOBAL]
        ''' <summary>Culture and theme of the program, filled at the start from the Estuder configuration.</summary>
        Public Customization As New CLS_Customization
    End Module
End Namespace
