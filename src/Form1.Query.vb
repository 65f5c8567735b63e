' Checks which game package files found locally are absent from a redirect server's file list, and
' can compress each absent file with ucc.exe into the compression folder. The click handler picks
' the exclusion list and compressed extension from utversion and checks both paths. It builds the
' local list with filelist or filelist_recursive, reads the remote list with the get_* routine
' chosen by qtype, and runs clean before matching names. All progress goes to rtstatus through
' rtupd, and each early return after disable_items calls enable_items. The menu handler loads the
' current settings and this version's exclusion-list labels into Form3.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Private Sub command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles command1.Click

        Dim RFile() As String, errflag As Integer, rcount As String, count2 As Integer, i, i2 As Object, RFileL(), FtoS() As String
        Dim filesto() As String, files_local, files_bad, exclude, found, cnt As Object, errorflag As String, removed As Object, offset As Integer, vext As String, cac As Boolean
        Dim quo As String = """"
        rtstatus.Text = ""

        'Define commonly used variables
        If cachehtml = True Then : cac = True : Else : cac = False : End If
        ' exclude stays empty when elist_touse matches none of the labels for the current version.
        exclude = ""


        'Define vieo name, version
        Select Case utversion
            ' Only version 1 sets offset to 1; the other versions leave it at 0 for the get_* call.
            Case 1 : vext = "uz" : offset = 1
                If elist_touse = "Original Content" Then : exclude = apppath & "\elists\ut1.ini" : End If
                If elist_touse = "Original & Bonus Pack Content" Then : exclude = apppath & "\elists\ut1&bonuses.ini" : End If
                If elist_touse = "Custom (ut1custom.ini)" Then : exclude = (apppath & "\elists\ut1custom.ini") : End If

            ' Versions 2 to 4 share the uz2 extension and differ only in which exclusion list file
            ' they select.
            Case 2 : vext = "uz2"
                If elist_touse = "Original Content" Then : exclude = apppath & "\elists\2k3.ini" : End If
                If elist_touse = "Original & Bonus Pack Content" Then : exclude = apppath & "\elists\2k3&bonuses.ini" : End If
                If elist_touse = "Custom (2k3custom.ini)" Then : exclude = (apppath & "\elists\2k3custom.ini") : End If

            Case 3 : vext = "uz2"
                If elist_touse = "Original Content" Then : exclude = apppath & "\elists\u2xmp.ini" : End If
                If elist_touse = "Original & Bonus Pack Content" Then : exclude = apppath & "\elists\u2xmp&bonuses.ini" : End If
                If elist_touse = "Custom (u2xmpcustom.ini)" Then : exclude = (apppath & "\elists\u2xmpcustom.ini") : End If

            Case 4 : vext = "uz2"
                If elist_touse = "Original Content" Then : exclude = apppath & "\elists\2k4.ini" : End If
                If elist_touse = "Original & Bonus Pack Content" Then : exclude = apppath & "\elists\2k4&bonuses.ini" : End If
                If elist_touse = "Custom (2k4custom.ini)" Then : exclude = (apppath & "\elists\2k4custom.ini") : End If

            ' An unknown utversion returns before disable_items, so no controls need re-enabling.
            Case Else : Exit Sub
        End Select

        disable_items()

        If Directory.Exists(fileloc) = False Or fileloc = "" Then rtupd("The path specified to search isn't valid.", True, True) : enable_items() : Exit Sub
        If System.IO.File.Exists(uccpath & "\ucc.exe") = False Then rtupd("Your path to ucc.exe isn't valid", True, True) : enable_items() : Exit Sub

        '/////////////////////////////////////////////////////////
        ' Local recursive file search
        If CheckBox1.Checked = True Then
            ' RFileL receives file names and RFile the folder of each, paired by index, since the
            ' compress loop joins RFile(x) & "\" & RFileL(x).
            filelist_recursive(RFileL, RFile, rcount, errorflag)
        Else
            filelist(RFileL, RFile, rcount, errorflag)
        End If

        ' The search routines report failure through errorflag as the string "True".
        If errorflag = "True" Then enable_items() : Exit Sub


        ' count2 comes back as the last index of filesto rather than a count, which is why the
        ' message below adds 1; count2 = 4 means five names at indexes 0 to 4.
        Select Case qtype
            Case 1 : get_http(count2, filesto, offset, vext, errflag, cac)
            Case 2 : get_ftp(count2, filesto, offset, vext, errflag, cac)
            Case 3 : get_local(count2, filesto, offset, vext, errflag, cac)
        End Select

        ' A non-zero errflag means reading the remote list failed.
        If errflag > 0 Then enable_items() : Exit Sub

        rtupd((count2 + 1) & " files found on redirect server", False, True)

        'Clean and validate the local file list.
        clean(RFileL, removed, rcount, RFile)

        ' Empty strings become 0 so that Int and the loop bound below can use them.
        If rcount = "" Then rcount = 0
        If removed = "" Then removed = 0

        ' Total before cleaning is the valid files plus those clean removed; rcount "12" and
        ' removed "3" give 15.
        files_local = Int(rcount) + Int(removed)


        rtupd("Found " & files_local & " unreal files locally.  " & rcount & " are valid.", False, True)

        rtupd("======================================================", False, True)

        ' rcount is a string and is converted through late binding in rcount - 1; a count of 0
        ' runs no passes.
        For i = 0 To rcount - 1

            If RFileL(i) <> "" Then
                found = False

                ' Each local name is matched by a linear scan of the whole remote list, inclusive
                ' of index count2.
                For i2 = 0 To count2

                    If RFileL(i) = filesto(i2) Then
                        found = True : Exit For
                    End If

                Next

                If found = False Then

                    ' files_bad starts as Nothing, which compares equal to 0, so the heading
                    ' prints once, before the first missing file.
                    If files_bad = 0 Then rtupd("Files missing on redirect server:", False, True)

                    files_bad += 1
                    rtupd(RFileL(i), False, True)
                    ' FtoS is 1-based: slot 0 stays unused and slot k holds the RFileL index of
                    ' the kth missing file, so misses at i = 2 and i = 7 give FtoS(1) = "2" and
                    ' FtoS(2) = "7".
                    ReDim Preserve FtoS(files_bad)
                    FtoS(files_bad) = i

                End If

            End If
        Next

        If Check1.Checked = True And files_bad > 0 Then
            ProgressBar1.Visible = True
            ' With Minimum 1 and Maximum files_bad, the loop's Value = i for i from 1 to files_bad
            ' stays in range.
            ProgressBar1.Maximum = files_bad
            ProgressBar1.Minimum = 1


            If Directory.Exists(comppath) = False Then
                System.IO.Directory.CreateDirectory(comppath)
            End If

            rtupd("======================================================", False, True)
            rtupd("Compressing and moving " & files_bad & " files...", False, True)
            Dim CMDLINE As Object
            ' cnt counts files that end up at their destination in comppath.
            cnt = 0
            For i = 1 To files_bad
                Dim compfile As Object
                Dim filez, filezto As Object
                CMDLINE = "ucc compress "
                filez = RFile(FtoS(i)) & "\" & RFileL(FtoS(i))
                ' ucc is expected to write the compressed file beside the source with the
                ' extension appended, such as DM-X.ut2 to DM-X.ut2.uz2; the check after Shell
                ' relies on that name.
                compfile = filez & "." & vext
                filezto = comppath & "\" & IO.Path.GetFileName(compfile)

                ' The loop runs on the UI thread, so DoEvents lets the status box repaint between
                ' files.
                Application.DoEvents()

                rtupd(filez, False, True)
                rtupd("Compressing....", False, False)
                ' The command is the bare name ucc, so the working folder is set to uccpath; Shell
                ' with Wait True blocks until ucc exits, with its window hidden.
                ChDir(uccpath)

                ' Quotes keep a path containing spaces as one argument.
                Shell(CMDLINE & quo & filez & quo, AppWinStyle.Hide, True)

                If File.Exists(compfile) = True Then
                    rtupd("OK | ", False, False)
                    cnt = cnt + 1

                    ' When comppath is the source folder, the compressed file already sits at its
                    ' destination and is neither copied nor moved.
                    If compfile <> filezto Then
                        If copyfile = True Then
                            rtupd("Copying....", False, False)
                            ' File.Copy and File.Move both throw when the target exists, so any
                            ' older copy is deleted first.
                            If File.Exists(filezto) = True Then Kill(filezto)
                            File.Copy(compfile, filezto)
                            File.Delete(compfile)
                        Else
                            rtupd("Moving....", False, False)
                            If File.Exists(filezto) = True Then Kill(filezto)
                            File.Move(compfile, filezto)
                        End If
                    End If

                    If File.Exists(filezto) = True Then
                        Dim fsize, fsize2, perc, strfsize
                        fsize = FileLen(filez)
                        fsize2 = FileLen(filezto)
                        ' Example: a 2,000,000-byte original compressed to 700,000 bytes gives
                        ' 35%, and since 700,000 is not over 1,048,576 it shows as 683K.
                        perc = Int(fsize2 / fsize * 100) & "%"
                        If fsize2 > 1048576 Then : strfsize = Int(fsize2 / 1048576) & "M" : Else : strfsize = Int(fsize2 / 1024) & "K" : End If
                        strfsize = "     " & strfsize & " (" & perc & ")"
                        rtupd("OK" & strfsize & vbCrLf, False, True)
                    Else
                        rtupd("FAIL" & vbCrLf, False, True)
                        ' Undoes the earlier increment because the file did not reach comppath.
                        cnt = cnt - 1
                    End If

                Else
                    rtupd("FAIL" & vbCrLf, False, True)
                End If

                ProgressBar1.Value = i

            Next

            ProgressBar1.Visible = False
            ' Resetting to Minimum leaves the bar ready for the next run.
            ProgressBar1.Value = 1

        End If

        rtupd("======================================================", False, True)

        If Check1.Checked = True And files_bad > 0 Then
            rtupd(vbCrLf & "----------------Important---------------", False, True)
            rtupd("Files missing on the redirect server were compressed and put in " & comppath, False, True)
            rtupd("You can manually put these files on your redirect server, or simply click the 'FTP to Srvr' button", False, True)
        End If
        ' files_bad is still Nothing when nothing was missing, and Nothing = 0 is true.
        If files_bad = 0 Then
            rtupd("All of your files where found on the redirect server.", False, True)
        Else
            rtupd("", False, True)
            rtupd(files_bad & " file(s) missing on the redirect server.", False, True)

            If Check1.Checked = True Then
                rtupd(cnt & " file(s) compresssed/moved successfully", False, True)
            End If
        End If

        enable_items()

    End Sub
    ''' <summary>
    ''' Appends msg to rtstatus, or with clear replaces all its text, then adds a line break if
    ''' addcrlf is set and scrolls to the end; callers pass addcrlf False to keep the next message
    ''' on the same line, as with "Compressing....". Messages of 1024 characters or more are joined
    ''' through the Text property instead of AppendText.
    ''' </summary>
    Public Sub rtupd(ByVal msg As String, Optional ByRef clear As Boolean = False, Optional ByRef addcrlf As Boolean = True)

        If Len(msg) < 1024 And clear = False Then
            rtstatus.AppendText(msg)
        Else

            Dim crlf As Object
            ' crlf holds the new full text, not a line break.
            If clear = False Then crlf = rtstatus.Text & msg Else crlf = msg
            rtstatus.Text = crlf

        End If


        If addcrlf = True Then rtstatus.AppendText(vbCrLf)
        rtstatus.SelectionStart = Len(rtstatus.Text)
        rtstatus.ScrollToCaret()

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        ' A closed Form3 is disposed, so a new one is made before its controls are filled.
        If form3.IsDisposed = True Then : form3 = New Form3 : End If
        form3.Show()
        form3.Text1.Text = uccpath
        form3.Text2.Text = comppath
        form3.text3.Text = cfolder
        form3.text4.Text = decomppath
        form3.Check1.Checked = cscomp
        form3.Check2.Checked = cachehtml
        form3.Check3.Checked = TOsmall
        form3.Check4.Checked = useexcep
        form3.check5.Checked = copyfile
        form3.check6.Checked = ignoredir
        ' A Form3 still open keeps its labels, so they are cleared before they are added again.
        form3.ComboBox1.Items.Clear()
        Select Case utversion
            Case 1
                ' Check3 is enabled only for version 1; the other versions disable it.
                form3.Check3.Enabled = True
                ' These labels must equal the strings command1_Click compares elist_touse against.
                form3.ComboBox1.Items.Add("Original Content")
                form3.ComboBox1.Items.Add("Original & Bonus Pack Content")
                form3.ComboBox1.Items.Add("Custom (ut1custom.ini)")

            Case 2
                form3.Check3.Enabled = False
                form3.ComboBox1.Items.Add("Original Content")
                form3.ComboBox1.Items.Add("Original & Bonus Pack Content")
                form3.ComboBox1.Items.Add("Custom (2k3custom.ini)")

            Case 3
                form3.Check3.Enabled = False
                form3.ComboBox1.Items.Add("Original Content")
                form3.ComboBox1.Items.Add("Original & Bonus Pack Content")
                form3.ComboBox1.Items.Add("Custom (u2xmpcustom.ini)")

            Case 4
                form3.Check3.Enabled = False
                form3.ComboBox1.Items.Add("Original Content")
                form3.ComboBox1.Items.Add("Original & Bonus Pack Content")
                form3.ComboBox1.Items.Add("Custom (2k4custom.ini)")
        End Select
        ' Restores the saved choice as the combo box text.
        form3.ComboBox1.Text = elist_touse

        ' The exclusion list can be chosen only while Check4, loaded from useexcep, is checked.
        If form3.Check4.Checked = True Then : form3.ComboBox1.Enabled = True : Else : form3.ComboBox1.Enabled = False

        End If

        form3.Focus()

    End Sub


End Class
