' Filters a scanned list of package files against game-specific rules and an optional exception
' list, and runs the external ucc.exe tool to unpack mods, list their contents and compute MD5s.
' clean works on parallel arrays of file names and directories passed ByRef, so the caller gets
' back the compacted arrays, the new count and a running removal tally. Its rules depend on
' form-level state shared with the rest of Form1: utversion picks the game, and flags such as
' useexcep, TOsmall, ignoredir and cscomp turn individual rules on. Each menu handler picks files
' with a dialog, starts ucc.exe from uccpath with redirected output, and passes that output to
' rtupd for display.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' fdata(i) and dirdata(i) describe the same entry, and entries 0 to nfiles-1 are read. Each
    ''' entry is either dropped or kept. Kept entries are gathered in order into new arrays that
    ''' replace the inputs. remvd grows by one per drop and is never reset here, so it can hold a
    ''' total across several calls.
    ''' </summary>
    Sub clean(ByRef fdata() As String, ByRef remvd As String, ByRef nfiles As String, ByRef dirdata() As String)
        Dim index, x, y, z, drop As Object
        Dim exceptionList, exceptlines, exceptout As Object
        Dim exceptstring As String
        Dim fdatanew, dirdatanew, nkept As Object
        ' The game number and the exception-list choice together select one ini file. A choice
        ' text that matches none of the four options leaves exceptionList unset, and the check
        ' below treats that as no list. Any other game number returns at once and leaves the
        ' arrays untouched.
        Select Case utversion
            Case 1
                If elist_touse = "Original Content" Then
                    exceptionList = apppath + "\elists\ut99\ut1.ini"
                End If
                If elist_touse = "Original & Bonus Pack Content" Then
                    exceptionList = apppath + "\elists\ut99\ut1&bonuses.ini"
                End If
                If elist_touse = "Custom (ut1custom.ini)" Then
                    exceptionList = apppath + "\elists\ut99\ut1custom.ini"
                End If
                If elist_touse = "Custom #2 (ut1custom2.ini)" Then
                    exceptionList = apppath + "\elists\ut99\ut1custom2.ini"
                End If
            Case 2
                If elist_touse = "Original Content" Then
                    exceptionList = apppath + "\elists\UT2003\2k3.ini"
                End If
                If elist_touse = "Original & Bonus Pack Content" Then
                    exceptionList = apppath + "\elists\UT2003\2k3&bonuses.ini"
                End If
                If elist_touse = "Custom (2k3custom.ini)" Then
                    exceptionList = apppath + "\elists\UT2003\2k3custom.ini"
                End If
                If elist_touse = "Custom #2 (2k3custom2.ini)" Then
                    exceptionList = apppath + "\elists\UT2003\2k3custom2.ini"
                End If
            Case 3
                If elist_touse = "Original Content" Then
                    exceptionList = apppath + "\elists\U2XMP\u2xmp.ini"
                End If
                If elist_touse = "Original & Bonus Pack Content" Then
                    exceptionList = apppath + "\elists\U2XMP\u2xmp&bonuses.ini"
                End If
                If elist_touse = "Custom (u2xmpcustom.ini)" Then
                    exceptionList = apppath + "\elists\U2XMP\u2xmpcustom.ini"
                End If
                If elist_touse = "Custom #2 (u2xmpcustom2.ini)" Then
                    exceptionList = apppath + "\elists\U2XMP\u2xmpcustom2.ini"
                End If
            Case 4
                If elist_touse = "Original Content" Then
                    exceptionList = apppath + "\elists\UT2004\2k4.ini"
                End If
                If elist_touse = "Original & Bonus Pack Content" Then
                    exceptionList = apppath + "\elists\UT2004\2k4&bonuses.ini"
                End If
                If elist_touse = "Custom (2k4custom.ini)" Then
                    exceptionList = apppath + "\elists\UT2004\2k4custom.ini"
                End If
                If elist_touse = "Custom #2 (2k4custom2.ini)" Then
                    exceptionList = apppath + "\elists\UT2004\2k4custom2.ini"
                End If
            Case Else
                drop = True
                Exit Sub
        End Select

        ' -1 means no list lines, also when no list is named.
        exceptout = -1
        If useexcep And exceptionList <> "" Then

            ' A missing file is only reported. The GoTo skips the read and leaves exceptout at -1,
            ' so the scan stage does no matching.
            If System.IO.File.Exists(exceptionList) Then
                FileOpen(1, exceptionList, OpenMode.Input)
            Else
                rtupd("Exception list not found, proceeding without.", False, True)
                GoTo jump2
            End If

            ' Each line becomes one entry, lowercased so it can be compared with the lowercased
            ' file names. exceptout ends as the last index: a three-line file gives 2, and the log
            ' then reports 3 items.
            Do While EOF(1) = False
                exceptstring = LineInput(1)
                exceptout += 1
                ReDim Preserve exceptlines(exceptout)
                exceptlines(exceptout) = LCase(exceptstring)
            Loop

            FileClose(1)
            If exceptout = -1 Then
                rtupd("No items found in exception list--proceeding without", False, True)
            Else
                rtupd(exceptout + 1 & " items in exception list", False, True)
            End If
jump2:
        End If

        ' The lengths and lowercased forms of the two folders are worked out once, outside the
        ' loop, for the prefix tests used when ignoredir is set.
        Dim dlen, clen, lcfolder, ldecomp As Object
        dlen = Len(decomppath)
        clen = Len(cfolder)
        lcfolder = LCase(cfolder)
        ldecomp = LCase(decomppath)

        ' drop is the drop flag for the current entry. It is cleared only after a drop, so each
        ' entry starts with it False.
        For index = 0 To CDbl(nfiles) - 1
            ' When case-sensitive comparison is off, the stored name itself is uppercased, so the
            ' kept entries change too. The tests below always use the lowercased copy in x.
            If cscomp = False Then fdata(index) = UCase(fdata(index))
            ' For the first game with TOsmall set, a file of 4096 bytes or fewer is dropped: a
            ' 4096-byte file goes and a 4097-byte file stays. The size is read from disk at the
            ' joined directory and name.
            If CDbl(utversion) = 1 AndAlso TOsmall AndAlso FileLen(dirdata(index) + "\" + fdata(index)) < 4097 Then drop = True
            x = LCase(fdata(index))
            y = LCase(dirdata(index))

            ' Each extension test compares the last 3 to 7 characters of the lowercased name, so
            ' case does not matter: MAP.UZ2 ends in .uz2 and is dropped. .uz and .uz2 need
            ' separate tests because the last three characters of .uz2 are uz2. Several tests may
            ' set drop for the same entry, which changes nothing.
            If Microsoft.VisualBasic.Right(x, 4) = ".url" Then drop = True
            If Microsoft.VisualBasic.Right(x, 4) = ".upl" Then drop = True
            If Microsoft.VisualBasic.Right(x, 4) = ".uxx" Then drop = True
            If Microsoft.VisualBasic.Right(x, 4) = ".upp" Then drop = True
            If Microsoft.VisualBasic.Right(x, 3) = ".uc" Then drop = True
            If Microsoft.VisualBasic.Right(x, 4) = ".uz2" Then drop = True
            If Microsoft.VisualBasic.Right(x, 4) = ".uvx" Then drop = True
            If Microsoft.VisualBasic.Right(x, 3) = ".uz" Then drop = True
            If Microsoft.VisualBasic.Right(x, 7) = ".ut2mod" Then drop = True
            If Microsoft.VisualBasic.Right(x, 5) = ".uhtm" Then drop = True
            If Microsoft.VisualBasic.Right(x, 6) = ".uproj" Then drop = True
            If Microsoft.VisualBasic.Right(x, 6) = ".utmod" Then drop = True
            If Microsoft.VisualBasic.Right(x, 5) = ".umod" Then drop = True
            If Microsoft.VisualBasic.Right(x, 4) = ".ucl" Then drop = True
            If Microsoft.VisualBasic.Right(x, 7) = ".ut4mod" Then drop = True
            If Microsoft.VisualBasic.Right(x, 4) = ".zzz" Then drop = True

            ' A name that starts with auto and is shorter than 10 characters is dropped: auto.ini
            ' has 8 characters and goes, while autoplay.u has 10 and stays.
            If Microsoft.VisualBasic.Left(x, 4) = "auto" And Len(x) < 10 Then
                drop = True
            End If

            If ignoredir = True Then
                ' This is a prefix match on the lowercased directory, so it drops entries in the
                ' output or decompression folder and in any subfolder. A sibling path that merely
                ' starts with the same text also matches, for example c:\out2 when the folder is
                ' c:\out.
                If Microsoft.VisualBasic.Left(y, clen) = lcfolder Then
                    drop = True
                End If
                If Microsoft.VisualBasic.Left(y, dlen) = ldecomp Then
                    drop = True
                End If
            End If

            ' The exception scan runs only when a list was read and no earlier rule dropped the
            ' entry. It compares the whole lowercased file name, without its directory, and stops
            ' at the first hit.
            If useexcep And (exceptout + 1 > 0) And drop = False Then
                For z = 0 To exceptout
                    If x = exceptlines(z) Then
                        drop = True
                        Exit For
                    End If
                Next
            End If

            ' Dropped entries are blanked and counted. remvd is a string, so it is converted,
            ' incremented and stored back. drop is reset here so the next entry starts clear.
            If drop = True Then
                drop = False
                fdata(index) = ""
                dirdata(index) = ""
                remvd = CDbl(remvd) + 1
            Else
                ' A kept entry is appended at index nkept, which is also the number kept so far.
                ReDim Preserve fdatanew(nkept), dirdatanew(nkept)
                fdatanew(nkept) = fdata(index)
                dirdatanew(nkept) = dirdata(index)
                nkept += 1
            End If
        Next

        ' When every entry is dropped, fdata and dirdata keep their blanked slots and nfiles
        ' becomes 0.
        If nkept > 0 Then
            ' ReDim without Preserve throws away the old contents, then Array.Copy writes back
            ' only the nkept kept entries, starting at index 0.
            ReDim fdata(nkept), dirdata(nkept)
            Array.Copy(fdatanew, fdata, nkept)
            Array.Copy(dirdatanew, dirdata, nkept)
            nfiles = nkept
        Else
            nfiles = 0
        End If

    End Sub

    ''' <summary>
    ''' Unpacks a mod with ucc umodunpack -x. The package is copied into the ucc folder and the copy
    ''' is unpacked; the copy is deleted afterwards unless the chosen file was already in that
    ''' folder. disable_items is paired with enable_items on every way out, including a cancelled
    ''' dialog.
    ''' </summary>
    Private Sub mnuUinstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUinstall.Click

        Dim imod As Object
        Dim uccstring As String
        Dim uccwait As System.Diagnostics.Process
        Dim uccstart As System.Diagnostics.ProcessStartInfo
        Dim outst As System.IO.StreamReader
        Dim dext As Object
        Dim qt As String = """"
        Dim opendia As New OpenFileDialog
        disable_items()

        ' Only games 2 and 4 have a mod file type. The filter offers the matching extension first
        ' and All Files second.
        Select Case utversion
            Case 2
                dext = "*.ut2mod"
            Case 4
                dext = "*.ut4mod"
            Case Else
                enable_items()
                Exit Sub
        End Select

        opendia.Filter = "Unreal Mod Files (" & dext & ")|" & dext & "|All Files (*.*)|*.*"
        If opendia.ShowDialog() = DialogResult.OK Then
            imod = opendia.FileName
            Dim imoddir, imodfile, filepresent, tmpfile As Object

            imoddir = Path.GetDirectoryName(imod)
            imodfile = Path.GetFileName(imod)
            tmpfile = uccpath & "\" & imodfile

            ' Compared without case and trailing backslash, as Windows names folders, so a package
            ' in the ucc folder is never deleted as its own copy.
            If StrComp(imoddir.TrimEnd("\"c), uccpath.TrimEnd("\"c), CompareMethod.Text) = 0 Then
                filepresent = True
            Else

                ' An existing file with the same name is removed first, because File.Copy without
                ' the overwrite flag throws when the target exists.
                If File.Exists(tmpfile) Then
                    Kill(tmpfile)
                End If
                File.Copy(imod, tmpfile)
            End If

            rtupd("Unpacking " & imod, True, True)

            If File.Exists(uccpath + "\ucc.exe") = False Then
                rtupd("Path to ucc.exe isn't valid.  Check settings.", True, True)
                enable_items()
                Exit Sub
            End If

            ' ChDir sets the folder ucc.exe starts in, since the child inherits the current
            ' directory and uccstart, which replaces the default StartInfo below, names none.
            ChDir(uccpath)
            uccwait = New System.Diagnostics.Process
            uccstart = New System.Diagnostics.ProcessStartInfo(uccpath & "\ucc.exe", "umodunpack -x " & qt & tmpfile & qt)
            uccwait.StartInfo.WorkingDirectory = uccpath
            ' UseShellExecute must be False for RedirectStandardOutput to work. The output is
            ' collected and written to the status display rather than shown in a console window.
            uccstart.UseShellExecute = False
            uccstart.RedirectStandardOutput = True
            uccwait.StartInfo = uccstart
            uccwait.StartInfo.CreateNoWindow = True
            uccwait.Start()
            ' The output is read to its end before the wait, so ucc never blocks on a full pipe.
            outst = uccwait.StandardOutput()
            uccstring = outst.ReadToEnd()
            uccwait.WaitForExit()
            rtupd(uccstring, False, True)
            uccwait.Close()
            ' filepresent is set True only when the file was picked from the ucc folder itself.
            ' Otherwise it stays Nothing, which compares equal to False, so the temporary copy is
            ' deleted.
            If filepresent = False Then
                Kill(tmpfile)
            End If
        End If
        enable_items()
    End Sub

    ''' <summary>
    ''' Lists a mod's contents with umodunpack -l, using the chosen path where it is, with no copy
    ''' into the ucc folder. The quotes around the path keep spaces from splitting the argument.
    ''' </summary>
    Private Sub mnuUList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUList.Click

        Dim imod As Object
        Dim uccstring As String
        Dim uccwait As System.Diagnostics.Process
        Dim uccstart As System.Diagnostics.ProcessStartInfo
        Dim outst As System.IO.StreamReader
        Dim dext As Object
        Dim qt As String = """"
        Dim opendia As New OpenFileDialog

        Select Case utversion
            Case 2
                dext = "*.ut2mod"
            Case 4
                dext = "*.ut4mod"
            Case Else
                Exit Sub
        End Select

        opendia.Filter = "Unreal Mod Files (" & dext & ")|" & dext & "|All Files (*.*)|*.*"
        If opendia.ShowDialog() = DialogResult.OK Then
            imod = opendia.FileName
            rtupd("Unpacking " & imod, True, True)

            If File.Exists(uccpath + "\ucc.exe") = False Then
                rtupd("Path to ucc.exe isn't valid.  Check settings.", True, True)
                Exit Sub
            End If

            ChDir(uccpath)
            uccwait = New System.Diagnostics.Process
            uccstart = New System.Diagnostics.ProcessStartInfo(uccpath & "\ucc.exe", "umodunpack -l " & qt & imod & qt)
            uccwait.StartInfo.WorkingDirectory = uccpath
            uccstart.UseShellExecute = False
            uccstart.RedirectStandardOutput = True
            uccwait.StartInfo = uccstart
            uccwait.StartInfo.CreateNoWindow = True
            uccwait.Start()
            ' The output is read to its end before the wait, so ucc never blocks on a full pipe.
            outst = uccwait.StandardOutput()
            uccstring = outst.ReadToEnd()
            uccwait.WaitForExit()
            rtupd(uccstring, False, True)
            uccwait.Close()
        End If

    End Sub


    ''' <summary>
    ''' Runs ucc mastermd5 -f once for each selected file, one process at a time, and sends each
    ''' result to the status display and the console. The filter *.u* matches any extension that
    ''' starts with u.
    ''' </summary>
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        Dim opendia As New OpenFileDialog
        rtupd("", True, False)
        opendia.Filter = "*.u*|*.u*"
        opendia.Multiselect = True
        If opendia.ShowDialog() = DialogResult.OK Then

            For Each lmfile As String In opendia.FileNames
                Dim umd5 As System.Diagnostics.Process
                Dim umd5i As System.Diagnostics.ProcessStartInfo
                Dim outst As System.IO.StreamReader
                Dim uccout As String
                umd5 = New System.Diagnostics.Process
                umd5i = New System.Diagnostics.ProcessStartInfo(uccpath & "\ucc.exe", "mastermd5 -f """ & lmfile & """")
                umd5i.UseShellExecute = False
                umd5i.RedirectStandardOutput = True
                umd5.StartInfo = umd5i
                umd5.StartInfo.CreateNoWindow = True
                umd5.StartInfo.WorkingDirectory = uccpath
                umd5.Start()
                umd5.WaitForExit()
                outst = umd5.StandardOutput()
                uccout = outst.ReadToEnd()
                rtupd(uccout, False, True)
                System.Console.WriteLine(uccout)
                umd5.Close()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the same per-file loop as the -f handler above, but passes -q to mastermd5.
    ''' </summary>
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click

        Dim opendia As New OpenFileDialog
        Dim lmfile As String
        rtupd("", True, False)
        opendia.Filter = "*.u*|*.u*"
        opendia.Multiselect = True
        If opendia.ShowDialog() = DialogResult.OK Then

            For Each lmfile In opendia.FileNames

                Dim umd5 As System.Diagnostics.Process
                Dim umd5i As System.Diagnostics.ProcessStartInfo
                Dim outst As System.IO.StreamReader
                Dim uccout As String
                umd5 = New System.Diagnostics.Process
                umd5i = New System.Diagnostics.ProcessStartInfo(uccpath & "\ucc.exe", "mastermd5 -q """ & lmfile & """")
                umd5i.UseShellExecute = False
                umd5i.RedirectStandardOutput = True
                umd5.StartInfo = umd5i
                umd5.StartInfo.CreateNoWindow = True
                umd5.StartInfo.WorkingDirectory = uccpath
                umd5.Start()
                umd5.WaitForExit()
                outst = umd5.StandardOutput()
                uccout = outst.ReadToEnd()
                rtupd(uccout, False, True)
                System.Console.WriteLine(uccout)
                umd5.Close()
            Next
        End If
    End Sub

    Private Sub rtstatus_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtstatus.TextChanged

    End Sub


    ''' <summary>
    ''' Shows the paths of the dropped files in a message box, one per line. FileDrop data arrives
    ''' as a string array, and Join separates the paths with CRLF.
    ''' </summary>
    Private Sub rtstatus_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles rtstatus.DragDrop
        MsgBox(Join(CType(e.Data.GetData(DataFormats.FileDrop), String()), vbCrLf))
    End Sub
End Class
