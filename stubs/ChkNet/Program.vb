' CHK_NET stand-in, not the real CHK_NET program (project and licence management), which is not part of
' this source. LORVAVEX starts it (CLS_ChkNet) when the start has no project or no licence, and for the
' satellite management ("SATELITES <permission>"). It only shows a window that says it is the stand-in,
' with the arguments it got and its working folder, and ends when that window is closed.
Module Program
    Sub Main(args As String())
        Dim arguments As String = String.Join(" ", args)
        ' One line on standard output, so whoever started it can tell it ran.
        Console.WriteLine("CHK_NET stand-in: pid={0} args={1}", Diagnostics.Process.GetCurrentProcess().Id, arguments)
        Console.Out.Flush()

        Application.EnableVisualStyles()
        Using window As New Form With {
            .Text = "CHK_NET (sustituto)",
            .StartPosition = FormStartPosition.CenterScreen,
            .ClientSize = New Size(460, 170),
            .FormBorderStyle = FormBorderStyle.FixedDialog,
            .MaximizeBox = False,
            .MinimizeBox = False}
            Dim message As New Label With {
                .Dock = DockStyle.Fill,
                .Padding = New Padding(12),
                .Text = "Sustituto de CHK_NET, el programa de administración de proyectos y licencias." & Environment.NewLine &
                        "Este sustituto no administra proyectos ni licencias." & Environment.NewLine & Environment.NewLine &
                        "Argumentos: " & If(arguments = "", "(ninguno)", arguments) & Environment.NewLine &
                        "Carpeta: " & Environment.CurrentDirectory}
            Dim close As New Button With {.Text = "Cerrar", .Dock = DockStyle.Bottom}
            AddHandler close.Click, Sub() window.Close()
            window.Controls.Add(message)
            window.Controls.Add(close)
            window.AcceptButton = close
            window.CancelButton = close
            Application.Run(window)
        End Using
    End Sub
End Module
