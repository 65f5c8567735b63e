Imports System.IO

''' <summary>Query Redirect by FTP and FTP to Server, against pyftpdlib on 127.0.0.1.</summary>
Public Class FtpTests
    ''' <summary>
    ''' A game with DM-A and DM-B, DM-B's compressed file in the compressed folder; the FTP
    ''' server's folder ut2004 holds DM-A's.
    ''' </summary>
    Private Function Setup(ByVal password As String) As (Root As String, Server As String)
        ' Game mode 4 clicks the last of the four mode menu items. Each map is 3000 bytes of
        ' seeded random data, and the program's folders point into the new game folder.
        Dim root As String = Game(4, "DM-A.ut2|3000", "DM-B.ut2|3000")
        Dim server As String = Folder()
        Directory.CreateDirectory(server & "/ut2004")
        ' The server holds DM-A's compressed file, empty, and not DM-B's. The query therefore
        ' finds DM-A there and reports DM-B as missing.
        File.WriteAllText(server & "/ut2004/DM-A.ut2.uz2", "")
        Directory.CreateDirectory(root & "/Compressed")
        ' DM-B's compressed file is one byte, so the upload line shows it as 0 KB.
        File.WriteAllText(root & "/Compressed/DM-B.ut2.uz2", "B")
        ' Passing True starts pyftpdlib, whose one account is user with password secret.
        ' Setup("wrong") therefore fails to log in.
        Dim port As Integer = Serve(True, server)
        ' The FTP settings are shared fields of Form1. Like every other touch of the program, they
        ' are set on the window's thread through Run.
        Run(Sub()
                Form1.ftpserv = "127.0.0.1"
                Form1.ftpport = port
                Form1.ftpuser = "user"
                Form1.ftppass = password
                Form1.ftppath = "ut2004"
            End Sub)
        Return (root, server)
    End Function

    <Fact>
    Public Sub FtpQueryReportsTheFilesMissingOnTheServer()
        Setup("secret")
        Run(Sub()
                ' mnuFqt selects the FTP query. Clearing both boxes keeps the search to the Maps
                ' folder itself and leaves missing files uncompressed.
                Window.mnuFqt.PerformClick()
                Window.CheckBox1.Checked = False
                Window.Check1.Checked = False
                Window.command1.PerformClick()
            End Sub)
        Assert.Contains("1 files found on redirect server", Status())
        Assert.Contains("Files missing on redirect server:" & vbCrLf & "DM-B.ut2" & vbCrLf, Status())
    End Sub

    <Fact>
    Public Sub FtpToServerUploadsEveryCompressedFileAndOffersToDeleteThem()
        Dim setting = Setup("secret")
        ' A second compressed file makes the upload count 2. It also lets the test check that DM-C
        ' reaches the server with its content.
        File.WriteAllText(setting.Root & "/Compressed/DM-C.ut2.uz2", "C")
        ' The answer is queued before the click because the click does not return from Run until
        ' the dialog offering to delete the uploaded files is closed.
        Answer(Click("Yes"))
        Run(Sub() Window.command5.PerformClick())
        Assert.Contains("Found 2 .uz2 files to upload to server", Status())
        Assert.Matches("Uploading DM-B.ut2.uz2 \(0 KB\)....OK", Status())
        Assert.Contains("All files processed successfully", Status())
        Assert.Equal("C", File.ReadAllText(setting.Server & "/ut2004/DM-C.ut2.uz2"))
        ' Answering Yes deleted both uploaded files, which leaves the Compressed folder empty.
        Assert.Empty(Directory.GetFiles(setting.Root & "/Compressed"))
    End Sub

    <Fact>
    Public Sub FtpToServerWithAWrongPasswordReportsTheError()
        Dim setting = Setup("wrong")
        Run(Sub() Window.command5.PerformClick())
        Assert.Contains("ERROR--(530)", Status())
        Assert.Contains("One or more uploads produced an error", Status())
        ' The upload failed, so the local compressed file must still be there.
        Assert.True(File.Exists(setting.Root & "/Compressed/DM-B.ut2.uz2"))
    End Sub
End Class
