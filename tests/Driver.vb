''' <summary>
''' The program as a child process, for the start and for Exit, which ends the process: prints
''' what the window shows at start and whether its right-hand controls lie inside it; with a
''' folder given, sets it as the compressed folder in Settings and as the FTP password in FTP
''' Settings; then leaves through Exit. It returns 1 only when Exit failed to end the process.
''' </summary>
Module Driver
    Function Main(ByVal args() As String) As Integer
        Run(Sub()
                Console.WriteLine(Window.StatusBar1.Panels(0).Text & "|" & Window.StatusBar1.Panels(1).Text & "|" & Window.Text2.Text & "|" & {Window.command1, Window.command5, Window.Check1}.All(Function(c) c.Left + c.Width \ 2 < Window.ClientSize.Width) & "|" & Form1.comppath & "|" & Form1.ftppass)
                Console.WriteLine(Window.rtstatus.Text)
                If args.Length > 0 Then
                    Window.MenuItem1.PerformClick()
                    Dim settings As Form3 = Application.OpenForms.OfType(Of Form3)().First()
                    settings.Text2.Text = args(0)
                    settings.Button1.PerformClick()
                    Window.mnuFTP.PerformClick()
                    Dim ftp As frmftp = Application.OpenForms.OfType(Of frmftp)().First()
                    ftp.Text3.Text = args(0)
                    ftp.Button1.PerformClick()
                End If
                Window.MnuExit.PerformClick()
            End Sub)
        Return 1
    End Function
End Module
