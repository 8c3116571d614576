Imports System.Net
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes

''' <summary>
''' EjecutaReportes: each argument layout run as the program (Mono, under the tests' display) against the SQL
''' Server and report server stand-ins, and the rules the layouts rest on.
''' </summary>
<Collection("SqlServer")>
Public Class ReportTests
    Implements IClassFixture(Of ReportServerFixture)

    ''' <summary>
    ''' Both runs and the sign-in checks use these credentials, which the constructor inserts into
    ''' dbUSUARIOS; the wrong-password test keeps the login and changes only the password.
    ''' </summary>
    Private Const Login As String = "REPORTES_ANA"
    Private Const Password As String = "clave 1"
    ''' <summary>
    ''' Shared because xUnit builds a new instance for every test, while the database lives in the
    ''' SqlServerFixture that the whole "SqlServer" collection shares; the table and the user must
    ''' be created once, not once per test.
    ''' </summary>
    Private Shared s_Ready As Boolean
    Private ReadOnly db As SqlServerFixture
    Private ReadOnly rs As ReportServerFixture

    Public Sub New(fixture As SqlServerFixture, server As ReportServerFixture)
        db = fixture
        rs = server
        ' Other tests in the collection can replace CONFIG or its working connection strings, as
        ' the wrong-password test does by running the program's entry point in this process, so
        ' every test re-applies them before it touches the database.
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
        If Not s_Ready Then
            ' Documents 1 and 3 belong to ACME and 2 to BETA; the filter tests expect {1, 3}, {2}
            ' or all three from these rows.
            db.Query("CREATE TABLE dbENC9001 (NUM_DOC int, CLIENTE varchar(20), IMPORTE money);" &
                     "INSERT INTO dbENC9001 VALUES (1, 'ACME', 100.5);" &
                     "INSERT INTO dbENC9001 VALUES (2, 'BETA', 20);" &
                     "INSERT INTO dbENC9001 VALUES (3, 'ACME', 7.25)", [GLOBAL].CONFIG.SystemConnectionString)
            ' The sign-in user is written to the Pass database, not to Estuder, which is where
            ' Query goes when no connection string is given.
            db.Query("INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW) VALUES ('" & Login & "', '" & Password & "', 'Ana', 1, 'RANA')",
                     [GLOBAL].CONFIG.PassConnectionString)
            s_Ready = True
        End If
    End Sub

    ''' <summary>A report over dbENC9001 whose filter 1 ("Cliente") and document number apply when given.</summary>
    Private Function NewReport(nombre As String) As Integer
        ' A NULL parameter disables its condition, so a run that gives no Cliente or NUM_DOC value
        ' stores every row; FILTRO01 names filter 1 "Cliente", the key that then appears in the
        ' viewer's query string (…&Cliente=ACME).
        db.Query("INSERT INTO dbREPORTES (NOMBRE, CONSULTA, FILTRO01) VALUES ('" & nombre & "', " &
                 "'SELECT NUM_DOC, CLIENTE, IMPORTE FROM dbENC9001 WHERE (@FILTRO01 IS NULL OR CLIENTE = @FILTRO01) " &
                 "AND (@NUM_DOC IS NULL OR NUM_DOC = @NUM_DOC) ORDER BY NUM_DOC', 'Cliente')", [GLOBAL].CONFIG.SystemConnectionString)
        ' The ID is read back by name, so every test must use a report name that no other test
        ' uses.
        Return CInt(db.Query("SELECT ID FROM dbREPORTES WHERE NOMBRE = '" & nombre & "'", [GLOBAL].CONFIG.SystemConnectionString).Rows(0)(0))
    End Function

    ''' <summary>
    ''' The values come as name/value pairs, each name stored as "REPORTE." plus the name under the
    ''' session id; for example ("REPORT_ID", "5", "FILTER_RESP01", "BETA") writes REPORTE.REPORT_ID
    ''' = 5 and REPORTE.FILTER_RESP01 = BETA. An odd count fails on the last name's missing value.
    ''' </summary>
    Private Sub NewSession(id As Integer, ParamArray vars As String())
        For i As Integer = 0 To vars.Length - 1 Step 2
            db.Query("INSERT INTO dbSESS_VARS (SESSION_ID, VAR_NAME, VAR_VALUE) VALUES (" & id & ", 'REPORTE." & vars(i) & "', '" & vars(i + 1) & "')")
        Next
    End Sub

    Private Function Run(ParamArray args As String()) As String
        ' Every run uses the project configuration that SqlServerFixture saved in its data folder,
        ' so the program reaches the same databases as the tests.
        Return rs.RunUntilViewerShows(Path.Combine(db.DataFolder, "Lorvavex.xml"), args)
    End Function

    Private Function StoredDocs(nombre As String) As Integer()
        ' Returns NUM_DOC in the order of the stored XML's first table; StoredReport gives Nothing
        ' when no XML was written, so a report that must not exist is checked with StoredReport
        ' directly.
        Return rs.StoredReport(nombre).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("NUM_DOC"))).ToArray()
    End Function

    <Fact>
    Public Sub UserPasswordIdAndFilterShowTheFilteredRows()
        Dim id As Integer = NewReport("RptFiltro")
        ' Layout user, password, report id, filter 1 value: the page query carries the report name
        ' and the filter under its label.
        Assert.Equal("/rpt/Default.aspx?Nombre=RptFiltro&Cliente=ACME", Run(Login, Password, id.ToString, "ACME"))
        Assert.Equal({1, 3}, StoredDocs("RptFiltro"))
        ' The rendered page must show only ACME rows, and "2 registros" matches documents 1 and 3.
        Dim page As String = New WebClient().DownloadString(rs.BaseUrl & "/rpt/Default.aspx?Nombre=RptFiltro&Cliente=ACME")
        Assert.Contains("<td>ACME</td>", page)
        Assert.DoesNotContain("BETA", page)
        Assert.Contains("2 registros", page)
    End Sub

    <Fact>
    Public Sub UserPasswordAndReporteNumDocShowOneDocument()
        Dim id As Integer = NewReport("RptDocumento")
        ' A single argument of the form REPORTE=id&NUM_DOC=n gives the report and its document
        ' number, and NUM_DOC passes through to the page query.
        Assert.Equal("/rpt/Default.aspx?Nombre=RptDocumento&NUM_DOC=3", Run(Login, Password, "REPORTE=" & id & "&NUM_DOC=3"))
        Assert.Equal({3}, StoredDocs("RptDocumento"))
    End Sub

    <Fact>
    Public Sub FiltersNotGivenDoNotFilter()
        Dim id As Integer = NewReport("RptTodo")
        ' With only the id, both parameters stay NULL: all three documents are stored and the
        ' query has just the name.
        Assert.Equal("/rpt/Default.aspx?Nombre=RptTodo", Run(Login, Password, id.ToString))
        Assert.Equal({1, 2, 3}, StoredDocs("RptTodo"))
    End Sub

    <Fact>
    Public Sub EmptyResultShowsTheVoidPage()
        Dim id As Integer = NewReport("RptVacio")
        ' No row has CLIENTE = NADIE, so the viewer opens void.htm; an empty table is still
        ' stored, since StoredDocs returns an empty array rather than failing on Nothing.
        Assert.Equal("/eReportesWeb/void.htm", Run(Login, Password, id.ToString, "NADIE"))
        Assert.Empty(StoredDocs("RptVacio"))
    End Sub

    <Fact>
    Public Sub SessionIdAloneRunsAsLorvavexWithTheSessionValues()
        ' A session id alone runs as the LORVAVEX user, so the schema scripts must already hold
        ' that user.
        Assert.NotNull(CLS_USUARIO.GetUsuarioByLogin_("LORVAVEX"))
        Dim id As Integer = NewReport("RptSesion")
        ' REPORT_ID chooses the report and FILTER_RESP01 fills filter 1; BETA selects only
        ' document 2.
        NewSession(9101, "REPORT_ID", id.ToString, "FILTER_RESP01", "BETA")
        Assert.Equal("/rpt/Default.aspx?Nombre=RptSesion&Cliente=BETA", Run("SESSIONID=9101"))
        Assert.Equal({2}, StoredDocs("RptSesion"))
    End Sub

    <Fact>
    Public Sub SessionIdFirstWithCredentialsRunsTheSessionReport()
        Dim id As Integer = NewReport("RptSesionPrimero")
        NewSession(9102, "REPORT_ID", id.ToString)
        ' With the session id first, the report comes from the session; no filter value is stored
        ' there, so every row is kept.
        Assert.Equal("/rpt/Default.aspx?Nombre=RptSesionPrimero", Run("SESSIONID=9102", Login, Password))
        Assert.Equal({1, 2, 3}, StoredDocs("RptSesionPrimero"))
    End Sub

    <Fact>
    Public Sub SessionValuesOverrideTheCommandLine()
        Dim given As Integer = NewReport("RptLinea")
        Dim fromSession As Integer = NewReport("RptDeSesion")
        NewSession(9103, "REPORT_ID", fromSession.ToString, "FILTER_RESP01", "BETA")
        ' The command line names RptLinea with ACME, but the session's report and BETA win: only
        ' RptDeSesion gets XML.
        Assert.Equal("/rpt/Default.aspx?Nombre=RptDeSesion&Cliente=BETA", Run(Login, Password, given.ToString, "ACME", "SESSIONID=9103"))
        Assert.Equal({2}, StoredDocs("RptDeSesion"))
        Assert.Null(rs.StoredReport("RptLinea"))
    End Sub

    <Fact>
    Public Sub OnlyAKnownUserWithItsPasswordSignsIn()
        ' Both login and password must match; a right password with an unknown login also fails.
        Assert.True(CLS_USUARIO.ExistUsuario_(Login, Password))
        Assert.False(CLS_USUARIO.ExistUsuario_(Login, "otra"))
        Assert.False(CLS_USUARIO.ExistUsuario_("NADIE", Password))
        Assert.Null(CLS_USUARIO.GetUsuarioByLogin_("NADIE"))
    End Sub

    <Fact>
    Public Sub WrongPasswordEndsAtTheMessageWithoutRunningTheReport()
        Dim id As Integer = NewReport("RptSinUsuario")
        ' The program's entry point runs in this process and can change CONFIG, the culture and
        ' the working folder, so all three are saved here and restored in Finally.
        Dim config As BusinessLayer.CLS_Config99 = [GLOBAL].CONFIG
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim folder As String = Environment.CurrentDirectory
        ' The run reads its project configuration from the working folder, here the fixture's data
        ' folder.
        Environment.CurrentDirectory = db.DataFolder
        Try
            Using answers As New ModalAnswerer(AddressOf ModalAnswerer.AnswerOkOrYes, True)
                ' The entry point is reached through a type of the EjecutaReportes assembly and
                ' given the right login with a wrong password.
                GetType(EjecutaReportes.WSxml.ServicioEscribeXML).Assembly.EntryPoint.Invoke(Nothing, {New String() {Login, "otra", id.ToString}})
                ' Lets window messages still pending after the entry point returns be handled
                ' before the assertion.
                Application.DoEvents()
                ' Exactly one message is expected, the unknown-user one, since a right login with
                ' a wrong password counts as no user.
                Assert.Equal({": El usuario no existe"}, answers.Seen)
            End Using
        Finally
            Environment.CurrentDirectory = folder
            Threading.Thread.CurrentThread.CurrentCulture = culture
            SqlServerFixture.UseConfig(config)
        End Try
        ' The run stopped at the message, so no XML was stored for the report.
        Assert.Null(rs.StoredReport("RptSinUsuario"))
    End Sub

    <Fact>
    Public Sub TemporaryReportXmlIsWrittenShownAndDeleted()
        ' The web service is called directly at the path the program's service uses on the report
        ' server.
        Dim ws As New EjecutaReportes.WSxml.ServicioEscribeXML With {.Url = rs.BaseUrl & "/WS_EscribeXML/Service1.asmx"}
        Dim ds As New DataSet("dsReporte")
        Dim table As DataTable = ds.Tables.Add("Reporte")
        table.Columns.Add("CLIENTE", GetType(String))
        table.Rows.Add("GAMMA")
        ' GetTemp gives the key under which the temporary XML is written, read by the page
        ' (Temp=key) and deleted.
        Dim temp As String = ws.GetTemp("RptTemporal")
        Assert.False(String.IsNullOrEmpty(temp))
        Assert.True(ws.EscribeXMLTemp(ds, "RptTemporal", temp))
        Assert.Contains("<td>GAMMA</td>", New WebClient().DownloadString(rs.BaseUrl & "/rpt/Default.aspx?Nombre=RptTemporal&Temp=" & temp))
        Assert.True(ws.BorraXMLTemp("RptTemporal", temp))
        ' A second delete of the same key returns False because the file is already gone.
        Assert.False(ws.BorraXMLTemp("RptTemporal", temp))
        ' Only temporary XML was ever written for this name, so no base report exists for it.
        Assert.False(ws.ExisteRPT("RptTemporal"))
    End Sub
End Class
