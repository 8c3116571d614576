Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace ESTUDER
    ''' <summary>
    ''' Runs a menu option by its action type (MOD_ACTION_TYPESx), the TIPO02 of its option file (dbDBFILE01).
    ''' ARCHIVO01 holds the option's object: the name of the stored file (WORD, EXCEL, ARCHIVO), the program (EXE),
    ''' the address (WEB), or the key the F4 help chose (the report of REPORTE and ERPT, the book of CALCS, the task
    ''' list of LISTA). PARAM01 holds its parameters: the program's arguments (EXE, ERPT) or, for IMPORTAR and the
    ''' other types, the eBOOK form that runs it.
    ''' </summary>
    Public Class CLS_EXEC_MENU_OPTIONS
        ''' <summary>The report runner, beside this program unless the type's RUTA02 (dbDBEXEC02) names another.</summary>
        Public Const ReportsProgram As String = "EjecutaReportes.exe"

        ''' <summary>The main window the option is run for; the forms an option opens are its MDI children.</summary>
        Public Property ParentForm As Form

        ''' <summary>Why the last option did not run ("" when it ran).</summary>
        Public Property LastError As String = ""

        ''' <summary>
        ''' Runs the option for the signed-in user (gUsuario), who must have its permission. Mode 1 (the main
        ''' window) tells the user why an option cannot run; Mode 0 (a task list step) only keeps it in LastError.
        ''' Flag 1 waits for a started program to end and takes a nonzero exit code as a failure. StepVars are
        ''' session variables given by a task list step (e.g. CALCS.FORMULA1), written over the option's own.
        ''' Returns 0 when the option ran, -1 when it did not.
        ''' </summary>
        Public Function ExecuteOptionMenu(ByVal MenuOption As CLS_MenuOptionInfo, ByVal Mode As Integer, ByVal Flag As Integer,
                                          Optional ByVal StepVars As IDictionary(Of String, String) = Nothing) As Integer
            LastError = ""
            Try
                Dim title As String = MenuOption.ShortDescription
                Dim dtOptions As DataTable = CLS_ITEMS.GetItemOptions_(MenuOption.MenuId, False)
                Dim row As DataRow = Nothing
                If dtOptions IsNot Nothing Then
                    row = dtOptions.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) CInt(r("ID")) = MenuOption.Id)
                End If
                If row Is Nothing Then Return Fail(Mode, $"La opción {title} no tiene configurado qué ejecutar.")
                If Not HasPermission(MenuOption.MenuId) Then Return Fail(Mode, $"No tiene permiso para ejecutar la opción {title}.")

                Dim actionType As String = Text(row("TIPO02")).ToUpper
                Dim target As String = Text(row("ARCHIVO01"))
                Dim parameters As String = Text(row("PARAM01"))
                Dim key As Integer
                If {OLD_REPORT, REPORT, CALCS, TASK_LIST}.Contains(actionType) AndAlso Not Integer.TryParse(target, key) Then
                    Return Fail(Mode, $"La opción {title} ({actionType}) no indica qué {If(actionType = CALCS, "book", If(actionType = TASK_LIST, "lista de tareas", "reporte"))} ejecutar.")
                End If

                Select Case actionType
                    Case WORD, EXCEL, FILE
                        Dim stored As String = MOD_FUNCIONES.saveFile(MenuOption.MenuId)
                        If stored = "" Then Return Fail(Mode, $"La opción {title} no tiene un archivo guardado.")
                        Return OpenDocument(stored, Mode)
                    Case EXE
                        If target = "" OrElse (Path.IsPathRooted(target) AndAlso Not System.IO.File.Exists(target)) Then
                            Return Fail(Mode, $"No se encuentra el programa {target} de la opción {title}.")
                        End If
                        Return RunProgram(target, parameters, Mode, Flag)
                    Case WEB
                        If target = "" Then Return Fail(Mode, $"La opción {title} no tiene una dirección web.")
                        ShowChild(New MINETRA.WinForms.xVideos With {.Text = title, .Url = target})
                    Case REPORT
                        Dim vars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{REPORT & ".REPORT_ID", target}}
                        Return RunProgram(ReportsPath(row), "SESSIONID=" & CLS_SESS_VARS.newSession(Merge(vars, StepVars)), Mode, Flag)
                    Case OLD_REPORT
                        Dim user As PROCNASA.Classes.CLS_USUARIO = PROCNASA.GLOBAL.gUsuario
                        Return RunProgram(ReportsPath(row), $"{Quote(user.Login)} {Quote(user.Password)} {key} {parameters}".TrimEnd, Mode, Flag)
                    Case CALCS
                        Dim vars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{CALCS & ".BOOK_ID", target}}
                        Dim recalculation As New eBOOK.EP150010 With {.SessionId = CLS_SESS_VARS.newSession(Merge(vars, StepVars)).ToString}
                        ' Its Load recalculates the book of the session and closes the form; it stays open only
                        ' when the book does not exist.
                        ShowChild(recalculation)
                        If Not recalculation.IsDisposed Then
                            recalculation.Close()
                            Return Fail(Mode, $"No existe el book {target} de la opción {title}.")
                        End If
                    Case TASK_LIST
                        ShowChild(New xESP270010 With {.TaskListId = key})
                    Case Else
                        Dim formType As Type = Nothing
                        If parameters <> "" Then formType = GetType(CLS_EXEC_MENU_OPTIONS).Assembly.GetType("LORVAVEX.eBOOK." & parameters, False, True)
                        If formType Is Nothing OrElse Not GetType(Form).IsAssignableFrom(formType) OrElse formType.GetConstructor(Type.EmptyTypes) Is Nothing Then
                            Return Fail(Mode, $"La opción {title} es de tipo {actionType}{If(parameters = "", "", " (" & parameters & ")")}, que no está disponible en esta versión del programa.")
                        End If
                        ShowChild(CType(Activator.CreateInstance(formType), Form))
                End Select
                Return 0
            Catch ex As Exception
                Return Fail(Mode, $"ExecuteOptionMenu: {ex.Message}")
            End Try
        End Function

        Private Function Fail(ByVal Mode As Integer, ByVal message As String) As Integer
            LastError = message
            If Mode = 1 Then MessageBox.Show(message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End Function

        ''' <summary>The user's own, position or group permission for the menu item, as the main window's menu grants it.</summary>
        Private Shared Function HasPermission(ByVal menuId As Integer) As Boolean
            Dim user As PROCNASA.Classes.CLS_USUARIO = PROCNASA.GLOBAL.gUsuario
            If user Is Nothing Then Return False
            Dim permission As DataRow = (New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MenuPermitions).GetAllUserPermitionsV2(user.Iniciales, user.PositionCode, user.GroupCode).Rows.Find(menuId)
            Return permission IsNot Nothing AndAlso (CBool(permission("Permiso")) OrElse CBool(permission("Permiso2")) OrElse CBool(permission("Permiso3")))
        End Function

        Private Shared Function Text(ByVal value As Object) As String
            Return If(IsDBNull(value), "", value.ToString.Trim)
        End Function

        Private Shared Function Quote(ByVal value As String) As String
            Return """" & If(value, "").Replace("""", "\""") & """"
        End Function

        Private Shared Function Merge(ByVal vars As Dictionary(Of String, String), ByVal StepVars As IDictionary(Of String, String)) As Dictionary(Of String, String)
            If StepVars IsNot Nothing Then
                For Each pair As KeyValuePair(Of String, String) In StepVars
                    vars(pair.Key) = pair.Value
                Next
            End If
            Return vars
        End Function

        Private Shared ReadOnly Property IsUnix As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Unix OrElse Environment.OSVersion.Platform = PlatformID.MacOSX
            End Get
        End Property

        Private Shared Function ReportsPath(ByVal row As DataRow) As String
            Dim folder As String = Path.GetDirectoryName(GetType(CLS_EXEC_MENU_OPTIONS).Assembly.Location)
            Dim program As String = Text(row("RUTA02"))
            Return Path.Combine(folder, If(program = "", ReportsProgram, program))
        End Function

        ''' <summary>Opens the file in the program the system gives its kind; outside Windows that is xdg-open.</summary>
        Private Function OpenDocument(ByVal fileName As String, ByVal Mode As Integer) As Integer
            Try
                If IsUnix Then
                    ' The program's paths may hold backslashes (MONO_IOMAP); the opener gets the real path.
                    fileName = fileName.Replace("\"c, "/"c)
                    Process.Start(New ProcessStartInfo("xdg-open", Quote(fileName)) With {.UseShellExecute = False}).Dispose()
                Else
                    Process.Start(New ProcessStartInfo(fileName) With {.UseShellExecute = True})?.Dispose()
                End If
                Return 0
            Catch ex As Exception
                Return Fail(Mode, $"No fue posible abrir {fileName}: {ex.Message}{If(IsUnix, " (los archivos se abren con xdg-open, del paquete xdg-utils)", "")}")
            End Try
        End Function

        ''' <summary>
        ''' Starts the program in the folder of the project configuration (where the suite's programs read it);
        ''' outside Windows an .exe runs on mono. With Flag 1 waits for it to end.
        ''' </summary>
        Private Function RunProgram(ByVal program As String, ByVal arguments As String, ByVal Mode As Integer, ByVal Flag As Integer) As Integer
            Dim info As New ProcessStartInfo With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(PROCNASA.GLOBAL.CONFIG.FileName)}
            If IsUnix AndAlso program.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
                info.FileName = "mono"
                info.Arguments = Quote(program) & If(arguments = "", "", " " & arguments)
            Else
                info.FileName = program
                info.Arguments = arguments
            End If
            Try
                Using started As Process = Process.Start(info)
                    If Flag = 1 Then
                        Do Until started.WaitForExit(200)
                            Application.DoEvents()
                        Loop
                        If started.ExitCode <> 0 Then Return Fail(Mode, $"{Path.GetFileName(program)} terminó con el código {started.ExitCode}.")
                    End If
                End Using
                Return 0
            Catch ex As Exception
                Return Fail(Mode, $"No fue posible iniciar {program}: {ex.Message}")
            End Try
        End Function

        Private Sub ShowChild(ByVal child As Form)
            If ParentForm IsNot Nothing AndAlso ParentForm.IsMdiContainer Then child.MdiParent = ParentForm
            child.Show()
        End Sub
    End Class
End Namespace
