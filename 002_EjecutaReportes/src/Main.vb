#Region "Imports"

Imports System.Threading
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.WinForms.eBook
#End Region

#Region "Main"
''' <summary>
''' Entry module: reads the configuration, works out the user, report number and up to ten filter
''' values from the command line and session variables, then hands them to CLS_Report.PerformReport.
''' </summary>
Module Main

    ''' <summary>
    ''' Main sets this True whenever arguments are present; ParseParametros sets it False only for a
    ''' multi-value list whose second value is neither "C" nor a positive number.
    ''' </summary>
    Public XMLBase As Boolean
    Public Num_doc As Integer
    Public Parametros() As String


#Region "Variables"
    ''' <summary>
    ''' Filled only from a NUM_DOC= token in the single query-style argument, whereas Num_doc is
    ''' filled from the second value of a multi-value list.
    ''' </summary>
    Public _Num_Doc As Integer

    ''' <summary>
    ''' Prefix of every session-variable key read in loadSessionVariables, giving keys such as
    ''' "REPORTE.REPORT_ID".
    ''' </summary>
    Private Const ModuleName As String = "REPORTE."

    ''' <summary>
    ''' Stays 0 unless an argument of the form SESSIONID=n is passed; loadSessionVariables opens the
    ''' session with this value.
    ''' </summary>
    Private sessionId As Int32 = 0
    Private RepId As Int32 = 0
    ''' <summary>
    ''' Ten filter slots, Nothing until filled from positional arguments 3 to 12 or from session
    ''' variables; Main passes them to the report in this order.
    ''' </summary>
    Private filterResponse01 As String = Nothing
    Private filterResponse02 As String = Nothing
    Private filterResponse03 As String = Nothing
    Private filterResponse04 As String = Nothing
    Private filterResponse05 As String = Nothing
    Private filterResponse06 As String = Nothing
    Private filterResponse07 As String = Nothing
    Private filterResponse08 As String = Nothing
    Private filterResponse09 As String = Nothing
    Private filterResponse10 As String = Nothing
    Private startProcess As String = ""
    Public gConfig As New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99("Lorvavex")
    Public daConfig As CLS_DATA
    Public IDReporte As Integer

    Public QueryGeneral As String


#End Region

    Public Sub Main(ByVal Args() As String)

        Dim params(-1) As String

        ' Setting en-US first makes the later CInt and IsNumeric conversions of argument text use
        ' en-US number formats whatever the machine's regional settings.
        Thread.CurrentThread.CurrentCulture = _
         New System.Globalization.CultureInfo("en-US")

        gConfig.Read()

        ' The three connection strings loaded by gConfig.Read are copied into the CONN_STRING_*
        ' fields the rest of the code uses, so Read must run before this.
        gConfig.CONN_STRING_BOOK = gConfig.SystemConnectionString
        gConfig.CONN_STRING_PASS = gConfig.PassConnectionString
        gConfig.CONN_STRING_SIST = gConfig.EstuderConnectionString

        ' The global configuration's CONN_STRING_SIST is given the book connection string, not the
        ' value copied from EstuderConnectionString above.
        LORVAVEX.PROCNASA.GLOBAL.CONFIG = gConfig
        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = gConfig.CONN_STRING_PASS
        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = gConfig.CONN_STRING_BOOK
        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = "REPORTEX"

        ' The condition 1 > 2 is never true, so the adapter is set up against dbMAESTRA without
        ' returning any rows.
        daConfig = New CLS_DATA(gConfig.CONN_STRING_BOOK)
        daConfig.SetDataAdapter_("SELECT TAB_ENC FROM dbMAESTRA WHERE 1 > 2")

        Dim i As Int32
        Dim j As Int32
        ' With no arguments, or a null first one, only the information message at the end is
        ' shown.
        If Args.Length > 0 AndAlso Not Args(0) Is Nothing Then

            ' An argument starting with SESSIONID= supplies the session number and is dropped
            ' while the others keep their order: {"u","p","SESSIONID=5","7"} gives sessionId 5 and
            ' params {"u","p","7"}.
            For i = 1 To Args.Length
                If Args(i - 1).StartsWith("SESSIONID=") Then
                    ' The text after the first "=" is converted implicitly to Int32.
                    sessionId = Args(i - 1).Split("=")(1)

                    For j = 1 To i - 1
                        ReDim Preserve params(j - 1)
                        params(j - 1) = Args(j - 1)
                    Next

                    For j = i + 1 To Args.Length
                        ' Each pass grows params by one and fills the slot one below the
                        ' argument's own index, because the session argument was skipped.
                        ReDim Preserve params(params.Length)
                        params(j - 2) = Args(j - 1)
                    Next
                End If
            Next

            ' Without a positive session number every argument is copied to params unchanged.
            If sessionId <= 0 Then
                For j = 1 To Args.Length
                    ReDim Preserve params(j - 1)
                    params(j - 1) = Args(j - 1)
                Next
            End If

            XMLBase = True

            ' With three or more values the first two are checked with CLS_USUARIO.ExistUsuario_
            ' and the program stops after a message if none matches; with fewer, the built-in
            ' LORVAVEX login is used.
            If params.Length > 2 Then
                If CLS_USUARIO.ExistUsuario_(params(0), params(1)) Then

                    If CLS_USUARIO.ExistUsuario_(params(0), params(1)) Then
                        ModConfig.gUsuario = CLS_USUARIO.GetUsuarioByLogin_(params(0))
                    Else
                        MessageBox.Show("No existe el usuario", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Else
                    MessageBox.Show("El usuario no existe")
                    Exit Sub
                End If

            Else
                ModConfig.gUsuario = CLS_USUARIO.GetUsuarioByLogin_("LORVAVEX")
            End If
            ' Copies the chosen user to the global state of the PROCNASA library.
            LORVAVEX.PROCNASA.GLOBAL.gUsuario = ModConfig.gUsuario


            ' Exactly three values means the third is a single report argument for
            ' ParseParametros; otherwise the values are read by position.
            If params.Length = 3 Then
                ParseParametros(New String() {params(2)})
            Else
                ' Position 2 is the report number and positions 3 to 12 fill filterResponse01 to
                ' 10; further values are ignored. Example: {"u","p","40","A","B"} gives IDReporte
                ' 40, filter 1 "A" and filter 2 "B".
                For j = 2 To params.Length - 1
                    Select Case j
                        Case 2
                            IDReporte = params(j)
                        Case 3
                            filterResponse01 = params(j)
                        Case 4
                            filterResponse02 = params(j)
                        Case 5
                            filterResponse03 = params(j)
                        Case 6
                            filterResponse04 = params(j)
                        Case 7
                            filterResponse05 = params(j)
                        Case 8
                            filterResponse06 = params(j)
                        Case 9
                            filterResponse07 = params(j)
                        Case 10
                            filterResponse08 = params(j)
                        Case 11
                            filterResponse09 = params(j)
                        Case 12
                            filterResponse10 = params(j)
                    End Select
                Next
            End If

            ' Runs after argument parsing, so any non-empty session variable replaces the value
            ' taken from the command line.
            loadSessionVariables()

            ' A report number of 0 or less at this point ends the whole process after a warning.
            If IDReporte > 0 Then
                ' All ten slots are added, including Nothing ones, so each filter keeps its
                ' position in the list.
                Dim filters As New ArrayList

                filters.Add(filterResponse01)
                filters.Add(filterResponse02)
                filters.Add(filterResponse03)
                filters.Add(filterResponse04)
                filters.Add(filterResponse05)
                filters.Add(filterResponse06)
                filters.Add(filterResponse07)
                filters.Add(filterResponse08)
                filters.Add(filterResponse09)
                filters.Add(filterResponse10)

                Dim rptClass As New CLS_Report()
                rptClass.PerformReport(IDReporte, filters, sessionId)
                Exit Sub
            Else
                MessageBox.Show("No recibí el numero de reporte como parámetro", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End
            End If
            Exit Sub
        Else
            MessageBox.Show("No recibí como parámetro el número de reporte", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Accepts one argument, either a plain positive report number or an &amp;-separated list such
    ''' as "REPORTE=12&amp;NUM_DOC=5", or several values, the first being the report number; invalid
    ''' input shows a message and End terminates the process.
    ''' </summary>
    Private Sub ParseParametros(ByVal Args() As String)

        Try
            Parametros = Args

            If Parametros.Length = 1 Then
                If InStr(Parametros(0).Trim, "REPORTE=") > 0 Then
                    Dim Valores() As String
                    ' Tokens are matched case-insensitively anywhere in the token, and the number
                    ' is read from the ninth character on, just past the eight-character key, so
                    ' "REPORTE=12" gives 12.
                    Valores = Split(Parametros(0), "&")

                    If Not Valores Is Nothing AndAlso Valores.Length > 0 Then
                        For Each Valor As String In Valores
                            If InStr(Valor.Trim.ToUpper, "REPORTE=") > 0 Then
                                If IsNumeric(Mid(Valor.Trim, 9)) AndAlso CInt(Mid(Valor.Trim, 9)) > 0 Then
                                    IDReporte = CInt(Mid(Valor.Trim, 9))
                                Else
                                    MessageBox.Show("No se recibió el número de reporte correctamente: " & Valor, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End
                                End If
                            ElseIf InStr(Valor.Trim.ToUpper, "NUM_DOC=") > 0 Then
                                ' The same offset works here because "NUM_DOC=" is also eight
                                ' characters long.
                                If IsNumeric(Mid(Valor.Trim, 9)) AndAlso CInt(Mid(Valor.Trim, 9)) > 0 Then
                                    _Num_Doc = CInt(Mid(Valor.Trim, 9))
                                Else
                                    MessageBox.Show("No se recibió el número de reporte correctamente: " & Valor, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End
                                End If
                            End If

                        Next
                    Else
                        MessageBox.Show("No es posible recibir los parámetros para el reporte", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End
                    End If
                ElseIf IsNumeric(Args(0).Trim) AndAlso CInt(Args(0).Trim) > 0 Then
                    IDReporte = CInt(Args(0).Trim)
                Else
                    MessageBox.Show("No reconozco el parámetro " & Args(0).Trim, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End
                End If
            Else
                ' In the multi-value form the first value must convert to an integer; a failure is
                ' caught below and leaves IDReporte unchanged. A second value of "C" sets XMLBase,
                ' a positive number sets Num_doc.
                IDReporte = CInt(Args(0).Trim)

                If Args.Length > 1 AndAlso Args(1).Trim = "C" Then
                    XMLBase = True
                ElseIf Args.Length > 1 AndAlso IsNumeric(Args(1).Trim) AndAlso CInt(Args(1).Trim) > 0 Then
                    Num_doc = CInt(Args(1).Trim)
                Else
                    XMLBase = False
                End If
            End If
        Catch ex As Exception
            ' The error is shown with the failing method's name and then swallowed, so Main
            ' continues with whatever was already set.
            MessageBox.Show("Error en la función ParseParametros(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the report number, the ten filters and START_PROCESS from session sessionId, only when
    ''' vars.getSessionId() returns True; an empty value leaves the current field as it was.
    ''' </summary>
    Private Sub loadSessionVariables()

        Try

            Dim vars As New CoreFoundation.eBook.CLS_SESS_VARS(sessionId)

            If vars.getSessionId() Then

                Dim noExists As Boolean

                Dim varValue As String

                ' Every key is ModuleName plus a fixed suffix; only the length of the returned
                ' text decides whether the field is replaced.
                varValue = vars.getVar(ModuleName & "REPORT_ID", noExists)
                If varValue.Length > 0 Then
                    ' The string is converted implicitly; a value that is not an integer is caught
                    ' and ignored, keeping the previous report number.
                    Try : IDReporte = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP01", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse01 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP02", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse02 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP03", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse03 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP04", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse04 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP05", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse05 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP06", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse06 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP07", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse07 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP08", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse08 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP09", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse09 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "FILTER_RESP10", noExists)
                If varValue.Length > 0 Then
                    Try : filterResponse10 = varValue : Catch ex As Exception : End Try
                End If

                varValue = vars.getVar(ModuleName & "START_PROCESS", noExists)
                If varValue.Length > 0 Then
                    Try : startProcess = varValue : Catch ex As Exception : End Try
                End If

            End If

        Catch ex As Exception
            ' Any error stops the reads at that point; fields read before it keep their new values
            ' and Main still goes on to run the report.
            MessageBox.Show("Error en la función loadSessionVariables(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Module
#End Region

#Region "ModConfig"
Public Module ModConfig
    ''' <summary>
    ''' Starts as an empty CLS_USUARIO and is replaced in Main by the user found by login.
    ''' </summary>
    Public gUsuario As New LORVAVEX.PROCNASA.Classes.CLS_USUARIO()

End Module
#End Region
