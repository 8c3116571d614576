' Shows a report in an embedded browser, taking the server host from web.xml next to the
' executable and the caption from Main.XMLBase. Callers set the public fields and Parametros
' before showing the form. On close, when XMLBase is false, the web service deletes the temporary
' XML identified by NombreReporteB and Temp.
Imports System.IO
Imports EjecutaReportes.WSxml

Public Class FrmReporteWeb
    Public NombreReporte As String
    Public NombreReporteB As String
    Public EstaVacio As Boolean
    Public Temp As String

    Dim WS As New ServicioEscribeXML
    Private _Parametros As String
    ''' <summary>
    ''' Appended verbatim after the report name in the URL, so the caller must include any
    ''' separator.
    ''' </summary>
    WriteOnly Property Parametros() As String
        Set(ByVal Value As String)
            _Parametros = Value
        End Set
    End Property
    Private Sub FrmReporteWeb_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Main.XMLBase = False Then
            Text = NombreReporteB
        Else
            Text = NombreReporte
        End If

        Dim Archivo As New System.IO.FileInfo(Application.StartupPath & "\web.xml")
        Dim dsWeb As New DataSet("dsWEB")

        If Archivo.Exists Then
            dsWeb.ReadXml(Application.StartupPath & "\web.xml")
        Else
            MessageBox.Show("No se encontró el archivo de configuración web.xml", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Disposing and exiting keeps the browser from navigating without a server.
            MyBase.Dispose()
            Exit Sub
        End If

        If EstaVacio = False Then
            ' Only SERVIDOR in the first row of the first table is used.
            WebBrowser.Navigate("http://" & dsWeb.Tables(0).Rows(0).Item("SERVIDOR") & "/rpt/Default.aspx?Nombre=" & NombreReporte & _Parametros)
        Else
            ' An empty report shows a placeholder page instead of the report.
            WebBrowser.Navigate("http://" & dsWeb.Tables(0).Rows(0).Item("SERVIDOR") & "/eReportesWeb/void.htm")
        End If
    End Sub

    Private Sub FrmReporteWeb_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Main.XMLBase = False Then
            'Borra XML Temporal de Servidor
            WS.BorraXMLTemp(NombreReporteB, Temp)
        End If
    End Sub
End Class
