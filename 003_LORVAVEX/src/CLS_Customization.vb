Imports System.Globalization
Imports System.Threading

''' <summary>
''' The program's culture and theme, taken from the Estuder configuration (dbCONFIG99). Apply puts
''' them in force for the current thread and the default look and feel.
''' </summary>
Public Class CLS_Customization
    ''' <summary>Culture name, e.g. "es-MX".</summary>
    Public Property CultureFormat As String = ""
    ''' <summary>Skin name of the default look and feel.</summary>
    Public Property Theme As String = ""

    ''' <summary>
    ''' Sets the current thread's culture when CultureFormat names a known culture, and the default
    ''' skin when Theme is set. Blank or unknown values leave the current setting.
    ''' </summary>
    Public Sub Apply()
        If Not String.IsNullOrWhiteSpace(CultureFormat) Then
            Dim culture As CultureInfo = Nothing
            Try
                culture = New CultureInfo(CultureFormat.Trim)
            Catch ex As CultureNotFoundException
                culture = Nothing
            End Try
            If culture IsNot Nothing Then Thread.CurrentThread.CurrentCulture = culture
        End If

        If Not String.IsNullOrWhiteSpace(Theme) Then
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(Theme.Trim)
        End If
    End Sub
End Class
