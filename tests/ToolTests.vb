Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography

''' <summary>The Extras menu: ucc's compress, decompress, MD5 and UMOD commands, and the Cache Converter.</summary>
Public Class ToolTests
    ''' <summary>Compresses a file with the ucc stand-in as UT2K4's ucc (uz2) or UT1's (uz) does.</summary>
    Private Function Compress(ByVal root As String, ByVal name As String, ByVal extension As String) As String
        Dim start As New ProcessStartInfo(Stubs & "/ucc.exe", "compress """ & root & "/Maps/" & name & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("UCC_EXT") = extension
        Process.Start(start).WaitForExit()
        Directory.CreateDirectory(root & "/Compressed")
        File.Move(root & "/Maps/" & name & "." & extension, root & "/Compressed/" & name & "." & extension)
        Return root & "/Compressed/" & name & "." & extension
    End Function

    <Fact>
    Public Sub BatchCompressFilesCompressesEachIntoTheCompressedFolder()
        Dim root As String = Game(4, "DM-A.ut2|30000", "DM-B.ut2|20000")
        ' An OK message comes first, then the open dialog. Click puts both paths, each quoted,
        ' into its file name box.
        Answer(Click("OK"), Click("Open", root & "/Maps/DM-A.ut2", root & "/Maps/DM-B.ut2"))
        Run(Sub() Window.MenuItem8.PerformClick())
        Assert.Matches("DM-B.ut2\r\nCompressing....OK \| Moving....OK     \d+K \(\d+%\)", Status())
        Assert.Contains("2 flie(s) compressed successfully.", Status())
        Assert.True(File.Exists(root & "/Compressed/DM-A.ut2.uz2") And File.Exists(root & "/Compressed/DM-B.ut2.uz2"))
    End Sub

    <Fact>
    Public Sub DecompressPutsTheFileInTheDecompressedFolder()
        Dim root As String = Game(4, "DM-A.ut2|3000")
        ' Answer's argument is evaluated first, so the compressed file exists before the dialog is
        ' answered.
        Answer(Click("Open", Compress(root, "DM-A.ut2", "uz2")))
        Run(Sub() Window.mnuDecompress.PerformClick())
        Assert.Contains("1 flie(s) decompressed successfully.", Status())
        ' The decompressed map must be byte for byte the original.
        Assert.Equal(File.ReadAllBytes(root & "/Maps/DM-A.ut2"), File.ReadAllBytes(root & "/Decompressed/DM-A.ut2"))
        ' The second half repeats in UT1 mode, whose ucc writes .uz. MenuItem9 shows an OK message
        ' before its open dialog.
        root = Game(1, "DM-U.unr|3000")
        Answer(Click("OK"), Click("Open", Compress(root, "DM-U.unr", "uz")))
        Run(Sub() Window.MenuItem9.PerformClick())
        Assert.Contains("1 flie(s) decompressed successfully.", Status())
        Assert.Equal(File.ReadAllBytes(root & "/Maps/DM-U.unr"), File.ReadAllBytes(root & "/Decompressed/DM-U.unr"))
    End Sub

    <Fact>
    Public Sub FullAndQuickMd5()
        ' At 100000 bytes the map is longer than 65536, so the quick MD5 over the first 65536
        ' bytes differs from the full one.
        Dim root As String = Game(4, "DM-A.ut2|100000")
        Dim data() As Byte = File.ReadAllBytes(root & "/Maps/DM-A.ut2")
        Dim md5 As MD5 = MD5.Create()
        Answer(Click("Open", root & "/Maps/DM-A.ut2"))
        Run(Sub() Window.MenuItem17.PerformClick())
        ' The expected hash is lowercase hex with the dashes removed.
        Assert.Contains("DM-A.ut2 " & BitConverter.ToString(md5.ComputeHash(data)).Replace("-", "").ToLower(), Status())
        Answer(Click("Open", root & "/Maps/DM-A.ut2"))
        Run(Sub() Window.MenuItem18.PerformClick())
        Assert.Contains("DM-A.ut2 " & BitConverter.ToString(md5.ComputeHash(data, 0, 65536)).Replace("-", "").ToLower(), Status())
    End Sub

    <Fact>
    Public Sub UmodListContentsAndInstall()
        Dim root As String = Game(4)
        ' Enough files that ucc's listing overfills a pipe's buffer.
        Using package As ZipArchive = ZipFile.Open(root & "/Pack.ut4mod", ZipArchiveMode.Create)
            Using entry As New StreamWriter(package.CreateEntry("Maps/DM-Z.ut2").Open())
                entry.Write("map")
            End Using
            For i As Integer = 1 To 1500
                package.CreateEntry("Textures/A-texture-package-with-a-name-long-enough-to-fill-the-pipe-" & i & ".utx")
            Next
        End Using
        Answer(Click("Open", root & "/Pack.ut4mod"))
        ' The map entry must show even though ucc's listing is long.
        Run(Sub() Window.mnuUList.PerformClick())
        Assert.Contains("Maps/DM-Z.ut2", Status())
        Answer(Click("Open", root & "/Pack.ut4mod"))
        Run(Sub() Window.mnuUinstall.PerformClick())
        Assert.Equal("map", File.ReadAllText(root & "/Maps/DM-Z.ut2"))
        ' A package installed from outside the ucc folder leaves no copy of itself there.
        Assert.False(File.Exists(root & "/System/Pack.ut4mod"))
        ' A package in the ucc folder, named with a trailing backslash, is unpacked where it is.
        File.Move(root & "/Pack.ut4mod", root & "/System/Pack.ut4mod")
        File.Delete(root & "/Maps/DM-Z.ut2")
        Run(Sub() Form1.uccpath = root & "/System\")
        Answer(Click("Open", root & "/System/Pack.ut4mod"))
        Run(Sub() Window.mnuUinstall.PerformClick())
        Assert.True(File.Exists(root & "/System/Pack.ut4mod"))
        Assert.True(File.Exists(root & "/Maps/DM-Z.ut2"))
        ' Cancelling the open dialog must still leave the button and menu enabled.
        Answer(Click("Cancel"))
        Run(Sub()
                Window.mnuUinstall.PerformClick()
                Assert.True(Window.command1.Enabled And Window.mnuTORRATIA.Enabled)
            End Sub)
    End Sub

    ''' <summary>An answer to a message box that keeps its text, then clicks OK.</summary>
    Private Function Note(ByVal notes As List(Of String)) As Action(Of Form)
        Return Sub(dialog)
                   ' The message text is read by reflection from the dialog's non-public
                   ' msgbox_text field.
                   notes.Add(CStr(dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)))
                   Click("OK")(dialog)
               End Sub
    End Function

    <Fact>
    Public Sub CacheConverterCopiesCachedFilesToTheirRealNames()
        Dim root As String = Game(4)
        Dim notes As New List(Of String)
        Dim converter As frmCache = Nothing
        Run(Sub()
                Window.mnuConvertCache.PerformClick()
                ' Last takes the converter window just opened.
                converter = Application.OpenForms.OfType(Of frmCache)().Last()
                converter.TextBox1.Text = root & "/Converted"
            End Sub)
        Answer(Note(notes))
        ' No Cache folder exists yet, so notes(0) gets the not-found message.
        Run(Sub() converter.Button1.PerformClick())
        Assert.Equal("Cache.ini wasn't found in the location specified in settings", notes(0))
        Directory.CreateDirectory(root & "/Cache")
        ' As the game writes it, a blank line after the entries; the second run's has none.
        Dim entries As String = "[Cache]" & vbCrLf & "AB12=DM-Cached.ut2" & vbCrLf & "CD34=Tex.utx" & vbCrLf & "EF56=Gone.umx" & vbCrLf
        ' The file has three entries. AB12 and CD34 have cached files and EF56 has none, so one
        ' entry is skipped.
        File.WriteAllText(root & "/Cache/cache.ini", entries & vbCrLf)
        File.WriteAllText(root & "/Cache/AB12.uxx", "map")
        File.WriteAllText(root & "/Cache/CD34.uxx", "texture")
        ' Three runs follow, and each one's message lands in notes(1) to notes(3).
        Answer(Note(notes), Note(notes), Note(notes))
        Run(Sub()
                ' With CheckBox2 checked, files go into Maps and Textures subfolders of the
                ' Converted folder.
                converter.CheckBox2.Checked = True
                converter.Button1.PerformClick()
                File.WriteAllText(root & "/Cache/AB12.uxx", "new map")
                File.WriteAllText(root & "/Cache/cache.ini", entries)
                converter.Button1.PerformClick()
                ' The second run skipped the file that already existed, so the copy still holds
                ' the first run's "map".
                Assert.Equal("map", File.ReadAllText(root & "/Converted/Maps/DM-Cached.ut2"))
                converter.CheckBox2.Checked = False
                converter.CheckBox3.Checked = True
                converter.CheckBox1.Checked = True
                converter.Button1.PerformClick()
            End Sub)
        ' Of the 3 entries, DM-Cached and Tex were copied and Gone had no cached file, which gives
        ' 2 converted and 1 skipped.
        Assert.Equal("Done." & vbCrLf & "3 item(s) were found in cache.ini." & vbCrLf & "2 files were converted" & vbCrLf & "1 files were skipped.", notes(1))
        Assert.Contains("0 files were converted" & vbCrLf & "3 files were skipped.", notes(2))
        Assert.Equal("texture", File.ReadAllText(root & "/Converted/Textures/Tex.utx"))
        ' The third run, with CheckBox2 cleared and the other two boxes checked, wrote the newer
        ' map straight into the Converted folder and left no files in Cache.
        Assert.Equal("new map", File.ReadAllText(root & "/Converted/DM-Cached.ut2"))
        Assert.Empty(Directory.GetFiles(root & "/Cache"))
    End Sub
End Class
