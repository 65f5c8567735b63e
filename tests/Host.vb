Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's main window on a thread of its own, as frmSplash does, and lets a test act
''' on it there: Run, and Answer for the dialogs the program opens.
''' </summary>
Public Module Host
    Public Window As Form1
    Private ReadOnly ready As New ManualResetEvent(False)
    Private ui As SynchronizationContext
    Public ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(Here, "../../../../stubs"))

    Public Sub Run(ByVal action As Action)
        SyncLock ready
            If Window Is Nothing Then
                Environment.SetEnvironmentVariable("COMSPEC", Stubs & "/cmd")
                Dim wrappers As String = Folder()
                For Each name In {"explorer", "notepad"}
                    File.WriteAllText(wrappers & "/" & name, "#!/bin/sh" & vbLf & """" & Stubs & "/" & name & """ ""$@"" >>""" & wrappers & "/shown.txt""" & vbLf)
                    Process.Start("chmod", "+x """ & wrappers & "/" & name & """").WaitForExit()
                Next
                Environment.SetEnvironmentVariable("PATH", wrappers & ":" & Environment.GetEnvironmentVariable("PATH"))
                Shown = wrappers & "/shown.txt"
                Dim thread As New Thread(Sub()
                                         Window = New Form1
                                         AddHandler Window.Load, Sub()
                                                                     ui = SynchronizationContext.Current
                                                                     ready.Set()
                                                                 End Sub
                                         Application.Run(Window)
                                     End Sub)
                thread.SetApartmentState(ApartmentState.STA)
                thread.IsBackground = True
                thread.Start()
                ready.WaitOne()
                Form1.apppath = Here.TrimEnd("/"c)
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        ui.Post(Sub()
                    Try
                        action()
                    Catch ex As Exception
                        failure = ex
                    Finally
                        done.Set()
                    End Try
                End Sub, Nothing)
        ' A job that hangs fails its test instead of holding up the run.
        If Not done.WaitOne(TimeSpan.FromMinutes(1)) Then Throw New TimeoutException("The window did not answer.")
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ' What the stand-ins for Explorer and Notepad have shown, behind wrappers first on PATH.
    Public Shown As String

    Public Function Eventually(ByVal check As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 100
            If check() Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>Raises a control's event, such as Click or Leave, as a user's action does.</summary>
    Public Sub Raise(ByVal control As Control, ByVal name As String)
        GetType(Control).GetMethod("On" & name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    Public Function Status() As String
        Dim text As String = ""
        Run(Sub() text = Window.rtstatus.Text)
        Return text
    End Function

    ''' <summary>
    ''' Answers the next dialogs the program opens, in order, each with its own answer; the timer
    ''' that does it stops once every answer is given.
    ''' </summary>
    Public Function Answer(ByVal ParamArray answers() As Action(Of Form)) As Windows.Forms.Timer
        Dim left As New Queue(Of Action(Of Form))(answers)
        Dim seen As New List(Of Form)
        Dim started As Windows.Forms.Timer = Nothing
        Run(Sub()
                Dim timer As New Windows.Forms.Timer With {.Interval = 300}
                AddHandler timer.Tick, Sub()
                                           For Each dialog As Form In Application.OpenForms
                                               If dialog.Modal And dialog.Visible And Not seen.Contains(dialog) Then
                                                   seen.Add(dialog)
                                                   left.Dequeue()(dialog)
                                                   If left.Count = 0 Then timer.Stop()
                                                   Exit For
                                               End If
                                           Next
                                       End Sub
                timer.Start()
                started = timer
            End Sub)
        Return started
    End Function

    ''' <summary>
    ''' An answer that types names into the dialog's file name box, when given, then clicks the
    ''' button with that text.
    ''' </summary>
    Public Function Click(ByVal button As String, ByVal ParamArray names() As String) As Action(Of Form)
        Return Sub(dialog)
                   If names.Length > 0 Then
                       Dim box = All(dialog).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown And c.GetType() Is GetType(ComboBox))
                       box.Text = If(names.Length = 1, names(0), """" & String.Join(""" """, names) & """")
                   End If
                   All(dialog).OfType(Of Button).First(Function(c) c.Text.Replace("&", "") = button).PerformClick()
               End Sub
    End Function

    ''' <summary>An answer to a folder dialog: picks the parent of the folder it opened at.</summary>
    Public ReadOnly Up As Action(Of Form) = Sub(dialog)
                                                 Dim tree As TreeView = All(dialog).OfType(Of TreeView).First()
                                                 For i = 1 To 50
                                                     If tree.SelectedNode IsNot Nothing Then Exit For
                                                     Application.DoEvents()
                                                     Thread.Sleep(100)
                                                 Next
                                                 tree.SelectedNode = tree.SelectedNode.Parent
                                                 Click("OK")(dialog)
                                             End Sub

    Public Iterator Function All(ByVal parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each grandchild In All(child)
                Yield grandchild
            Next
        Next
    End Function

    ''' <summary>
    ''' A game folder in game mode 1 to 4: System with the ucc stand-in as ucc.exe and ucc, Maps
    ''' with the files given as "name|size"; the program's folders point into it.
    ''' </summary>
    Public Function Game(ByVal mode As Integer, ByVal ParamArray files() As String) As String
        Dim root As String = Folder()
        Directory.CreateDirectory(root & "/System")
        Directory.CreateDirectory(root & "/Maps")
        For Each name In {"ucc.exe", "ucc"}
            Process.Start("ln", "-s """ & Stubs & "/ucc.exe"" """ & root & "/System/" & name & """").WaitForExit()
        Next
        For Each file In files
            Dim parts() As String = file.Split("|"c)
            Dim data(CInt(parts(1)) - 1) As Byte
            Dim random As New Random(data.Length)
            random.NextBytes(data)
            For i As Integer = 0 To data.Length - 1
                data(i) = CByte(data(i) Mod 16)
            Next
            IO.File.WriteAllBytes(root & "/Maps/" & parts(0), data)
        Next
        Run(Sub()
                Dim modes() As MenuItem = {Window.mnuUT1m, Window.mnuUT2k3m, Window.mnuU2XMPm, Window.mnuUT2k4}
                modes(mode - 1).PerformClick()
                Form1.cachehtml = False
                Form1.copyfile = False
                Form1.TOsmall = False
                Form1.elist_touse = "Original Content"
                Form1.uccpath = root & "/System"
                Window.Text1.Text = root & "/Maps"
                Form1.comppath = root & "/Compressed"
                Form1.decomppath = root & "/Decompressed"
                Form1.cfolder = root & "/Cache"
            End Sub)
        Return root
    End Function

    ''' <summary>
    ''' Starts python3's http.server, or pyftpdlib (user "user", password "secret"), on 127.0.0.1
    ''' serving folder, and returns its port; it ends with the test run.
    ''' </summary>
    Public Function Serve(ByVal ftp As Boolean, ByVal folder As String) As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim args As String = If(ftp, "-m pyftpdlib -i 127.0.0.1 -w -u user -P secret -d """ & folder & """ -p ", "-m http.server --bind 127.0.0.1 --directory """ & folder & """ ") & port
        Dim server As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", args) With {.UseShellExecute = False, .RedirectStandardError = True})
        server.BeginErrorReadLine()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() server.Kill()
        For i As Integer = 1 To 100
            Try
                Using client As New TcpClient("127.0.0.1", port)
                    Return port
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New TimeoutException(args)
    End Function

    ''' <summary>
    ''' Runs TORRATIA.exe, or this test driver, under mono with HOME given, and LANG when given;
    ''' a run that has not ended within a minute is killed.
    ''' </summary>
    Public Function Child(ByVal home As String, ByVal program As String, ByVal args As String, Optional ByVal lang As String = Nothing) As (Code As Integer, Output As String)
        Dim start As New ProcessStartInfo("mono", """" & Here & "/" & program & """ " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("HOME") = home
        If lang IsNot Nothing Then start.EnvironmentVariables("LANG") = lang
        Using running As Process = Process.Start(start)
            Dim output As Tasks.Task(Of String) = running.StandardOutput.ReadToEndAsync()
            If Not running.WaitForExit(60000) Then running.Kill()
            running.WaitForExit()
            Return (running.ExitCode, output.Result)
        End Using
    End Function

    Public Function Folder() As String
        Dim path As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "torratia-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(path)
        Return path
    End Function
End Module
