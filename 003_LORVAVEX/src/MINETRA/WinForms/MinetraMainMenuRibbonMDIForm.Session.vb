Namespace MINETRA.WinForms
    Partial Public Class MinetraMainMenuRibbonMDIForm

        ''' <summary>
        ''' Runs before the deriving window's Load: with nobody signed in yet (no directory login at
        ''' the start) the login dialog asks for the user. A failed or cancelled login closes the
        ''' window, and the deriving window's handlers do nothing meanwhile (bEnableEvents off).
        ''' </summary>
        Private Sub MinetraMainMenuRibbonMDIForm_Load(sender As Object, e As EventArgs) Handles Me.Load
            If PROCNASA.GLOBAL.gUsuario IsNot Nothing Then Return
            If (New ABCP.Classes.CLS_User).Login(Nothing, Me, False, Nothing, "") Then
                RecognizeUser()
            Else
                bEnableEvents = False
                BeginInvoke(New MethodInvoker(AddressOf Close))
            End If
        End Sub

        ''' <summary>
        ''' F9: project or licence selection. The project switch is the deriving window's own
        ''' (ExecuteProjectSwitchForm, reached late-bound: this base does not know that window); the
        ''' licence is asked for by its serial number from the licence service and stored in the project.
        ''' </summary>
        Public Sub PerformProjectOrLicenseSelection()
            Select Case MessageBox.Show($"¿Qué desea seleccionar?{vbCrLf}{vbCrLf}Sí: otro proyecto.{vbCrLf}No: otra licencia.",
                                        "Proyecto o licencia", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    CallByName(Me, "ExecuteProjectSwitchForm", CallType.Method)
                Case DialogResult.No
                    PerformLicenseSelection()
            End Select
        End Sub

        Private Sub PerformLicenseSelection()
            Dim config As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG
            Dim serial As String = InputBox("Número de serie de la licencia:", "Selección de licencia", config.LicenseSerial).Trim
            If serial = "" Then Return
            Try
                Dim LicenseService As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                LicenseService.LicenseServiceActive()
                Dim License As CoreFoundation.Chk_Net.EntityObjects.CLS_LicenseInfo = LicenseService.GetLicense(serial)
                Dim Project As New CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo With {.Id = config.ProjectCode, .Name = config.ProjectName}
                Call (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).SaveLicenseToLocalServer(Project, License)
                config.LicenseSerial = serial
                config.Save()
                MessageBox.Show("Licencia seleccionada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show($"No fue posible seleccionar la licencia: {ex.Message}", "Licenciamiento", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ''' <summary>About: program, version, user and project.</summary>
        Public Sub PerformAboutUs()
            Dim Program As Reflection.AssemblyName = Me.GetType.Assembly.GetName
            Dim User As PROCNASA.Classes.CLS_USUARIO = PROCNASA.GLOBAL.gUsuario
            Dim Config As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG
            MessageBox.Show($"{Program.Name}{vbCrLf}Versión {Program.Version}{vbCrLf}{vbCrLf}" &
                            $"Usuario: {If(User Is Nothing, "", $"{User.Login} - {User.Nombre}")}{vbCrLf}" &
                            $"Proyecto: {If(Config Is Nothing, "", $"{Config.ProjectCode} - {Config.ProjectName}")}",
                            "Acerca de este programa", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class
End Namespace
