' Runs the external ucc tool to compress or decompress Unreal package files chosen in a dialog,
' then copies or moves each result into a configured folder, reporting each step through rtupd. In
' all three file handlers the shared field utversion picks the compressed extension, and any value
' it does not list makes the handler return without doing anything. uccpath is the working folder
' for ucc, comppath and decomppath are the destinations, and copyfile chooses copy-then-delete
' over a move. The update check and the redirect listing wrap their work in disable_items and
' enable_items, calling enable_items on every exit taken after disabling.
Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compresses each selected file in turn and counts those that end up in comppath. If ucc
    ''' fails, or the copy or move fails, that file is reported as FAIL and the loop goes on to the
    ''' next file.
    ''' </summary>
    Private Sub MnuCompress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCompress.Click
        Dim x As Object
        Dim tuz As Object
        Dim compfile As Object
        Dim destfile As Object
        Dim ufile As Object
        ' Versions 2 to 4 share the "uz2" extension, while version 1 uses "uz".
        Select Case utversion
            Case 1
                tuz = "uz"
            Case 2
                tuz = "uz2"
            Case 3
                tuz = "uz2"
            Case 4
                tuz = "uz2"
            Case Else
                Exit Sub
        End Select
        ' s holds a double quote, so a path with spaces reaches ucc as one argument.
        Dim s As Object = Chr(34)
        Dim cmdline As Object
        Dim dlg As New OpenFileDialog()
        dlg.Filter = "Unreal Files (*.u*)|*.u*|All Files (*.*)|*.*"
        dlg.Multiselect = True
        Dim result As DialogResult = dlg.ShowDialog()
        Dim iEncountered As Object
        If result = DialogResult.OK Then
            Dim files As String() = dlg.FileNames
            Dim y As Object
            Dim n As Object
            Dim lenz As Object
            If Not Directory.Exists(comppath) Then
                Directory.CreateDirectory(comppath)
            End If
            rtupd("Compressing and moving files...", True, True)
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ' Maximum is the last index, so with three files the bar runs 0, 1, 2 and is full
            ' after the last file.
            ProgressBar1.Maximum = UBound(files)
            For x = 0 To UBound(files)
                cmdline = "ucc compress "
                compfile = files(x)
                ' The code looks for ucc's output beside the source with the extension appended:
                ' C:\Maps\DM-Test.unr gives C:\Maps\DM-Test.unr.uz2, and destfile becomes
                ' comppath\DM-Test.unr.uz2.
                ufile = files(x) & "." & tuz
                destfile = comppath & "\" & Path.GetFileName(ufile)
                Application.DoEvents()
                rtupd(compfile, False, True)
                rtupd("Compressing....", False, False)
                ' ucc runs with uccpath as the current folder, and this is set again for every
                ' file.
                ChDir(uccpath)
                ' Wait is True, so the call blocks until ucc exits and the File.Exists check below
                ' sees the finished output.
                Shell(cmdline & s & compfile & s, AppWinStyle.Hide, True)
                If System.IO.File.Exists(ufile) Then
                    rtupd("OK" & " | ", False, False)
                    ' Counted as soon as ucc's output exists, then decremented below if the output
                    ' does not reach destfile, so the total counts only files that arrived.
                    iEncountered = (iEncountered + 1)
                    ' When comppath is the source folder the output is already in place, so no
                    ' copy or move is made.
                    If Not ufile = destfile Then
                        If copyfile = True Then
                            rtupd("Copying....", False, False)
                            ' An existing destination is removed first because File.Copy and
                            ' File.Move with these arguments throw if the target already exists.
                            If System.IO.File.Exists(destfile) Then Kill(destfile)
                            System.IO.File.Copy(ufile, destfile)
                            System.IO.File.Delete(ufile)
                        Else
                            rtupd("Moving....", False, False)
                            If System.IO.File.Exists(destfile) Then Kill(destfile)
                            System.IO.File.Move(ufile, destfile)
                        End If
                    End If
                    If System.IO.File.Exists(destfile) Then
                        n = FileLen(compfile)
                        y = FileLen(destfile)
                        ' Gives the compressed size as a whole percentage of the original,
                        ' truncated by Int: 2,000,000 bytes compressed to 800,000 gives 40%.
                        lenz = Int(y / n * 100) & "%"
                        Dim lens
                        ' Sizes above 1,048,576 bytes show in whole megabytes and others in whole
                        ' kilobytes: 800,000 bytes gives Int(781.25), shown as 781K.
                        If y > 1048576 Then
                            lens = Int(y / 1048576) & "M"
                        Else
                            lens = Int(y / 1024) & "K"
                        End If
                        lens = "     " & lens & " " & "(" & lenz & ")"
                        rtupd("OK" & lens & vbCrLf, False, True)
                    Else
                        rtupd("FAIL" & vbCrLf, False, True)
                        iEncountered = (iEncountered - 1)
                    End If
                Else
                    rtupd("FAIL" & vbCrLf, False, True)
                End If
                ProgressBar1.Value = x
            Next
            ProgressBar1.Visible = False
            rtupd(iEncountered & " flie(s) compressed successfully.", False, True)
            rtupd("Compressed files moved to " & comppath, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Follows the compress handler's steps: runs ucc decompress on each chosen file, works out the
    ''' name ucc writes by stripping the extension, and copies or moves that file into decomppath.
    ''' </summary>
    Private Sub mnuDecompress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDecompress.Click
        Dim cmdline As Object
        Dim tuz As Object
        Dim x As Object
        Dim destfile As Object
        Dim srcfile As Object
        Dim dufile As Object
        Dim outfile As Object
        Dim ds As String
        Dim fext As String
        Select Case utversion
            Case 1
                tuz = "uz"
                fext = "UT1 Compressed files|*.uz"
            Case 2
                tuz = "uz2"
                fext = "UT2K3 Compressed files|*.uz2"
            Case 3
                tuz = "uz2"
                fext = "U2XMP Compressed files|*.uz2"
            Case 4
                tuz = "uz2"
                fext = "UT2K4 Compressed files|*.uz2"
            Case Else
                Exit Sub
        End Select
        ds = Chr(34)
        Dim dlg As New OpenFileDialog()
        dlg.Filter = fext
        dlg.Multiselect = True
        Dim result As DialogResult = dlg.ShowDialog()
        Dim iEncountered As Object
        If result <> DialogResult.OK Then Exit Sub
        Dim udfile As String() = dlg.FileNames
        ' Returns on an empty selection before the folder is created or the progress bar is shown.
        If UBound(udfile) = -1 Then Exit Sub
        If Not Directory.Exists(decomppath) Then
            Directory.CreateDirectory(decomppath)
        End If
        rtupd("Decompressing and moving files...", True, True)
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = UBound(udfile)
        For x = 0 To UBound(udfile)
            cmdline = "ucc decompress "
            srcfile = udfile(x)
            ' For version 1 the code looks for the output in uccpath under the bare file name, so
            ' C:\Maps\DM-Test.unr.uz gives uccpath\DM-Test.unr.
            If utversion = 1 Then
                dufile = Path.GetFileName(udfile(x))
                outfile = uccpath & "\" & VB.Left(dufile, Len(dufile) - Len(tuz) - 1)
            Else
                ' For other versions the output is looked for beside the source, with the
                ' extension and its dot cut off: "C:\Maps\DM-Test.unr.uz2" loses 4 characters and
                ' gives "C:\Maps\DM-Test.unr".
                outfile = VB.Left(srcfile, Len(srcfile) - Len(tuz) - 1)
            End If
            destfile = decomppath & "\" & Path.GetFileName(outfile)
            System.Windows.Forms.Application.DoEvents()
            rtupd(srcfile, False, True)
            rtupd("Decompressing....", False, False)
            ChDir(uccpath)
            Shell(cmdline & ds & srcfile & ds, AppWinStyle.Hide, True)
            If File.Exists(outfile) Then
                rtupd("OK" & " | ", False, False)
                iEncountered = (iEncountered + 1)
                ' Equal paths mean the output already sits in decomppath, so no copy or move is
                ' needed.
                If Not outfile = destfile Then
                    If copyfile = True Then
                        rtupd("Copying....", False, False)
                        If File.Exists(destfile) Then Kill(destfile)
                        File.Copy(outfile, destfile)
                        File.Delete(outfile)
                    Else
                        rtupd("Moving....", False, False)
                        If File.Exists(destfile) Then Kill(destfile)
                        File.Move(outfile, destfile)
                    End If
                End If
                If File.Exists(destfile) Then
                    rtupd("OK" & vbCrLf, False, True)
                Else
                    rtupd("FAIL" & vbCrLf, False, True)
                    ' Undoes the earlier increment, so the final count includes only files present
                    ' in decomppath.
                    iEncountered = (iEncountered - 1)
                End If
            Else
                rtupd("FAIL" & vbCrLf, False, True)
            End If
            ProgressBar1.Value = x
        Next
        ProgressBar1.Visible = False
        rtupd(iEncountered & " flie(s) decompressed successfully.", False, True)
        rtupd("Decompressed files moved to " & decomppath, False, True)
    End Sub

    ''' <summary>
    ''' Downloads a version text, splits it at the first backslash into a version and a link, and
    ''' compares the version with Versionstr to choose one of three messages.
    ''' </summary>
    Private Sub mnuUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdate.Click
        disable_items()
        ' A download error is caught here and reported, then error handling is reset and the
        ' handler returns with items enabled again.
        On Error Resume Next
        Dim data() As Byte = WebClient1.DownloadData("http://updates.example/app/version2.txt")
        If Err.Number > 0 Then
            rtupd("Error--" & Err.Description, True, True)
            Err.Clear()
            On Error GoTo 0
            enable_items()
            Exit Sub
        End If
        On Error GoTo 0
        Dim vva As Object = System.Text.Encoding.ASCII.GetString(data)
        ' A reply without the "\" separator, such as an empty reply or an error page, is no version.
        If InStr(1, vva, "\", CompareMethod.Text) = 0 Then
            rtupd("Update site may be down....try again later", True, True)
            enable_items()
            Exit Sub
        End If
        ' For a reply "2.1\somewhere", amp is 4, lnk becomes "somewhere" and vva becomes "2.1".
        Dim amp As Object = InStr(1, vva, "\", CompareMethod.Text)
        Dim lnk As Object = Mid(vva, amp + 1, Len(vva) - amp)
        vva = VB.Left(vva, amp - 1)
        ' The three checks apply >, = and < to the same operands, so at most one message is shown.
        If vva > Versionstr Then
            rtupd("New version available at " & lnk, True, True)
        End If
        If vva = Versionstr Then
            rtupd("You are using the latest version.", True, True)
        End If
        If vva < Versionstr Then
            rtupd("You have a newer version than what is pubicly available!", True, True)
        End If
        enable_items()
    End Sub

    ''' <summary>
    ''' Gathers the list of compressed files from the redirect source chosen by qtype, then either
    ''' prints the list or saves it to a text file.
    ''' </summary>
    Private Sub mnuRedirect_list_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRedirect_list.Click
        On Error Resume Next
        ' Deleting a temp file that does not exist would raise an error, so errors are ignored for
        ' this one call.
        Kill(uccpath & "/" & "~templist.txt")
        On Error GoTo 0
        Dim tuz As String
        Dim offset As Integer
        Select Case utversion
            Case 1
                tuz = "uz"
                ' offset is 1 for utversion 1 and 0 for the others; it is passed unchanged to the list
                ' routines.
                offset = 1
            Case 2
                tuz = "uz2"
            Case 3
                tuz = "uz2"
            Case 4
                tuz = "uz2"
            Case Else
                Exit Sub
        End Select
        ' Yes asks for a save path and No prints to the screen. Cancel, or cancelling the save
        ' dialog, leaves before any items are disabled.
        Dim msgb As Object = MsgBox("Save listing to file?" & vbCrLf & "Yes - save listing to file" & vbCrLf & "No - dump listing to screen", MsgBoxStyle.YesNoCancel)
        Dim fname As Object
        If msgb = MsgBoxResult.Cancel Then
            Exit Sub
        ElseIf msgb = MsgBoxResult.Yes Then
            Dim sfd As New SaveFileDialog()
            sfd.Filter = "Text Document|*.txt|All Documents|*.*"
            If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
            fname = sfd.FileName
        End If
        rtupd("Getting file list from redirect server, please wait...", True, True)
        disable_items()
        Dim errflag As Integer
        Dim redirectlist() As String
        Dim listing As Object
        Dim x As Object
        Dim tcount As Integer
        ' qtype 1, 2 and 3 pick get_http, get_ftp and get_local, each given the same arguments and
        ' the literal "False". Any other qtype re-enables items and returns.
        Select Case qtype
            Case 1
                get_http(tcount, redirectlist, offset, tuz, errflag, "False")
            Case 2
                get_ftp(tcount, redirectlist, offset, tuz, errflag, "False")
            Case 3
                get_local(tcount, redirectlist, offset, tuz, errflag, "False")
            Case Else
                enable_items()
                Exit Sub
        End Select
        ' A nonzero errflag ends the listing here.
        If errflag > 0 Then
            enable_items()
            Exit Sub
        End If
        ' tcount is the index of the last entry, so -1 means no files and the count is tcount +
        ' 1.
        If tcount = -1 Then
            rtupd("No files found on redirect", False, True)
            enable_items()
            Exit Sub
        End If
        rtupd(tcount + 1 & " Files found on redirect server", False, True)
        rtupd("Preparing file listing, please wait...", False, True)
        ' Joins the entries with CRLF, one per line, in the order the listing routine returned
        ' them.
        For x = 0 To tcount
            listing = listing & redirectlist(x) & vbCrLf
        Next
        If msgb = MsgBoxResult.No Then
            rtupd(listing, False, True)
        Else
            ' An existing file is deleted, then the file is opened for output as file number 1 and
            ' PrintLine writes the whole listing followed by a final line end.
            If File.Exists(fname) Then
                Kill(fname)
            End If
            FileOpen(1, fname, OpenMode.Output)
            PrintLine(1, listing)
            FileClose(1)
            rtupd("Saved file listing to " & fname, False, True)
        End If
        enable_items()
    End Sub

End Class
