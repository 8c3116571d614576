Namespace My
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Address of the documentation page (F1): {0} is the program, {1} the window. The value in
        ''' the program's configuration (App.config, applicationSettings) wins over this default.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1/Documentacion/FindDocumentation.aspx?MN={0}&FN={1}")>
        Public ReadOnly Property DocumentationUrl() As String
            Get
                Return CType(Me("DocumentationUrl"), String)
            End Get
        End Property
    End Class
End Namespace
