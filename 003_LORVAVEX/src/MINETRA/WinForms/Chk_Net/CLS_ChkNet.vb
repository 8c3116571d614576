Imports System.IO

Namespace MINETRA.WinForms.Chk_Net
    ''' <summary>
    ''' Starts CHK_NET.exe, the separate project and licence management program kept in the program's
    ''' folder. The program is not part of this source; stubs/ChkNet stands in for it.
    ''' </summary>
    Public Class CLS_ChkNet
        Public Const ProgramFile As String = "CHK_NET.exe"

        ''' <summary>Full path of CHK_NET.exe: beside the assembly that holds this class.</summary>
        Public Shared ReadOnly Property ProgramPath As String
            Get
                Return Path.Combine(Path.GetDirectoryName(GetType(CLS_ChkNet).Assembly.Location), ProgramFile)
            End Get
        End Property

        ''' <summary>Starts CHK_NET in the current working folder and does not wait for it.</summary>
        Public Function ExecuteChkNet() As Process
            Return Start("")
        End Function

        ''' <summary>
        ''' Starts CHK_NET on its satellite (product licence) management, with the user's permission:
        ''' 1 = may manage, 0 = may only look. Does not wait.
        ''' </summary>
        Public Function ExecuteSatelliteManagmentFormWithPermissions(ByVal permission As Integer) As Process
            Return Start("SATELITES " & permission)
        End Function

        ''' <summary>Starts CHK_NET with the arguments; on failure tells the user and returns Nothing.</summary>
        Private Shared Function Start(ByVal arguments As String) As Process
            Dim program As String = ProgramPath
            Try
                If Not File.Exists(program) Then Throw New FileNotFoundException("No se encontró el programa " & ProgramFile & ".", program)

                Dim info As New ProcessStartInfo With {
                    .UseShellExecute = False,
                    .WorkingDirectory = Environment.CurrentDirectory
                }
                ' Under Mono outside Windows an .exe is run by the mono launcher.
                If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                    info.FileName = "mono"
                    info.Arguments = """" & program & """" & If(arguments = "", "", " " & arguments)
                Else
                    info.FileName = program
                    info.Arguments = arguments
                End If
                Return Process.Start(info)
            Catch ex As Exception
                MessageBox.Show(String.Format("No fue posible iniciar {0}: {1}", ProgramFile, ex.Message), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return Nothing
            End Try
        End Function
    End Class
End Namespace
