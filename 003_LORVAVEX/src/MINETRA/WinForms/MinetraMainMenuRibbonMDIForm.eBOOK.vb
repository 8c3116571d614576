Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace MINETRA.WinForms
    Partial Public Class MinetraMainMenuRibbonMDIForm

        ''' <summary>
        ''' Runs the menu entry optionCode of the eBOOK administration menu (xEBM100012); optionName
        ''' is the handler that asks. The entry is logged in the bitácora, then the form of this
        ''' program the code stands for opens: the eBOOK forms as windows of this one (the two book
        ''' updates as its dialogs), the forms of the main window's keys as they do there. A code whose
        ''' form is not part of this program is told to the user.
        ''' </summary>
        Public Sub PerformOption(ByVal optionName As String, ByVal optionCode As String)
            If Not bEnableEvents Then Return
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Dim Bitacora As New CLS_Bitacora
                Bitacora.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, CLS_BitacoraInfo.eType.Opcion, $"Entra a Opcion eBOOK: {optionCode} ({optionName})")

                Select Case optionCode
                    Case "DC"
                        ShowOptionForm(New Global.LORVAVEX.eBOOK.frmExcelImportTrad)
                    Case "ABAB"
                        ShowOptionForm(New Global.LORVAVEX.eBOOK.frmFileVirtualBook)
                    Case "DD", "DF"
                        ' Shown as dialogs: their Salir buttons close them by their DialogResult (Cancel).
                        Using UpdateForm As Form = If(optionCode = "DD", CType(New Global.LORVAVEX.eBOOK.frmUpdateExcel, Form), New Global.LORVAVEX.eBOOK.frmUpdateBookFromBook)
                            UpdateForm.ShowDialog(Me)
                        End Using
                    Case "DG"
                        ShowOptionForm(New Global.LORVAVEX.eBOOK.EP150010)
                    Case "EA"
                        ShowOptionForm(New Global.LORVAVEX.eBOOK.frmConsolidation)
                    Case "AG"
                        ' Configuración General: the F5 general configuration.
                        PerformEstuderGeneralConfiguration()
                    Case "UA"
                        ' Configuración de Usuarios: the F8 users.
                        PerformABCPForm()
                    Case "FB"
                        ' Permisos de Menú (Usuario): the F2 menu permissions of a user.
                        PerformMenuPermitionForm(Global.LORVAVEX.ESTUDER.xESC100015.PermitionMode.Usuario)
                    Case "FC"
                        ' Permisos Menú (Grupos): the F2 menu permissions of a group.
                        PerformMenuPermitionForm(Global.LORVAVEX.ESTUDER.xESC100015.PermitionMode.Grupo)
                    Case "FD"
                        ' Permisos Menú (Puesto): the F2 menu permissions of a position.
                        PerformMenuPermitionForm(Global.LORVAVEX.ESTUDER.xESC100015.PermitionMode.Puesto)
                    Case "ABN"
                        ' Configuración Menús Visuales: the Ctrl+R ribbon configuration.
                        PerformRibbonConfigurationForm()
                    Case "ABI"
                        ' Configuración de Agendas: the Alt+A schedule.
                        PerformScheduleForm()
                    Case "GAL", "FA"
                        ' Actualizar Menús de Proyecto and Menú de Opciones: the F12 menu configuration.
                        Using MenuConfigForm As New Global.LORVAVEX.ESTUDER.xESC100013
                            MenuConfigForm.ShowDialog()
                        End Using
                    Case "ABG"
                        ' Listas de Tareas: the task lists configuration.
                        ShowOptionForm(New Global.LORVAVEX.ESTUDER.xESC270010)
                    Case Else
                        MessageBox.Show($"La opción {optionCode} no se encuentra en esta versión del programa.", "Aviso",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Select
            Catch ex As Exception
                MessageBox.Show($"PerformOption {optionCode}: {ex.Message}")
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>Shows the form as a window of this one.</summary>
        Private Sub ShowOptionForm(ByVal optionForm As Form)
            optionForm.MdiParent = Me
            optionForm.Show()
            If Not optionForm.IsDisposed Then optionForm.Activate()
        End Sub
    End Class
End Namespace
