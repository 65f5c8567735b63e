Imports System.IO

''' <summary>The jobs that end the process, each on the program run as a child process.</summary>
Public Class ChildTests
    <Fact>
    Public Sub StartOpensInTheDefaultModeWithTheFirstRunHintOnce()
        Dim home As String = Folder()
        Dim first = Child(home, "TORRATIA.Tests.exe", "")
        Assert.StartsWith("Mode:  UT2K4|Query type:  HTTP|http://uz2.gameservers.net/ut2004/|True|", first.Output)
        Assert.Contains("This appears to be your first time running TORRATIA", first.Output)
        Assert.DoesNotContain("first time", Child(home, "TORRATIA.Tests.exe", "").Output)
        ' The stored password's round trip holds whatever the system's code page.
        Assert.StartsWith("Mode:  UT2K4|", Child(Folder(), "TORRATIA.Tests.exe", "", "C.UTF-8").Output)
    End Sub

    <Fact>
    Public Sub ExitSavesTheSettingsAndEndsTheProcess()
        Dim home As String = Folder()
        Assert.Equal(0, Child(home, "TORRATIA.Tests.exe", "/srv/compressed").Code)
        Assert.Contains("|/srv/compressed|/srv/compressed", Child(home, "TORRATIA.Tests.exe", "").Output)
    End Sub

    ''' <summary>
    ''' Saves a setup in this process's settings: game mode UT2K4, Local Path query against a
    ''' redirect folder that holds DM-A's compressed file, the FTP server given; then runs the
    ''' program with those settings and the command line given.
    ''' </summary>
    Private Function Automated(ByVal args As String, ByVal ftpport As Integer) As String
        Dim root As String = Game(4, "DM-A.ut2|3000", "DM-B.ut2|4000")
        Directory.CreateDirectory(root & "/Redirect")
        File.WriteAllText(root & "/Redirect/DM-A.ut2.uz2", "")
        Run(Sub()
                Window.mnuLqt.PerformClick()
                Window.Text2.Text = root & "/Redirect"
                Form1.ftpserv = "127.0.0.1"
                Form1.ftpport = ftpport
                Form1.ftpuser = "user"
                Form1.ftppass = "secret"
                Form1.ftppath = ""
                Window.writereg()
                Window.readreg()
            End Sub)
        Assert.Equal(0, Child(Environment.GetEnvironmentVariable("HOME"), "TORRATIA.exe", args).Code)
        Return root
    End Function

    <Fact>
    Public Sub AutomatedRunCompressesTheMissingFilesAndEnds()
        Dim root As String = Automated("-auto 4", 21)
        Assert.Equal({"DM-B.ut2.uz2"}, Directory.GetFiles(root & "/Compressed").Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub AutomatedRunWithFtpUploadsAndDeletesThem()
        Dim server As String = Folder()
        Dim root As String = Automated("-auto 4 -ftp", Serve(True, server))
        Assert.True(File.Exists(server & "/DM-B.ut2.uz2"))
        Assert.Empty(Directory.GetFiles(root & "/Compressed"))
    End Sub
End Class
