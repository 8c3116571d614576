Imports System.Globalization
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace MINETRA.WinForms.Estuder.Forms
    ''' <summary>
    ''' The general configuration (F5): client name, culture, theme and start-up option of the general
    ''' row of dbCONFIG99, or the culture and theme of the signed-in user's own row. The program reads
    ''' them at its next start.
    ''' </summary>
    Public Class xGeneralConfiguration
        ''' <summary>
        ''' The handlers act only while this flag is True, so work done by code does not start them
        ''' again.
        ''' </summary>
        Private bEnableEvents As Boolean = True

        Private Sub xGeneralConfiguration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            ' With the flag off during load, filling the controls cannot start
            ' UserCheckBox_CheckedChanged or a save.
            bEnableEvents = False
            Try
                ' The check box names the signed-in user, so gUsuario must be set before this form
                ' opens.
                UserCheckBox.Text = $"Sólo para mi usuario ({PROCNASA.GLOBAL.gUsuario.Login})"
                ' Only specific cultures, such as "es-MX", are listed, sorted by name; a culture
                ' can still be typed.
                CultureComboBox.Items.AddRange(CultureInfo.GetCultures(CultureTypes.SpecificCultures).Select(Function(c) c.Name).OrderBy(Function(n) n).ToArray)
                ' The start-up option is a menu option (not a sub-menu) of dbNIVMEN00.
                Dim options As New DataTable
                options.Columns.Add("ID", GetType(Integer))
                options.Columns.Add("OPCION", GetType(String))
                ' Row 0, "(Ninguna)", stands for no start-up option and is the fallback when the
                ' stored option is not listed.
                options.Rows.Add(0, "(Ninguna)")
                For Each r As DataRow In (New CLS_MENU).GetMenu.Rows
                    ' Only active options are offered, each shown as its keys followed by its
                    ' text.
                    If CBool(r("ACTIVA00")) Then options.Rows.Add(r("ID"), $"{r("CLAVES00").ToString.Trim} {r("OPCION00").ToString.Trim}")
                Next
                StartupComboBox.DisplayMember = "OPCION"
                StartupComboBox.ValueMember = "ID"
                ' DisplayMember and ValueMember are set before DataSource, so the combo binds with
                ' them from the start.
                StartupComboBox.DataSource = options
                ShowConfiguration()
            Catch ex As Exception
                MessageBox.Show($"xGeneralConfiguration_Load: {ex.Message}")
            Finally
                bEnableEvents = True
            End Try
        End Sub

        ''' <summary>Shows the row chosen: the general one, or the user's own (culture and theme only).</summary>
        Private Sub ShowConfiguration()
            ' With the check box on, the signed-in user's own row is read; otherwise the general
            ' row is read.
            Dim config As CLS_EstuderConfigurationInfo = If(UserCheckBox.Checked, (New CLS_CONFIG99).GetConfig(PROCNASA.GLOBAL.gUsuario.Login), (New CLS_CONFIG99).GetConfig())
            ' When no row exists, an empty configuration fills the boxes.
            If config Is Nothing Then config = New CLS_EstuderConfigurationInfo
            ClientNameTextBox.Text = config.ClientName
            CultureComboBox.Text = config.CultureFormat
            ThemeTextBox.Text = config.Theme
            StartupComboBox.SelectedValue = config.OptionType
            ' A stored option that is not among the active ones leaves SelectedIndex at -1, so
            ' "(Ninguna)" is selected instead.
            If StartupComboBox.SelectedIndex < 0 Then StartupComboBox.SelectedIndex = 0
            ' A user's own row holds only culture and theme, so client name and start-up option
            ' are locked for it.
            ClientNameTextBox.Enabled = Not UserCheckBox.Checked
            StartupComboBox.Enabled = Not UserCheckBox.Checked
        End Sub

        Private Sub UserCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles UserCheckBox.CheckedChanged
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    ShowConfiguration()
                Catch ex As Exception
                    MessageBox.Show($"UserCheckBox_CheckedChanged: {ex.Message}")
                Finally
                    bEnableEvents = True
                End Try
            End If
        End Sub

        Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    Dim culture As String = CultureComboBox.Text.Trim
                    If culture <> "" Then
                        Try
                            ' The name goes through CultureInfo, so it is saved in its standard
                            ' form ("ES-mx" becomes "es-MX"). An unknown name throws
                            ' CultureNotFoundException and stops the save; an empty culture is
                            ' saved as "".
                            culture = New CultureInfo(culture).Name
                        Catch ex As CultureNotFoundException
                            MessageBox.Show($"El formato de cultura {culture} no existe.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Returning inside Try still runs the outer Finally, which turns the
                            ' flag back on.
                            Return
                        End Try
                    End If
                    ' A user row is saved with that user's login, an empty client name and option
                    ' 0; the general row has an empty UserName.
                    Dim config As New CLS_EstuderConfigurationInfo With {
                        .UserName = If(UserCheckBox.Checked, PROCNASA.GLOBAL.gUsuario.Login, ""),
                        .ClientName = If(UserCheckBox.Checked, "", ClientNameTextBox.Text.Trim),
                        .CultureFormat = culture,
                        .Theme = ThemeTextBox.Text.Trim,
                        .OptionType = If(UserCheckBox.Checked, 0, CInt(StartupComboBox.SelectedValue))}
                    Call (New CLS_ClientConfiguration).Save(config)
                    ' The values take effect only at the next start, because the program reads
                    ' them then.
                    MessageBox.Show("La configuración se guardó. Se aplicará la próxima vez que inicie el sistema.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Close()
                Catch ex As Exception
                    MessageBox.Show($"SaveButton_Click: {ex.Message}")
                Finally
                    bEnableEvents = True
                End Try
            End If
        End Sub
    End Class
End Namespace
