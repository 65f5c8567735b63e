' Provides the network tools of the main form: a size check of local compressed files against the
' HTTP redirect server, an FTP upload of those files through the Inet1 control, and an FTP
' directory listing parsed into an array. They share form-level settings such as comppath,
' utversion, rurl, uccpath and the ftp* values. The size check and the upload call disable_items
' before their work and enable_items on each exit they take after that. Every Inet1.Execute is
' followed by a DoEvents loop on StillExecuting, so commands run one at a time while the window
' keeps repainting.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Net

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requests each local compressed file by name under the redirect base URL and compares its
    ''' ContentLength with the local file length. bcount counts files that errored, sent no length
    ''' or differed in size.
    ''' </summary>
    Private Sub mnuSanityCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSanityCheck.Click
        Dim flist, baseurl, st, fnum, bcount
        Dim rts
        Dim mdata()
        Dim ccs As Double, lcs As Double
        Dim hr As HttpWebRequest
        Dim hres As HttpWebResponse
        Dim hc As String

        ' utversion 1 selects "uz" and 2 to 4 select "uz2". Any other value leaves before the
        ' controls are disabled, so there is nothing to re-enable.
        Select Case utversion
            Case 1
                st = "uz"
            Case 2
                st = "uz2"
            Case 3
                st = "uz2"
            Case 4
                st = "uz2"
            Case Else
                Exit Sub
        End Select

        Call disable_items()
        Call rtupd("Beginning compare of local file sizes to file sizes on redirect....", True, True)

        baseurl = rurl
        If Microsoft.VisualBasic.Right(baseurl, 1) = "/" Then baseurl = Microsoft.VisualBasic.Left(baseurl, Len(baseurl) - 1)
        If comppath = "" Then
            Call rtupd("No location specified for compressed files, check settings", True, True)
            Call enable_items()
            Exit Sub
        End If
        rts = Dir(comppath & "\*." & st)
        If rts <> "" Then
            flist = 1
        Else
            Call rtupd("No compressed files found in " & comppath, True, True)
            Call enable_items()
            Exit Sub
        End If
        While rts <> ""
            rts = Dir()
            flist = flist + 1
        End While
        flist = flist - 1
        ' flist + 1 slots are allocated, and only indexes 0 to flist - 1 are filled.
        ReDim mdata(flist)
        fnum = 0
        ' A second enumeration restarts Dir to store the names. It relies on the folder not
        ' changing between the two passes.
        mdata(fnum) = Dir(comppath & "\*." & st)
        Call rtupd("Found " & flist & " unreal files in local Compressed directory", False, True)
        Call rtupd("======================================================", False, True)

        bcount = 0
        For fnum = 1 To flist - 1
            mdata(fnum) = Dir()
        Next

        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = flist - 1
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True

        For fnum = 0 To flist - 1
            lcs = FileLen(comppath & "\" & mdata(fnum))
            hr = HttpWebRequest.Create(baseurl & "/" & mdata(fnum))
            hr.KeepAlive = False
            ' A failed GetResponse, such as a 404 raising a WebException, does not stop the loop.
            ' Err.Number is tested right after it.
            On Error Resume Next
            hres = hr.GetResponse
            If Err.Number > 0 Then
                Call rtupd(mdata(fnum) & "  --" & Err.Description, False, True)
                bcount = bcount + 1
                ccs = 0
                lcs = 0
            Else
                hc = hres.ContentLength.ToString
                hres.Close()
                On Error GoTo 0
                ' ContentLength is -1 when the server sends no length.
                If hc = "-1" Then
                    ccs = 0
                    lcs = 0
                    Call rtupd(mdata(fnum) & " returned null (not on redirect?).", False, True)
                    bcount = bcount + 1
                Else
                    ' The sizes are compared as Doubles, and any difference counts as a mismatch.
                    ccs = CDbl(hc)
                    If ccs <> lcs Then
                        Call rtupd(mdata(fnum) & "  --File size mismatch!", False, True)
                        bcount = bcount + 1
                    End If
                End If
            End If
            ProgressBar1.Value = fnum
        Next

        ProgressBar1.Visible = False

        Call rtupd("======================================================", False, True)
        If bcount > 0 Then
            Call rtupd(bcount & "/" & flist & " files failed file size compare or returned 404.", False, True)
        Else
            Call rtupd("All files passed file size check", False, True)
        End If
        Call rtupd("Check completed.", False, True)
        Call enable_items()

    End Sub

    ''' <summary>
    ''' End stops the process without raising the form's closing events, so Form1_Closed is run by
    ''' hand first.
    ''' </summary>
    Private Sub MnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExit.Click
        Call Form1_Closed(Me, Nothing)
        End
    End Sub

    ''' <summary>
    ''' Deletes the cached listing ~templist.txt in uccpath. Text2_TextChanged removes the same
    ''' file.
    ''' </summary>
    Private Sub mnuClear_Cache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClear_Cache.Click
        If File.Exists(uccpath & "\~templist.txt") Then
            Kill(uccpath & "\~templist.txt")
            Call rtupd("Cache cleared.", True, True)
        Else
            Call rtupd("Cache file not present.", True, True)
        End If
    End Sub


    ''' <summary>
    ''' Uploads every compressed file in comppath with Inet1 PUT commands. Progress is measured in
    ''' bytes rather than files.
    ''' </summary>
    Private Sub command5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles command5.Click
        Dim foundfile
        Dim filecount
        Dim i
        Dim filelist
        Dim tfilelen
        Dim fstat
        Dim st
        Dim xr

        Select Case utversion
            Case 1
                st = "uz"
            Case 2
                st = "uz2"
            Case 3
                st = "uz2"
            Case 4
                st = "uz2"
        End Select

        Call disable_items()

        ReDim filelist(0)
        foundfile = Dir(comppath & "\*." & st)
        If foundfile = "" Then
            Call rtupd("No " & st & " files found in compressed file folder, use 'TORRATIA Settings' to specify folder", True, True)
            Call enable_items()
            Exit Sub
        End If

        ProgressBar1.Minimum = 0

        filelist(0) = foundfile
        tfilelen = FileLen(comppath & "\" & foundfile)
        While foundfile <> ""
            filecount = filecount + 1
            ReDim Preserve filelist(filecount)
            foundfile = Dir()
            If foundfile <> "" Then
                tfilelen = tfilelen + FileLen(comppath & "\" & foundfile)
            End If
            filelist(filecount) = foundfile
        End While

        ProgressBar1.Maximum = tfilelen

        filecount = filecount - 1
        Call rtupd("Found " & filecount + 1 & " ." & st & " files to upload to server", True, True)

        Dim allok
        Dim ftmp
        Dim quote
        allok = True
        ' Both the local path and the remote name are wrapped in double quotes, so names with
        ' spaces travel as single PUT arguments.
        quote = Chr(34)

        Call rtupd("Connecting to server...", False, False)

        With Inet1
            .URL = ftpserv
            .RemotePort = ftpport
            .UserName = ftpuser
            ' The password is either asked for on each upload or taken from the stored ftppass.
            If ftppromptpw = True Then
                .Password = InputBox("Enter FTP Password", "FTP Password")
            Else
                .Password = ftppass
            End If
        End With

        ' From here, any raised error jumps to elabel. That handler reports the error and
        ' re-enables the controls, and the remaining files are not uploaded.
        On Error GoTo elabel
        If ftppath <> "" Then Inet1.Execute(, "CD " & ftppath)
        ' Execute returns at once. This loop pumps messages until the CD finishes, and it does not
        ' wait at all when ftppath is empty.
        Do While Inet1.StillExecuting
            System.Windows.Forms.Application.DoEvents()
        Loop
        Call rtupd("OK", False, True)

        ProgressBar1.Visible = True
        For i = 0 To filecount
            ftmp = FileLen(comppath & "\" & filelist(i))
            ' Sizes above 1024 KB are shown as whole MB, otherwise as whole KB. For example,
            ' 3,500,000 bytes is 3417.97 KB, giving Int(3.34) = 3 MB, while 500,000 bytes gives
            ' Int(488.28) = 488 KB.
            If ftmp / 1024 > 1024 Then
                ftmp = Int((ftmp / 1024) / 1024) & " MB"
            Else
                ftmp = Int(ftmp / 1024) & " KB"
            End If
            Call rtupd("Uploading " & filelist(i) & " (" & ftmp & ")....", False, False)
            Inet1.Execute(, "PUT " & quote & comppath & "\" & filelist(i) & quote & " " & quote & filelist(i) & quote)
            Do While Inet1.StillExecuting
                System.Windows.Forms.Application.DoEvents()
            Loop
            ' A ResponseCode of 0 counts as success. A failure clears allok, but the loop
            ' continues with the next file.
            If Inet1.ResponseCode = 0 Then  'OK
                Call rtupd("OK", False, True)
            Else
                Call rtupd("ERROR--(" & Inet1.ResponseCode & ") " & Inet1.ResponseInfo, False, True)
                allok = False
            End If
            ' Bytes are added whether or not the upload succeeded, so the bar reaches tfilelen
            ' after the last file.
            fstat = fstat + FileLen(comppath & "\" & filelist(i))
            ProgressBar1.Value = fstat
        Next

        Inet1.Execute(, "CLOSE")
        Do While Inet1.StillExecuting
            System.Windows.Forms.Application.DoEvents()
        Loop

        ' Local files are deleted only when every upload succeeded. In automated mode they are
        ' removed without asking.
        If allok = True Then
            Call rtupd(vbCrLf & "All files processed successfully", False, True)
            If frmSplash.automated = False Then
                xr = MsgBox("Delete compressed files since they were uploaded successfully?", MsgBoxStyle.YesNo, "Delete files")
                If xr = MsgBoxResult.Yes Then Kill(comppath & "\*." & st)
            Else
                Kill(comppath & "\*." & st)
            End If
        Else
            Call rtupd("One or more uploads produced an error", False, True)
        End If
        Call enable_items()
        StatusBar1.Panels(1).Text = ""
        Exit Sub


elabel:
        Call rtupd(vbCrLf & "Error: " & Err.Description, False, True)
        On Error GoTo 0
        Err.Clear()
        Call enable_items()
        StatusBar1.Panels(1).Text = ""

    End Sub

    ''' <summary>
    ''' A closed frmftp is disposed and cannot be shown again, so a new instance is created. The
    ''' fields are then filled from the current settings.
    ''' </summary>
    Private Sub mnuFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFTP.Click
        If frmftp.IsDisposed Then
            frmftp = New frmftp
        End If

        frmftp.Show()
        frmftp.Text1.Text = ftpserv
        frmftp.Text2.Text = ftpuser
        frmftp.Text3.Text = ftppass
        frmftp.Text4.Text = ftppath
        frmftp.Text5.Text = ftpport
        frmftp.CheckBox1.Checked = ftppromptpw

    End Sub

    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged
        fileloc = Text1.Text
    End Sub

    ''' <summary>
    ''' What Text2 holds depends on qtype: rurl for 1, qfileloc for 3, and nothing is stored
    ''' otherwise. When cachehtml is set, any edit deletes the cached listing.
    ''' </summary>
    Private Sub Text2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text2.TextChanged
        If qtype = 1 Then rurl = Text2.Text
        If qtype = 3 Then qfileloc = Text2.Text
        If cachehtml = True Then
            If File.Exists(uccpath & "\~templist.txt") Then
                Kill(uccpath & "\~templist.txt")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Locks the inputs and menus during long operations. Refresh repaints immediately because the
    ''' work that follows runs on the UI thread.
    ''' </summary>
    Public Sub disable_items()
        Cursor.Current = Cursors.WaitCursor
        MenuItem7.Enabled = False
        command1.Enabled = False
        command5.Enabled = False
        Check1.Enabled = False
        CheckBox1.Enabled = False
        command2.Enabled = False
        Text1.Enabled = False
        Text2.Enabled = False
        mnuTORRATIA.Enabled = False
        mnuMode.Enabled = False
        mnuConfigMain.Enabled = False
        MenuItem2.Enabled = False
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reverses disable_items and also hides the progress bar. Text2 stays disabled while qtype is
    ''' 2, and focus returns to command1.
    ''' </summary>
    Public Sub enable_items()
        Cursor.Current = Cursors.Default
        ProgressBar1.Visible = False
        MenuItem7.Enabled = True
        Me.command1.Enabled = True
        Me.command5.Enabled = True
        Me.Check1.Enabled = True
        Me.CheckBox1.Enabled = True
        Me.command2.Enabled = True
        Me.Text1.Enabled = True
        If qtype <> 2 Then Me.Text2.Enabled = True
        Me.mnuTORRATIA.Enabled = True
        Me.mnuMode.Enabled = True
        Me.MenuItem2.Enabled = True
        Me.mnuConfigMain.Enabled = True
        Me.Refresh()
        command1.Focus()
    End Sub

    ''' <summary>
    ''' Fetches an FTP DIR listing and collects matching names into mdata. tcount ends as the last
    ''' index filled, or -1 when nothing matched. errflag is only ever set to 1 here and is never
    ''' cleared.
    ''' </summary>
    Public Sub get_ftp(ByRef tcount As Integer, ByRef mdata() As String, ByRef offset As Integer, ByRef compext As String, ByRef errflag As Integer, ByRef cacheans As Boolean)
        AddHandler Inet1.StateChanged, AddressOf Inet1_StateChanged

        On Error Resume Next
        Dim ftptrgt As Object
        ftptrgt = uccpath

        Call rtupd("Getting file listing via FTP, please wait...", False, True)
        With Inet1
            .URL = ftpserv
            .RemotePort = ftpport
            .UserName = ftpuser
            .Password = ftppass

            If ftppath <> "" Then .Execute(, "cd " & ftppath)
            Do While Inet1.StillExecuting
                System.Windows.Forms.Application.DoEvents()
            Loop
            .Execute(, "DIR")
            Do While Inet1.StillExecuting
                System.Windows.Forms.Application.DoEvents()
            Loop
            .Execute(, "CLOSE")
        End With
        RemoveHandler Inet1.StateChanged, AddressOf Inet1_StateChanged

        If File.Exists(uccpath & "/~ftpdump") Then
            FileOpen(1, uccpath & "/~ftpdump", OpenMode.Input)
        Else
            Call rtupd("Couldn't retrieve directory listing.", True, True)
            errflag = 1
            Exit Sub
        End If

        If Err.Number > 0 Then
            Call rtupd("Error--" & Err.Description, True, True)
            Err.Clear()
            On Error GoTo 0
            errflag = 1
            FileClose(1)
            Exit Sub
        Else
            On Error GoTo 0
        End If

        Dim tempdir As Object
        Call rtupd("Got file list, parsing data...", False, True)
        tcount = -1

        Do While Not EOF(1)
            tempdir = LineInput(1)
            ' Keeps only lines ending in compext and strips the extension plus its dot. With
            ' compext "uz2", "Map.unr.uz2" (11 characters) keeps 11 - 3 - 1 = 7 characters, giving
            ' "Map.unr".
            If Microsoft.VisualBasic.Right(tempdir, Len(compext)) = compext Then
                tcount = tcount + 1
                ReDim Preserve mdata(tcount)
                mdata(tcount) = Microsoft.VisualBasic.Left(tempdir, Len(tempdir) - Len(compext) - 1)
            End If
        Loop

        FileClose(1)

        If File.Exists(uccpath & "\~ftpdump") Then Kill(uccpath & "\~ftpdump")
    End Sub

End Class
