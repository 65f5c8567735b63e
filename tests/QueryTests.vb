Imports System.IO
Imports System.Net

''' <summary>Query Redirect and the other jobs that read the redirect's file list.</summary>
Public Class QueryTests
    ''' <summary>A redirect folder holding the files given, each file's text its own name.</summary>
    Private Function Redirect(ByVal ParamArray names() As String) As String
        ' Folder makes a new, uniquely named folder on the Desktop, so each redirect starts empty.
        Dim path As String = Folder()
        For Each name In names
            ' Each file's size equals the length of its name. The sanity check compares these
            ' sizes: Same.uz2 is 8 bytes on both sides.
            File.WriteAllText(path & "/" & name, name)
        Next
        Return path
    End Function

    ''' <summary>Sets the query type and the redirect box, then clicks Query Redirect.</summary>
    Private Function Query(ByVal type As MenuItem, ByVal redirect As String, Optional ByVal recursive As Boolean = False, Optional ByVal compress As Boolean = False) As String
        ' One Run sets the query type and boxes before the click. Status is read only after the
        ' click's job has finished.
        Run(Sub()
                type.PerformClick()
                Window.Text2.Text = redirect
                Window.CheckBox1.Checked = recursive
                Window.Check1.Checked = compress
                Window.command1.PerformClick()
            End Sub)
        Return Status()
    End Function

    Private Function Missing(ByVal ParamArray names() As String) As String
        ' The block ends with the "====" line. Matching the whole block therefore also checks that
        ' no name follows the last one given.
        Return "Files missing on redirect server:" & vbCrLf & String.Join(vbCrLf, names) & vbCrLf & "===="
    End Function

    <Fact>
    Public Sub HttpQueryReportsTheFilesMissingOnTheRedirect()
        ' "DM B" and "DM-50%25" are names that http.server escapes in its listing's links, so the
        ' query must match them back to the local files. Three of the four maps are served, which
        ' leaves DM-C as the only one missing.
        Game(4, "DM-A.ut2|3000", "DM B.ut2|3000", "DM-C.ut2|3000", "DM-50%25.ut2|3000")
        Dim port As Integer = Serve(False, Redirect("DM-A.ut2.uz2", "DM B.ut2.uz2", "DM-50%25.ut2.uz2"))
        Dim result As String = Query(Window.mnuHqt, "http://127.0.0.1:" & port & "/")
        Assert.Contains("3 files found on redirect server", result)
        Assert.Contains(Missing("DM-C.ut2"), result)
        Assert.Contains("1 file(s) missing on the redirect server.", result)
    End Sub

    <Fact>
    Public Sub LocalQueryFindsAllFiles()
        ' The redirect is a local folder holding DM-A's compressed file, and DM-A is the only map.
        Game(4, "DM-A.ut2|3000")
        Dim result As String = Query(Window.mnuLqt, Redirect("DM-A.ut2.uz2"))
        Assert.Contains("All of your files where found on the redirect server.", result)
    End Sub

    <Fact>
    Public Sub QueryErrorsLeaveTheWindowEnabled()
        ' The first query searches a maps folder that does not exist. The second searches the real
        ' Maps folder but with uccpath pointed at Maps, where there is no ucc.
        Dim root As String = Game(4, "DM-A.ut2|3000")
        Run(Sub() Window.Text1.Text = root & "/Nowhere")
        Assert.Contains("The path specified to search isn't valid.", Query(Window.mnuLqt, Redirect()))
        Run(Sub()
                ' After each error, the Query Redirect button and the program's menu must be
                ' enabled again.
                Assert.True(Window.command1.Enabled And Window.mnuTORRATIA.Enabled)
                Window.Text1.Text = root & "/Maps"
                Form1.uccpath = root & "/Maps"
            End Sub)
        Assert.Contains("Your path to ucc.exe isn't valid", Query(Window.mnuLqt, Redirect()))
        Run(Sub() Assert.True(Window.command1.Enabled And Window.mnuTORRATIA.Enabled))
    End Sub

    <Fact>
    Public Sub RecursiveQueryCompressesTheMissingFileFromASubfolder()
        Dim root As String = Game(4, "DM-A.ut2|3000")
        Directory.CreateDirectory(root & "/Maps/Sub")
        ' DM-D sits only under Maps/Sub, so only a recursive search finds it. It is missing
        ' because only DM-A's file is served.
        File.Copy(root & "/Maps/DM-A.ut2", root & "/Maps/Sub/DM-D.ut2")
        Dim result As String = Query(Window.mnuLqt, Redirect("DM-A.ut2.uz2"), True, True)
        Assert.Contains(Missing("DM-D.ut2"), result)
        Assert.Matches("Sub.DM-D.ut2\r\nCompressing....OK \| Moving....OK     \d+K \(\d+%\)", result)
        Assert.Contains("1 file(s) compresssed/moved successfully", result)
        Assert.True(File.Exists(root & "/Compressed/DM-D.ut2.uz2"))
    End Sub

    <Fact>
    Public Sub HttpListingIsCachedUntilClearCache()
        Dim root As String = Game(4, "DM-A.ut2|3000")
        Dim url As String = "http://127.0.0.1:" & Serve(False, Redirect("DM-A.ut2.uz2")) & "/"
        ' With cachehtml on, the HTTP query saves the listing as ~templist.txt in the uccpath
        ' folder, which is System.
        Run(Sub() Form1.cachehtml = True)
        Assert.Contains("File listing cached.", Query(Window.mnuHqt, url))
        Assert.True(File.Exists(root & "/System/~templist.txt"))
        File.AppendAllText(root & "/System/~templist.txt", "<a href=""DM-Cut.ut2.uz2""")
        ' This click reads the saved listing rather than asking the server again, as "Using cached
        ' look up.." shows.
        Run(Sub() Window.command1.PerformClick())
        Assert.Contains("Using cached look up..", Status())
        Assert.Contains("1 files found on redirect server", Status())
        Run(Sub() Window.mnuClear_Cache.PerformClick())
        ' Equal rather than Contains checks that Clear Cache replaced the whole status text. The
        ' second click finds no cache file and says so.
        Assert.Equal("Cache cleared." & vbCrLf, Status())
        Run(Sub() Window.mnuClear_Cache.PerformClick())
        Assert.Equal("Cache file not present." & vbCrLf, Status())
    End Sub

    <Fact>
    Public Sub CleanDropsExtensionsShortAutoNamesTheCacheFolderAndListedNames()
        ' Six files are found, counting DM-Cached in the cache folder below. map.uz2 is dropped by
        ' its extension, auto1.unr as a short auto name, DM-Cached for its folder and DM-Listed by
        ' the list. That leaves DM-A and autoplay.unr, so 2 are valid.
        Dim root As String = Game(4, "DM-A.ut2|3000", "map.uz2|100", "auto1.unr|100", "autoplay.unr|100", "DM-Listed.ut2|100")
        Directory.CreateDirectory(root & "/Maps/Cache")
        File.WriteAllText(root & "/Maps/Cache/DM-Cached.ut2", "")
        ' The custom list is a file under the program's folder and is shared between tests, so it
        ' is emptied right after the query. Its lowercase entry still matches DM-Listed.ut2.
        Dim list As String = Form1.apppath & "/elists/UT2004/2k4custom.ini"
        File.WriteAllText(list, "dm-listed.ut2" & vbCrLf)
        Run(Sub()
                ' Pointing cfolder inside Maps means the recursive search walks the cache folder,
                ' which the clean step must then drop.
                Form1.cfolder = root & "/Maps/Cache"
                Form1.elist_touse = "Custom (2k4custom.ini)"
            End Sub)
        ' The redirect is empty, so every valid file is reported missing.
        Dim result As String = Query(Window.mnuLqt, Redirect(), True)
        File.WriteAllText(list, "")
        Assert.Contains("1 items in exception list", result)
        Assert.Contains("Found 6 unreal files locally.  2 are valid.", result)
        Assert.Contains(Missing("DM-A.ut2", "autoplay.unr"), result)
    End Sub

    <Fact>
    Public Sub CleanDroppingEveryFileLeavesNoneValid()
        ' Both files are dropped: 2 are found and 0 are valid. With nothing left to miss, the
        ' query reports that every file was found.
        Game(4, "auto1.unr|100", "map.uz2|100")
        Dim result As String = Query(Window.mnuLqt, Redirect())
        Assert.Contains("Found 2 unreal files locally.  0 are valid.", result)
        Assert.Contains("All of your files where found", result)
    End Sub

    <Fact>
    Public Sub Ut1SkipsSmallFilesWhenSet()
        ' Mode 1 is UT1. With TOsmall set, the 4000-byte map is skipped and only the 5000-byte map
        ' is reported missing.
        Game(1, "DM-Small.unr|4000", "DM-Big.unr|5000")
        Run(Sub() Form1.TOsmall = True)
        Assert.Contains(Missing("DM-Big.unr"), Query(Window.mnuLqt, Redirect()))
    End Sub

    <Fact>
    Public Sub U2xmpCustomListChosenInSettingsIsUsedAndALabelNamingNoListUsesNone()
        Game(3, "DM-A.ut2|3000", "DM-Listed.ut2|3000")
        Dim list As String = Form1.apppath & "/elists/U2XMP/u2xmpcustom.ini"
        File.WriteAllText(list, "dm-listed.ut2" & vbCrLf)
        Run(Sub()
                Window.MenuItem1.PerformClick()
                ' Last takes the Settings window opened most recently.
                Dim settings As Form3 = Application.OpenForms.OfType(Of Form3)().Last()
                ' Choosing the U2XMP custom list in Settings and saving makes the query drop
                ' DM-Listed, so only DM-A is missing.
                settings.ComboBox1.SelectedItem = "Custom (u2xmpcustom.ini)"
                settings.Button1.PerformClick()
            End Sub)
        Dim result As String = Query(Window.mnuLqt, Redirect())
        ' This label names no list file in the U2XMP folder, so nothing is excluded and both maps
        ' are missing.
        Run(Sub() Form1.elist_touse = "Custom (xmpcustom.ini)")
        Dim unlisted As String = Query(Window.mnuLqt, Redirect())
        File.WriteAllText(list, "")
        Assert.Contains(Missing("DM-A.ut2"), result)
        Assert.Contains("2 file(s) missing on the redirect server.", unlisted)
    End Sub

    <Fact>
    Public Sub RedirectFileListGoesToTheStatusBoxOrAFile()
        Dim root As String = Game(4)
        Dim url As String = "http://127.0.0.1:" & Serve(False, Redirect("A.ut2.uz2", "B.ut2.uz2")) & "/"
        Run(Sub()
                Window.mnuHqt.PerformClick()
                Window.Text2.Text = url
            End Sub)
        ' Answering No keeps the list in the status box. The second run answers Yes, then types
        ' the file name into the Save dialog.
        Answer(Click("No"))
        Run(Sub() Window.mnuRedirect_list.PerformClick())
        Assert.Contains("2 Files found on redirect server", Status())
        Assert.Contains("A.ut2" & vbCrLf & "B.ut2" & vbCrLf, Status())
        Answer(Click("Yes"), Click("Save", root & "/list.txt"))
        Run(Sub() Window.mnuRedirect_list.PerformClick())
        ' Each name loses its .uz2 suffix, and the saved file ends with an extra blank line.
        Assert.Equal("A.ut2" & vbCrLf & "B.ut2" & vbCrLf & vbCrLf, File.ReadAllText(root & "/list.txt"))
    End Sub

    <Fact>
    Public Sub SanityCheckComparesCompressedSizesWithTheRedirect()
        Dim root As String = Game(4)
        ' Same.uz2 is 8 bytes locally and on the server. Other.uz2 is larger locally, and Gone.uz2
        ' is not served, so 2 of the 3 fail.
        Dim url As String = "http://127.0.0.1:" & Serve(False, Redirect("Same.uz2", "Other.uz2")) & "/"
        Directory.CreateDirectory(root & "/Compressed")
        File.WriteAllText(root & "/Compressed/Same.uz2", "Same.uz2")
        File.WriteAllText(root & "/Compressed/Other.uz2", "Other.uz2 changed")
        File.WriteAllText(root & "/Compressed/Gone.uz2", "Gone.uz2")
        Run(Sub()
                Window.mnuHqt.PerformClick()
                Window.Text2.Text = url
                Window.mnuSanityCheck.PerformClick()
            End Sub)
        Dim result As String = Status()
        Assert.Contains("Other.uz2  --File size mismatch!", result)
        Assert.Contains("Gone.uz2  --", result)
        Assert.DoesNotContain("Same.uz2  --", result)
        Assert.Contains("2/3 files failed file size compare or returned 404.", result)
    End Sub

    <Fact>
    Public Sub RedirectCleanerListsFilesNotUsedLocally()
        Game(4, "DM-A.ut2|3000")
        ' DM-Old's compressed file has no local map, so the redirect cleaner reports it as unused.
        Dim served As String = Redirect("DM-A.ut2.uz2", "DM-Old.ut2.uz2")
        Run(Sub()
                Window.mnuLqt.PerformClick()
                Window.Text2.Text = served
                Window.MenuItem15.PerformClick()
            End Sub)
        Assert.Contains("Files on redirect, but missing locally:" & vbCrLf & "DM-Old.ut2.uz2" & vbCrLf, Status())
        Assert.Contains("Found 1 files on the redirect that aren't used locally", Status())
    End Sub

    <Fact>
    Public Sub CheckForUpdateComparesTheVersion()
        Dim site As String = Folder()
        ' WebClient1 uses http.server as its proxy. A proxied request carries the whole URL as its
        ' path, and this nested folder, named after that URL, lets the server answer with
        ' version2.txt.
        Directory.CreateDirectory(site & "/http:/updates.example/app")
        Dim port As Integer = Serve(False, site)
        Run(Sub() Window.WebClient1.Proxy = New WebProxy("127.0.0.1", port))
        ' Each reply pairs a version with the start of the status it should give. The versions are
        ' above, equal to and below the one reported as latest.
        For Each reply In {"9.99|New version available at http://new", "2.12|You are using the latest version.", "1.00|You have a newer version"}
            ' The version file holds the version number, a backslash, then a link.
            File.WriteAllText(site & "/http:/updates.example/app/version2.txt", reply.Split("|"c)(0) & "\http://new")
            Run(Sub() Window.mnuUpdate.PerformClick())
            Assert.StartsWith(reply.Split("|"c)(1), Status())
        Next
        ' A reply not in that form makes the check report that the site may be down.
        File.WriteAllText(site & "/http:/updates.example/app/version2.txt", "<html>Moved</html>")
        Run(Sub() Window.mnuUpdate.PerformClick())
        Assert.StartsWith("Update site may be down", Status())
    End Sub
End Class
