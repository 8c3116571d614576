' Lists the training programs offered by the licence service that match programs installed
' locally, and lets the user either watch a row's video or switch the whole session into a
' training project. Load fetches both lists, keeps the matches for the grid, and wires the two
' hyperlink columns to StartTraining and LoadTrainingVideo, which both read the focused grid row.
' StartTraining asks the proxy for a new training project, logs the current user out, swaps the
' global CONFIG, prepares the project databases, then saves the configuration and licence locally
' and closes the form. LicenseServiceProxy must be set before the form loads, because Load calls
' it through the backing field. The load, export and preview handlers set bEnableEvents to False
' while they run, so overlapping clicks are ignored.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports DevExpress.XtraBars

Namespace ESTUDER
Public Class xESC240010
    ''' <summary>
    ''' Full list from the licence service. GridTrainingSatellites holds the subset bound to the grid.
    ''' </summary>
    Dim TrainingSatellitesInfo As List(Of CLS_TrainingSatelliteInfo)
    ''' <summary>
    ''' Filled once during Load and then bound as the grid's DataSource, so later changes to it show
    ''' up in the grid.
    ''' </summary>
    Dim GridTrainingSatellites As New List(Of CLS_TrainingSatelliteInfo)
    ''' <summary>
    ''' The caller assigns this through LicenseServiceProxy before showing the form. If it is
    ''' Nothing when Load runs, the call fails and the error goes to the catch's message box.
    ''' </summary>
    Private m_LicenseServiceProxy As CLS_LicenseServiceProxy
    Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy
        Get
            Return m_LicenseServiceProxy
        End Get
        Set(ByVal value As CLS_LicenseServiceProxy)
            m_LicenseServiceProxy = value
        End Set
    End Property

    Private Sub xESC240010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Both flags are cleared while loading and restored in Finally, even when the load fails.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                SetProgramMessage("Cargando...")
                Try
                    ' A Nothing result skips matching entirely and leads to the "install a program
                    ' first" warning.
                    TrainingSatellitesInfo = m_LicenseServiceProxy.GetTrainingSatellites
                    Dim SatelliteBal As New CLS_SatelliteBAL
                    Dim satellitesInfo As New List(Of CLS_SatelliteInfo)
                    satellitesInfo = SatelliteBal.GetSatellites
                    ' An empty local satellite list also ends at the warning, so the grid stays
                    ' unbound.
                    If satellitesInfo.Count >= 1 AndAlso TrainingSatellitesInfo IsNot Nothing Then
                        For Each trainingSatellite As CLS_TrainingSatelliteInfo In TrainingSatellitesInfo
                            For Each standardSatellite As CLS_SatelliteInfo In satellitesInfo
                                ' String.Compare without options is case-sensitive and
                                ' culture-aware, so codes differing only in case do not match.
                                If String.Compare(trainingSatellite.ProgramCode, standardSatellite.ProgramCode) = 0 Then
                                    GridTrainingSatellites.Add(trainingSatellite)
                                    ' Exit For adds each training satellite at most once, even if
                                    ' several installed satellites share its code. For example,
                                    ' with training codes A and B and installed codes A, A and C,
                                    ' only A is added.
                                    Exit For
                                End If
                            Next
                        Next
                        TrainingAreaGridControl.DataSource = GridTrainingSatellites
                        TrainingAreaGridView.BestFitColumns()

                        ' The handlers are attached only on the success path, so the hyperlinks do
                        ' nothing after a failed or empty load.
                        AddHandler TrainingRepositoryItemHyperLinkEdit.Click, AddressOf StartTraining
                        AddHandler VideoRepositoryItemHyperLinkEdit.Click, AddressOf LoadTrainingVideo
                    Else
                        MessageBox.Show("Para poder utilizar los programas de entrenamiento primero debe instalar algun programa predefinido.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                Catch ee As Exception
                    MessageBox.Show(ee.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        ' Skips the export if another guarded action is in progress.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            SetProgramMessage("Preparando para exportar información...")
            Try
                ' Exports whatever the grid currently shows, so filters and sorting applied in the
                ' view carry into the file.
                CLS_Excel.ExportAndOpenExcelFile(TrainingAreaGridControl)
            Catch ee As Exception
                MessageBox.Show(ee.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                SetProgramMessage("Obteniendo la vista preeliminar. Espere un momento por favor...")
                ' The preview is modal, so the cursor and flag stay set until it closes.
                TrainingAreaGridControl.ShowPrintPreview()
            Catch ee As Exception
                MessageBox.Show(String.Format("PreviewBarLargeButtonItem_ItemClick: {0}", ee.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Works on the focused row and takes no parameters, so the click has to land on a row that the
    ''' grid has already focused.
    ''' </summary>
    Private Sub StartTraining()
        Try
            ' The row's required version is checked against the fixed literal. A row value of
            ' "6.0" is greater, so the user is offered the download page instead. A blank or
            ' malformed value makes New Version throw, and the outer catch shows the error.
            If New Version(CStr(TrainingAreaGridView.GetFocusedRowCellValue(TrainingVersionGridColumn))) > New Version("5.2.7.5") Then
                If MessageBox.Show(String.Format("La version de su sistema {0}  esta desactualizada, desea descargar la ultima version de minetra?", "5.2.7.5"), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim videos As New MINETRA.WinForms.xVideos
                    videos.Text = "Minetra|Descargas"
                    videos.Url = "http://www.vendor.example/Extranet/"
                    videos.ShowDialog()
                End If
            Else

                ' DoEvents lets the panel paint before the slow service and database calls block
                ' the UI thread.
                TrainingProgressPanel.Visible = True
                Application.DoEvents()

                'Crea el proyecto de entrenamiento
                Dim project As New CLS_Project
                ' The cell value is converted implicitly to Integer, so a non-numeric cell throws
                ' here.
                Dim projectId As Integer = TrainingAreaGridView.GetFocusedRowCellValue(TrainingProjectGridColumn)
                Dim trainingProjectCode As Integer = LicenseServiceProxy.CreateTrainingProject(projectId, LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial)
                ' A negative code means creation failed, and then nothing else happens. The
                ' Finally still hides the panel.
                If trainingProjectCode >= 0 Then

                    'Obtiene la informacion del proyecto de entrenamiento creado
                    Dim trainingProject As New CLS_ProjectInfo
                    trainingProject = LicenseServiceProxy.GetProject(trainingProjectCode)

                    ' Both values are captured before CONFIG is replaced. projectCode is what
                    ' UpdateTrainingProject receives, and previousConfig is restored if the
                    ' connection check fails.
                    Dim projectCode As Integer = LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode
                    Dim previousConfig As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 = LORVAVEX.PROCNASA.GLOBAL.CONFIG
                    ' UserExits and the logout entry run against the configuration that is still
                    ' active, so both apply to the project being left.
                    UserExits(LORVAVEX.PROCNASA.GLOBAL.gUsuario, LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString)
                    Dim registroBitacora As New CLS_Bitacora
                    registroBitacora.PushBitacora(LORVAVEX.PROCNASA.GLOBAL.gUsuario.ID, CLS_BitacoraInfo.eType.LOG_OUT, "SALIDA DEL SISTEMA")
                    ' From here on, every CONFIG connection string points at the training project.
                    LORVAVEX.PROCNASA.GLOBAL.CONFIG = project.GetConnectionStringsObject(trainingProject)

                    ' If the databases cannot be reached, CONFIG goes back to the project that was
                    ' open and the user is told.
                    Dim bOk As Boolean = project.VerifyConnectionToProjectDatabases(trainingProject)
                    If bOk Then
                        ' The current login is copied into the training project as an admin, with
                        ' its menus activated, only when it does not already exist there. Repeat
                        ' visits therefore do not duplicate the user.
                        If Not LORVAVEX.PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Password, LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString) Then
                            Dim UserBal As New CLS_User
                            UserBal.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString
                            UserBal.CreateAdminUser(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Nombre, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Correo, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Password)
                            Dim activateMenusBal As New CLS_MenuPermitions
                            activateMenusBal.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                            activateMenusBal.ActivateMenuForUser(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)
                        End If

                        'Verifica la versión del sistema vs la versión de la base de datos
                        Dim oProductInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo
                        Dim productBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
                        productBAL.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                        oProductInfo = productBAL.GetEntityObject
                        ' An empty stored version is read as "0.0" so that Version does not throw.
                        ' The upgrade is offered only when the stored version is lower than the
                        ' version the code expects.
                        If New Version(If(oProductInfo.EstuderVersion = "", "0.0", oProductInfo.EstuderVersion)) < New Version(MINETRA.Chk_Net.BusinessLayer.CLS_Project.DatabaseVersion) Then
                            If MessageBox.Show(String.Format("Su versión [{0}] difiere " &
                                       "de la versión de la base de datos [{1}]. Es importante que se actualice su base de datos " &
                                       "para poder garantizar el correcto funcionamiento del sistema. {2}{2} ¿Confirma que desea actualizar la base de datos del proyecto?.", "5.2.7.5", oProductInfo.EstuderVersion, vbCrLf),
                            "Pregunta",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                                Dim fProject As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
                                ' The progress form is bound to fProject.ProgressTable, which is
                                ' updated while VerifyProjectDatabases runs. Using disposes the
                                ' form even if the upgrade throws.
                                Using xfrm As New MINETRA.WinForms.xFrmProgress(fProject.ProgressTable)
                                    xfrm.ProgressBarControl1.Properties.Maximum = 11
                                    xfrm.Show()
                                    Application.DoEvents()
                                    'Actualizamos la base de datos
                                    fProject.VerifyProjectDatabases(trainingProject)

                                    xfrm.Close()
                                End Using
                            End If
                        End If

                        'Guarda la informacion del nuevo proyecto
                        Dim clientConfigBal As New CLS_ClientConfiguration
                        clientConfigBal.UpdateTrainingProject(projectCode)
                        SetProgramMessage("Replicando la informacion de licenciamiento a la base de datos local...")
                        ' The schema is loaded before Save, and Read runs after it, so the legacy
                        ' CONN_STRING fields below are filled from the values just persisted.
                        LORVAVEX.PROCNASA.GLOBAL.CONFIG.LoadXMLSchema()
                        LORVAVEX.PROCNASA.GLOBAL.CONFIG.Save()
                        LORVAVEX.PROCNASA.GLOBAL.CONFIG.Read()
                        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString
                        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                        ' The login entry is written only after CONFIG points at the training
                        ' project, pairing it with the earlier logout.
                        registroBitacora.PushBitacora(LORVAVEX.PROCNASA.GLOBAL.gUsuario.ID, CLS_BitacoraInfo.eType.Entrada, "ENTRA AL SISTEMA")
                        Dim license As CLS_LicenseInfo = LicenseServiceProxy.GetLicense(LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial)
                        project.SaveLicenseToLocalServer(trainingProject, license)
                        ' The form closes only on full success. Any exception before this point
                        ' leaves it open with CONFIG already switched.
                        Close()
                    Else
                        ' Restores the configuration object captured earlier. The logout done by
                        ' UserExits is not reversed.
                        LORVAVEX.PROCNASA.GLOBAL.CONFIG = previousConfig
                        MessageBox.Show("No es posible conectarse a las bases de datos del proyecto de entrenamiento.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If

            End If

        Catch ee As Exception
            MessageBox.Show(ee.Message)
        Finally
            ' Runs on every path, including the download prompt and a failed project creation.
            TrainingProgressPanel.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the focused row's video link in a modal browser window. Unlike the other handlers, it
    ''' does not touch bEnableEvents.
    ''' </summary>
    Private Sub LoadTrainingVideo()
        Try
            Me.Cursor = Cursors.WaitCursor
            SetProgramMessage("Cargando Página web...")
            Dim videos As New MINETRA.WinForms.xVideos
            videos.Text = "Canal de Facturak"
            ' The display text is used as the URL, so an empty cell opens the window with an empty
            ' address.
            videos.Url = TrainingAreaGridView.GetFocusedRowCellDisplayText(TrainingVideoGridColumn)
            videos.ShowDialog()
        Catch ee As Exception
            MessageBox.Show(ee.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
End Namespace
