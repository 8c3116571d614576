Imports LORVAVEX.PROCNASA.Classes

Namespace ESTUDER
    ''' <summary>
    ''' Creates (Acceso Nothing) or edits a user's shortcut: to a menu option the user may run
    ''' (IDFILE) or to a file (ARCHIVO, its icon stored with it). Acceso is left set when the shortcut
    ''' was saved and Nothing when the dialog was cancelled.
    ''' </summary>
    Public Class frmConfigAccesoDirecto
        ''' <summary>Where the dialog was asked for, in the main window's client coordinates.</summary>
        Public Property Coord As Point
        ''' <summary>
        ''' When set, GuardarButton writes into this same object rather than a new one, so the
        ''' caller's instance carries the edited values.
        ''' </summary>
        Public Property Acceso As CLS_AccesoDirecto

        ''' <summary>Ids (dbNIVMEN00) of the options listed in OpcionComboBox, in its order.</summary>
        Private ReadOnly m_Options As New List(Of Integer)

        Private Sub frmConfigAccesoDirecto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                Dim user As CLS_USUARIO = PROCNASA.GLOBAL.gUsuario
                ' A menu row is listed when any of Permiso, Permiso2 or Permiso3 is true for it,
                ' the same rule HasPermission in CLS_EXEC_MENU_OPTIONS applies.
                Dim permisos As DataTable = (New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MenuPermitions).GetAllUserPermitionsV2(user.Iniciales, user.PositionCode, user.GroupCode)
                For Each row As DataRow In (New MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU).GetMenu.Rows
                    ' Only items with ACTIVA00 true (options, not submenus) are listed, and a null
                    ' ACTIVA00 skips the row; m_Options and the combo are filled together so index
                    ' i of one matches index i of the other.
                    If Not IsDBNull(row("ACTIVA00")) AndAlso CBool(row("ACTIVA00")) AndAlso
                       permisos.Select($"ID_ITEM = {row("ID")} and (Permiso or Permiso2 or Permiso3)").Length > 0 Then
                        m_Options.Add(CInt(row("ID")))
                        OpcionComboBox.Items.Add(row("OPCION00").ToString.Trim)
                    End If
                Next

                If Acceso Is Nothing Then
                    Text = "Nuevo acceso directo"
                    ' A new shortcut starts as a menu option when there is one to choose,
                    ' otherwise as a file; checking a radio runs Tipo_CheckedChanged, which
                    ' enables the matching controls.
                    OpcionRadioButton.Checked = m_Options.Count > 0
                    ArchivoRadioButton.Checked = m_Options.Count = 0
                Else
                    Text = "Propiedades del acceso directo"
                    NombreTextBox.Text = Acceso.NOMBRE
                    DescripcionTextBox.Text = Acceso.DESCRIPCION
                    ParametrosTextBox.Text = Acceso.PARAMETROS
                    If Acceso.IDFILE > 0 Then
                        OpcionRadioButton.Checked = True
                        ' An IDFILE no longer among the permitted options gives -1, leaving
                        ' nothing selected, so saving asks for an option.
                        OpcionComboBox.SelectedIndex = m_Options.IndexOf(Acceso.IDFILE)
                    Else
                        ArchivoRadioButton.Checked = True
                        ArchivoTextBox.Text = Acceso.ARCHIVO
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"frmConfigAccesoDirecto_Load: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Both radios share this handler, so one check change sets every dependent control.
        ''' </summary>
        Private Sub Tipo_CheckedChanged(sender As Object, e As EventArgs) Handles OpcionRadioButton.CheckedChanged, ArchivoRadioButton.CheckedChanged
            OpcionComboBox.Enabled = OpcionRadioButton.Checked
            ArchivoTextBox.Enabled = ArchivoRadioButton.Checked
            ExaminarButton.Enabled = ArchivoRadioButton.Checked
        End Sub

        Private Sub ExaminarButton_Click(sender As Object, e As EventArgs) Handles ExaminarButton.Click
            Using dialog As New OpenFileDialog With {.Title = "Archivo del acceso directo", .FileName = ArchivoTextBox.Text}
                If dialog.ShowDialog(Me) = DialogResult.OK Then ArchivoTextBox.Text = dialog.FileName
            End Using
        End Sub

        Private Sub GuardarButton_Click(sender As Object, e As EventArgs) Handles GuardarButton.Click
            Try
                ' Each validation message goes to MensajeLabel and leaves DialogResult unset, so
                ' the dialog stays open for a correction.
                If NombreTextBox.Text.Trim = "" Then
                    MensajeLabel.Text = "Escriba el nombre del acceso directo."
                ElseIf OpcionRadioButton.Checked AndAlso OpcionComboBox.SelectedIndex < 0 Then
                    MensajeLabel.Text = "Seleccione la opción del menú."
                ElseIf ArchivoRadioButton.Checked AndAlso ArchivoTextBox.Text.Trim = "" Then
                    MensajeLabel.Text = "Indique el archivo."
                Else
                    ' A new shortcut takes its place from Coord; an edited one keeps its COORDX
                    ' and COORDY.
                    Dim shortcut As CLS_AccesoDirecto = If(Acceso, New CLS_AccesoDirecto With {.COORDX = Coord.X, .COORDY = Coord.Y})
                    With shortcut
                        .NOMBRE = NombreTextBox.Text.Trim
                        .DESCRIPCION = DescripcionTextBox.Text.Trim
                        .PARAMETROS = ParametrosTextBox.Text.Trim
                        .USUARIO = PROCNASA.GLOBAL.gUsuario.Login
                        ' Each branch clears the other target's fields, so the saved shortcut
                        ' names either an option or a file, never both.
                        If OpcionRadioButton.Checked Then
                            .IDFILE = m_Options(OpcionComboBox.SelectedIndex)
                            .ARCHIVO = ""
                            .FILENAME = ""
                            .Imagen = Nothing
                        Else
                            .IDFILE = 0
                            .ARCHIVO = ArchivoTextBox.Text.Trim
                            .FILENAME = IO.Path.GetFileName(.ARCHIVO)
                            ' The icon is taken only when the file exists now; a path that cannot
                            ' be found is still saved, with no image.
                            .Imagen = If(IO.File.Exists(.ARCHIVO), Icon.ExtractAssociatedIcon(.ARCHIVO).ToBitmap, Nothing)
                        End If
                        ' save_ runs before DialogResult is set; if it throws, the catch shows the
                        ' error and the dialog stays open without OK.
                        .save_()
                    End With
                    Acceso = shortcut
                    DialogResult = DialogResult.OK
                End If
            Catch ex As Exception
                MessageBox.Show($"GuardarButton_Click: {ex.Message}")
            End Try
        End Sub

        Private Sub frmConfigAccesoDirecto_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
            ' Any close without a successful save, including after a failed save_, leaves the
            ' caller with Nothing.
            If DialogResult <> DialogResult.OK Then Acceso = Nothing
        End Sub
    End Class
End Namespace
