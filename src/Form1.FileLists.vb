Imports System.IO


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' State 12 is the transfer control's response-completed state; only then is the whole reply
    ''' read and written to ~ftpdump. get_ftp attaches it for its listing and then removes it.
    ''' </summary>
    Sub Inet1_StateChanged(ByVal sender As System.Object, ByVal e As AxInetCtlsObjects.DInetEvents_StateChangedEvent)
        ' Only state 12 is handled here; every other state change passes through without action.
        Select Case e.state
            Case 12
                Dim chunk, data, retdata1
                ' The first chunk is read before the loop, so an empty reply skips the loop and
                ' leaves retdata1 empty. After that, chunks of up to 512 are appended until a
                ' zero-length chunk comes back.
                data = Inet1.GetChunk(512, chunk)
                retdata1 = data
                Do While Len(data) > 0
                    data = Inet1.GetChunk(512, chunk)
                    retdata1 = retdata1 & data
                Loop
                If retdata1 <> "" Then
                    'Nothing to write.  Just in case.
                    'Testing for this later.
                    FileOpen(3, uccpath & "\~ftpdump", OpenMode.Output)
                    PrintLine(3, retdata1)
                    FileClose(3)
                End If
        End Select
    End Sub


    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' The readme is handed to explorer through the shell, which opens it with whatever program
        ' handles .htm files.
        Shell("explorer " & apppath & "\Help\TORRATIA Readme.htm", AppWinStyle.MinimizedFocus)
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' A closed form is disposed and cannot be shown again, so a new instance is made whenever
        ' the old one has been closed.
        If frmabout.IsDisposed Then frmabout = New frmAbout
        frmabout.Show()
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        rtupd("", True, True)
    End Sub

    Private Sub mnuHqt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHqt.Click
        ' Each query-type handler deletes ~templist.txt before switching, as MenuItem15_Click and
        ' the version handler also do.
        If File.Exists(uccpath & "\~templist.txt") Then Kill(uccpath & "\~templist.txt")
        ' MenuItem15_Click dispatches on this value: 1 goes to get_http, 2 to get_ftp and 3 to
        ' get_local.
        qtype = 1
        mnuHqt.Checked = True
        mnuFqt.Checked = False
        mnuLqt.Checked = False
        StatusBar1.Panels(1).Text = "Query type:  HTTP"
        mnuSanityCheck.Enabled = True
        Text2.Enabled = True
        Text2.Text = rurl
        Label2.Text = "Redirect server to query (URL):"
        ' The folder-browse button is shown only in local mode, where Text2 holds a folder path.
        Button1.Visible = False

    End Sub

    Private Sub mnuFqt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFqt.Click
        If File.Exists(uccpath & "\~templist.txt") Then Kill(uccpath & "\~templist.txt")
        qtype = 2
        mnuHqt.Checked = False
        mnuFqt.Checked = True
        mnuLqt.Checked = False
        StatusBar1.Panels(1).Text = "Query type:  FTP"
        mnuSanityCheck.Enabled = False
        Text2.Enabled = False
        ' In FTP mode Text2 is disabled and only shows a notice; its text is not used as a server
        ' address here.
        Text2.Text = "Server specified in 'FTP Settings' will be used"
        Label2.Text = "Redirect server to query (FTP):"
        Button1.Visible = False

    End Sub

    Private Sub mnuLqt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLqt.Click
        If File.Exists(uccpath & "\~templist.txt") Then Kill(uccpath & "\~templist.txt")
        qtype = 3
        mnuHqt.Checked = False
        mnuFqt.Checked = False
        mnuLqt.Checked = True
        StatusBar1.Panels(1).Text = "Query type: Local"
        mnuSanityCheck.Enabled = False
        Text2.Enabled = True
        ' get_local reads its folder from Text2.Text, so this restores the saved local path as the
        ' default.
        Text2.Text = qfileloc
        Label2.Text = "File path to query (Locally):"
        Button1.Visible = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim location
        If Text2.Text = "" Then
            ' With no current text the browser opens with no starting folder; otherwise it starts
            ' at the folder already typed.
            location = BrowseDirectorysOnly.BrowseForFolder(Me, "Select A Directory", "")
        Else : location = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", Text2.Text)
        End If
        ' A zero-length result leaves the previous path in Text2 untouched.
        If Len(location) > 0 Then
            Text2.Text = location
        End If
    End Sub

    ''' <summary>
    ''' Fills mdata with the names of files in the Text2 folder that match *.compext, each with that
    ''' extension cut off. tcount ends as the index of the last name, or -1 when nothing matches.
    ''' </summary>
    Sub get_local(ByRef tcount As Integer, ByRef mdata() As String, ByRef offset As Integer, ByRef compext As String, ByRef errflag As Integer, ByRef cacheans As Boolean)
        rtupd("Getting file listing via Local Dir, please wait...", False, True)
        tcount = -1

        ReDim mdata(0)
        Dim folder, searchstr
        folder = Text2.Text
        'strip the trailing backslash if it's there.
        If Strings.Right(folder, 1) = "\" Then
            folder = Strings.Left(folder, Len(folder) - 1)
        End If
        ' For example, folder "C:\redir\" with compext "uz2" becomes the pattern "C:\redir\*.uz2"
        ' once the backslash is trimmed.
        searchstr = folder & "\*." & compext
        mdata(0) = Dir(searchstr)
        If mdata(0) <> "" Then
            tcount = 0
            ' Cutting Len(compext)+1 characters removes the dot and the extension: "Map.ut2.uz2"
            ' (11 chars) minus 4 gives "Map.ut2".
            mdata(0) = Strings.Left(mdata(0), Len(mdata(0)) - Len(compext) - 1)
        Else
            tcount = -1
            Exit Sub
        End If
        Dim fdata
        ' A non-empty seed is needed only so the loop runs at least once.
        fdata = "1"
        Do While fdata <> ""
            ' Dir() with no argument continues the search started above and returns "" when the
            ' matches run out.
            fdata = Dir()
            tcount = tcount + 1
            ReDim Preserve mdata(tcount)
            mdata(tcount) = fdata
            If fdata <> "" Then
                mdata(tcount) = Strings.Left(mdata(tcount), Len(mdata(tcount)) - Len(compext) - 1)
            End If
        Loop
        ' The final "" is still stored and counted, so one is taken off. With three matches tcount
        ' reaches 3 and ends at 2, the index of the last real name.
        tcount = tcount - 1
    End Sub


    Private Sub mnuU2XMPm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuU2XMPm.Click
        ' Choosing the version that is already active does nothing, so settings are not rewritten.
        If mnuU2XMPm.Checked = True Then Exit Sub
        If File.Exists(uccpath & "\~templist.txt") Then Kill(uccpath & "\~templist.txt")
        ' writereg runs while utversion still holds the old value, and readreg runs after it is
        ' set to 3. Any version-dependent work in them therefore sees the old version first and
        ' the new one second.
        writereg()
        utversion = 3
        readreg()
        mnuUT1m.Checked = False
        mnuUT2k3m.Checked = False
        mnuU2XMPm.Checked = True
        mnuUT2k4.Checked = False
        rtstatus.Text = ""
        mnuUinstall.Enabled = False
        mnuUList.Enabled = False
    End Sub

    ''' <summary>
    ''' Lists files matching *.u* in the Text1 folder, but records fileloc as the directory of each
    ''' one. nfiles ends as the number of real names; one trailing empty slot remains in both
    ''' arrays.
    ''' </summary>
    Public Sub filelist(ByRef fdata() As String, ByRef dirdata() As String, ByRef nfiles As Integer, ByRef errorflag As String)
        rtupd("Getting directory listing of " & Text1.Text & " folder...", False, True)
        Dim data
        ' The pattern matches any extension beginning with "u".
        data = Dir(Text1.Text & "\*.u*")
        If data <> "" Then
            ReDim fdata(0)
            ReDim dirdata(0)
            fdata(0) = data
            dirdata(0) = fileloc
            nfiles = 1
            Do While data <> ""
                ReDim Preserve fdata(nfiles)
                ReDim Preserve dirdata(nfiles)
                data = Dir()
                fdata(nfiles) = data
                dirdata(nfiles) = fileloc
                nfiles = nfiles + 1
            Loop
            ' Tracing two matches: nfiles is 1 after the first, 2 after the second and 3 after the
            ' closing "", then ends at 2.
            nfiles = nfiles - 1
        Else
            rtupd("No unreal related files found in " & fileloc, True, True)
            ' Callers test this as the string "True", not a Boolean.
            errorflag = "True"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Writes a batch file that runs "dir /s/b" into a text file, runs it, then splits each full
    ''' path it lists into a file name and a directory.
    ''' </summary>
    Public Sub filelist_recursive(ByRef fdata() As String, ByRef dirdata() As String, ByRef nfiles As Integer, ByRef errorflag As String)
        ' The quote character wraps every path in the batch commands so that folders with spaces
        ' survive.
        Dim q As String = Chr(34)
        rtupd("Getting recursive directory listing of " & Text1.Text & " folder...", False, True)
        Dim batfile, data, outfile
        batfile = uccpath & "\~RSClist.bat"
        outfile = uccpath & "\~RSCfilelist.txt"
        'Open the batch file for writing
        FileOpen(4, batfile, OpenMode.Output)

        'Write to it.
        PrintLine(4, "dir /s/b " & q & fileloc & "\*.u*" & q & " >" & q & outfile & q)
        'For external call.
        PrintLine(4, "del " & q & batfile & q)

        ' Close the file.
        FileClose(4)
        ' Passing True for Wait blocks until the batch has finished, so the output file is
        ' complete before it is opened below.
        Shell(Environ("COMSPEC") & " /c " & q & batfile & q, AppWinStyle.Hide, True)
        'Open file for reading
        If Not File.Exists(outfile) Then
            rtupd("Error opening file listing!", True, True)
            errorflag = "True"
            Exit Sub
        End If
        FileOpen(4, outfile, OpenMode.Input)
        ReDim dirdata(0)
        ReDim fdata(0)
        Do While EOF(4) = False
            data = LineInput(4)
            ' nfiles is used as the next index and is not reset here, so counting continues from
            ' the value the caller passed in.
            ReDim Preserve dirdata(nfiles)
            ReDim Preserve fdata(nfiles)
            fdata(nfiles) = Path.GetFileName(data)
            dirdata(nfiles) = Path.GetDirectoryName(data)
            nfiles = nfiles + 1
        Loop
        FileClose(4)
        ' The listing file is removed after reading; the batch file has already deleted itself as
        ' its last command.
        Kill(outfile)

        If nfiles = 0 Then
            rtupd("No unreal related files found locally!", True, True)
            errorflag = "True"
            Exit Sub
        End If

    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        MsgBox("Select multiple files by holding down ctrl.")
        ' The compress handler is called directly with "" and Nothing standing in for its sender
        ' and event arguments.
        MnuCompress_Click("", Nothing)
    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        MsgBox("Select multiple files by holding down ctrl.")
        mnuDecompress_Click("", Nothing)
    End Sub

    Private Sub mnuConvertCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConvertCache.Click
        ' The form is recreated if it was closed, then its controls are filled from the stored
        ' cache settings.
        If frmcache.IsDisposed Then frmcache = New frmCache
        frmcache.Show()
        frmcache.TextBox1.Text = ccfolder
        frmcache.CheckBox1.Checked = CBool(cdelete)
        frmcache.CheckBox2.Checked = CBool(chierarchy)
        frmcache.CheckBox3.Checked = CBool(coverwrite)
    End Sub


    ''' <summary>
    ''' Fetches the redirect's file list, with the compressed extension cut off, and a local list of
    ''' *.u* files. It then reports every redirect entry that matches no local file name.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        If File.Exists(uccpath & "\~templist.txt") Then Kill(uccpath & "\~templist.txt")
        rtupd("Searching for files not used on gameserver, but still present on redirect", False, True)
        Dim tdata As String
        Dim offset As Integer
        Dim client_files() As String
        Dim cfile_count As String
        Dim cfile_dir() As String
        Dim error_flag As String
        Dim tcount As Integer
        Dim redirectlist() As String
        Dim redirect_error As Integer
        ' Version 1 uses .uz and passes offset = 1. Versions 2 to 4 use .uz2. Any other value
        ' leaves before anything is disabled.
        Select Case utversion
            Case "1"
                tdata = "uz"
                offset = 1
            Case "2"
                tdata = "uz2"
            Case "3"
                tdata = "uz2"
            Case "4"
                tdata = "uz2"
            Case Else
                Exit Sub
        End Select
        'Get the file listing from the redirect
        rtupd("Getting file list from redirect server, please wait...", True, True)
        ' From here on every exit must call enable_items, or the menus stay disabled.
        disable_items()
        Select Case qtype
            Case 1
                ' The string "False" is converted to the Boolean cacheans parameter.
                get_http(tcount, redirectlist, offset, tdata, redirect_error, "False")
            Case 2
                get_ftp(tcount, redirectlist, offset, tdata, redirect_error, "False")
            Case 3
                get_local(tcount, redirectlist, offset, tdata, redirect_error, "False")
            Case Else
                'This error should never appear
                enable_items()
                Exit Sub
        End Select
        ' A positive redirect_error ends the run without a report.
        If redirect_error > 0 Then
            enable_items()
            Exit Sub
        End If
        If tcount = -1 Then
            rtupd("No files found on redirect", False, True)
            enable_items()
            Exit Sub
        End If

        ' tcount is the last index, so tcount + 1 is the count.
        rtupd(tcount + 1 & " Files found on redirect server", False, True)

        If CheckBox1.Checked = True Then
            filelist_recursive(client_files, cfile_dir, cfile_count, error_flag)
        Else : filelist(client_files, cfile_dir, cfile_count, error_flag)
        End If
        If error_flag = "True" Then
            enable_items()
            Exit Sub
        End If

        rtupd("Found " & cfile_count & " unreal files locally.", False, True)

        'The manly O performance compare routine to find files not on
        'client, but on server.

        Dim i, j
        Dim exists_flag
        Dim listlen As Integer
        listlen = 0

        rtupd("======================================================", False, True)
        For i = 0 To tcount
            ' The upper bound of cfile_count - 1 keeps the search off the trailing empty slot that
            ' filelist leaves.
            For j = 0 To CDbl(cfile_count) - 1
                ' Names are compared whole, for example a redirect entry "Map.ut2", stripped from
                ' "Map.ut2.uz2", against a local "Map.ut2". Exit For leaves only the inner loop.
                If redirectlist(i) = client_files(j) Then
                    exists_flag = True
                    Exit For
                End If
            Next
            If exists_flag = False Then
                ' The heading is printed only just before the first missing file, so a run with no
                ' misses shows none.
                If listlen = 0 Then
                    rtupd("Files on redirect, but missing locally:", False, True)
                End If
                listlen = listlen + 1
                ' The compressed extension is added back so the name shown matches the file on the
                ' redirect.
                rtupd(redirectlist(i) & "." & tdata, False, True)
            End If
            ' The flag is cleared for each redirect entry, so a match does not carry over to the
            ' next one.
            exists_flag = False
        Next
        rtupd("======================================================", False, True)

        rtupd("Found " & listlen & " files on the redirect that aren't used locally", False, True)
        If listlen > 0 Then _
            rtupd("You can remove these files from your redirect if they aren't being used.", False, True)

        enable_items()
    End Sub
End Class
