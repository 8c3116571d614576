Imports System.IO

Namespace My
Partial Friend Class MyApplication

	''' <summary>
	''' Application-level handlers for a WinForms program. Startup shows a splash form, may relaunch
	''' the program from another executable named in a file given on the command line, and loads
	''' project and corporate configuration into shared global objects. It then checks database
	''' access, validates the license locally and, if needed, against a server, and loads general
	''' settings and customization. It can also log the user in through Active Directory. Most
	''' failures either end the process at once or cancel startup. Separate handlers warn when the
	''' network is lost and report unhandled exceptions.
	''' </summary>
	Private callBack As LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack

	Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
		' Only loss of the network is reported; when the network comes back, nothing is shown.
		If Not e.IsNetworkAvailable Then 'e.IsNetworkAvailable should be True, unless the network is not available. 
			MessageBox.Show("Cambió el estado de la red. La aplicación puede funcionar de forma incorrecta.")
		End If
	End Sub

	Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
		Dim requiredupdate As String = ""
		Dim updates As String = ""
		Dim daysuntilexp As Integer
		Dim SPLASH As LORVAVEX.MINETRA.WinForms.SP100011
		Dim errorReturning As Integer
		Try
			SPLASH = New LORVAVEX.MINETRA.WinForms.SP100011
			SPLASH.Show()
			' DoEvents lets the splash paint before the blocking work that follows; each later
			' label change repeats this.
			My.Application.DoEvents()

			' Hay que cambiar de carpeta y reinicar la aplicacion con la carpeta en la que se encuentre el acceso directo???
			If NeedChangeInstance(e) Then
				' Cancelling is needed because NeedChangeInstance has already started the other
				' executable, so this instance must not show its main form.
				e.Cancel = True
				Return
			End If

			SPLASH.lblInfo.Text = "Leyendo Configuracion..."
			My.Application.DoEvents()

			'read the Project Configuracion Data
			LORVAVEX.PROCNASA.GLOBAL.CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99("Lorvavex", Environment.CurrentDirectory)
			' The configuration is read from Environment.CurrentDirectory, which
			' NeedChangeInstance may just have changed. The connection-string copies below depend
			' on the values read here.
			LORVAVEX.PROCNASA.GLOBAL.CONFIG.Read()

			' Debido a que el estado del proyecto se maneja sobre la misma base de datos que se utiliza para la conexion
			' se puede sobre escribir ya que leyo el estado actual del proyecto (GLOBAL.CONFIG.ProjectStatus).
			' Es decir, no se cambian ni se actualizan los datos de conexion 
			LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
			LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString
			LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString


			'***************************************************************************************************
			If LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP Is Nothing OrElse String.IsNullOrWhiteSpace(LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraDataBase) Then
				' A corporate configuration already held globally with a non-blank database name
				' is kept; otherwise it is created and read.
				LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP = New LORVAVEX.PROCNASA.BusinessLayer.CLS_ConfigCorp("MinetraCorp")
				LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.Read()
			End If
			'*************************************************************************************
			' ********************* FROM THE MOMENT WE HAVE CONFIGURATION TO ACCESS BASE DATA ****
			'*************************************************************************************

			SPLASH.lblInfo.Text = "Probando conexiones..."
			My.Application.DoEvents()


			' An empty project name stops startup. The splash is removed first, the network check
			' runs, and End terminates the process without the usual shutdown events.
			If LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectName = "" Then
				SPLASH.Dispose()
				Dim Chk_net As New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
				Chk_net.ExecuteChkNet()
				End
			End If

			' End after the warning quits at once, so no later step runs without database access.
			If Not LORVAVEX.ESTUDER.MOD_FUNCIONES.validateDataBase_() Then
				SPLASH.Dispose()
				MessageBox.Show("El sistema no puede conectarse a las base de datos. " + Chr(13) + Chr(10) + "Favor de revisar su conexión.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				End
			End If


			SPLASH.lblInfo.Text = "Obteniendo información de Licencia..."
			My.Application.DoEvents()
			' The license is read through CONN_STRING_BOOK, which a few lines above was set from
			' SystemConnectionString.
			Dim license As New LORVAVEX.PROCNASA.Classes.CLS_LIC_LOCAL With
			{
				.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK
			}
			' On a failed read the user sees the warning, then the network check runs before the
			' process ends.
			If Not license.ReadLicInfo(LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseObjectId) Then
				SPLASH.Dispose()
				MessageBox.Show("El sistema no puede leer información de licenciamiento. ", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Dim Chk_net As New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
				Chk_net.ExecuteChkNet()
				End
			End If

			' The serial is stored only when isLibrary is not "1", while the isLibrary flag itself
			' is always copied.
			If license.isLibrary <> "1" Then
				LORVAVEX.ESTUDER.GLOBAL.gLicenseSerial = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial
			End If

			LORVAVEX.ESTUDER.GLOBAL.gIsLicenseLibrary = license.isLibrary

			SPLASH.lblInfo.Text = "Se obtuvo información de Licencia..."
			My.Application.DoEvents()

			'********************************************************************
			'   Valida la fecha de la licencia (leyendola dentro del sistema !
			'********************************************************************

			errorReturning = license.ValidateLicInfo()
			' A local result of 0 skips the server check entirely; any value of 1 or more goes to
			' the server.
			If errorReturning >= 1 Then

				SPLASH.lblInfo.Text = "Validando Licencia en Servidor Maestro"
				My.Application.DoEvents()
				'********************************************************************
				'   Valida la fecha de la licencia (leyendola en servidor !
				'********************************************************************

				Dim resp As Integer = LORVAVEX.PROCNASA.Classes.CLS_LIC_LOCAL.LicenciaValida(LORVAVEX.PROCNASA.GLOBAL.CONFIG, LORVAVEX.ESTUDER.GLOBAL.gSISTEMA, CInt(LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode), requiredupdate, updates, daysuntilexp)
				' Server results 0 and 4 are accepted. Otherwise, a local result of 1 or 2 only
				' shows the updates warning and startup continues. Any other local result, for
				' example 3, shows the six-month message and ends the process.
				If Not (resp = 0 Or resp = 4) Then
					SPLASH.Dispose()
					If errorReturning = 1 Or errorReturning = 2 Then
						MessageBox.Show("Hay actualizaciones del sistema disponibles. Favor de usar el sistema en una estación con acceso a Internet.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Else
						MessageBox.Show("Han pasado mas de 6 meses desde su ultima actualización. Favor de usar el sistema en una estación con acceso a Internet.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						Dim Chk_net As New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
						Chk_net.ExecuteChkNet()
						End
					End If
				End If
			End If


			SPLASH.lblInfo.Text = "Obteniendo Información General..."
			My.Application.DoEvents()

			'********************************************************************
			'   Obtine la Configuracion del sistema (BD de Desarrollo)
			'********************************************************************

			If Not LORVAVEX.ESTUDER.MOD_FUNCIONES.GetConfiguracionGeneral() Then
				' No message is shown here before ending.
				SPLASH.Dispose()
				End
			End If


			'*****************************************************************************
			' At this moment the application has been initializad sfather database
			' end client configuration and general setting form Development database
			'*****************************************************************************

			LORVAVEX.PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = LORVAVEX.ESTUDER.GLOBAL.gSISTEMA

			Dim estuderConfig As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()
			If estuderConfig IsNot Nothing Then
				' Customization is created on first need. Each value is overwritten only when the
				' stored one is non-empty, so existing values survive blanks.
				If LORVAVEX.PROCNASA.GLOBAL.Customization Is Nothing Then LORVAVEX.PROCNASA.GLOBAL.Customization = New CLS_Customization()

				If Not String.IsNullOrEmpty(estuderConfig.CultureFormat) Then
					LORVAVEX.PROCNASA.GLOBAL.Customization.CultureFormat = estuderConfig.CultureFormat
				End If

				If Not String.IsNullOrEmpty(estuderConfig.Theme) Then
					LORVAVEX.PROCNASA.GLOBAL.Customization.Theme = estuderConfig.Theme
				End If
			End If

			If e.CommandLine.Count > 0 Then
				' This inner Try ends the process with Environment.Exit(0) on any login failure,
				' instead of falling through to the outer handler that cancels startup.
				Try
					If e.CommandLine.Contains("[ACTIVE_DIRECTORY_LOGIN]") Then
						If SPLASH IsNot Nothing Then
							SPLASH.lblInfo.Text = "Iniciando sesión de usuario de Active Directory..."
						End If

						If Not File.Exists("ActiveDirectory.login") Then
							' AppendText creates the empty marker file in the current directory,
							' and Close releases its handle right away.
							File.AppendText("ActiveDirectory.login").Close()
						End If

						Dim user As LORVAVEX.PROCNASA.EntityObjects.CLS_ADUser_Info = LORVAVEX.PROCNASA.BusinessLayer.CLS_ActiveDirectory.GetCurrentUser()
						If user Is Nothing Then Throw New Exception("No fue posible obtener la información del usuario de Active Directory.")

						' The global user is found by the directory GUID; a Nothing result means
						' no matching user exists.
						LORVAVEX.PROCNASA.GLOBAL.gUsuario = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetUsuarioByActiveDirectoryGUID_(user.Guid)
						If LORVAVEX.PROCNASA.GLOBAL.gUsuario Is Nothing Then Throw New Exception(String.Format("No se encontró al usuario <{0}> en MINETRA, favor de notificar al administrador.", user.Name))

						' The Boolean result of ExistUsuario_ is not used here.
						LORVAVEX.PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Password)
					End If
				Catch ex As Exception
					MessageBox.Show(ex.Message, "LOGIN POR ACTIVE DIRECTORY", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Environment.Exit(0)
				End Try
			End If

			SPLASH.lblInfo.Text = "Obteniendo imagen de fondo..."
			My.Application.DoEvents()

			' The splash is disposed before the main form appears; the Catch below disposes it
			' again on failure.
			SPLASH.Dispose()

		Catch ex As Exception
			' Any other startup error is shown with a "Main :" prefix, and startup is cancelled
			' rather than ended.
			MessageBox.Show(String.Format("Main : {0}", ex.Message))
			If SPLASH IsNot Nothing Then SPLASH.Dispose()
			e.Cancel = True
		End Try
	End Sub

	''' <summary>
	''' For arguments such as "proj.cfg" [ACTIVE_DIRECTORY_LOGIN], the parameter becomes proj.cfg.
	''' If that file exists and its first line names a different executable, that program is started
	''' with "proj.cfg" [ACTIVE_DIRECTORY_LOGIN] in the file's folder, and True is returned.
	''' Otherwise the current directory is switched to the file's folder and False is returned.
	''' </summary>
	Private Shared Function NeedChangeInstance(e As ApplicationServices.StartupEventArgs) As Boolean
		Dim needToChange As Boolean = False

		If e.CommandLine.Count = 0 Then
			needToChange = False
		Else
			' Joining with spaces rebuilds a path that was split into several arguments at its
			' spaces.
			Dim parameterAux As String = String.Join(" ", e.CommandLine)
			Dim parameter As String = parameterAux.Replace("""", "").Replace("[ACTIVE_DIRECTORY_LOGIN]", "").Trim()

			If String.IsNullOrEmpty(parameter) Then
				needToChange = False
			Else
				Dim parameterFile As FileInfo = New FileInfo(parameter)

				If parameterFile.Exists Then
					' An empty file gives no first line, so no relaunch happens.
					Dim firstLine As String = File.ReadLines(parameterFile.FullName)?(0)

					' String.Equals is ordinal and case-sensitive, so a path differing only in
					' letter case still causes a relaunch.
					If Not String.IsNullOrEmpty(firstLine) AndAlso Not System.Windows.Forms.Application.ExecutablePath.Equals(firstLine) Then
						Dim args As String = String.Format("""{0}""", parameter) & IIf(e.CommandLine.Contains("[ACTIVE_DIRECTORY_LOGIN]"), " [ACTIVE_DIRECTORY_LOGIN]", "")

						Dim newProcess As Process = New Process With
						{
							.StartInfo = New ProcessStartInfo With
							{
								.FileName = firstLine,
								.Arguments = args,
								.WorkingDirectory = parameterFile.DirectoryName
							}
						}
						newProcess.Start()

						needToChange = True
						Return needToChange
					End If
				End If

				' This also runs when the file does not exist. A relative path resolves against
				' the current directory, so only an absolute or differently placed path changes
				' where configuration is later read.
				If Not Environment.CurrentDirectory.Equals(parameterFile.DirectoryName) Then
					Environment.CurrentDirectory = parameterFile.DirectoryName
				End If
			End If
		End If

		Return needToChange
	End Function

	Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
		' Only the message and stack trace are shown; this handler does not set ExitApplication.
		MessageBox.Show(String.Format("EstuderUnhandledException: {0}{1}{2}", e.Exception.Message, vbCrLf, e.Exception.StackTrace))
	End Sub

End Class
End Namespace
