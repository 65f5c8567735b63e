' Copies the files listed in cache.ini out of the cache folder into a chosen folder, giving each
' its real name. The copy button first stores the form's options in Form1's shared fields and
' reads cache.ini from Form1.cfolder. It then goes through the entries and can sort them into
' subfolders by extension, overwrite or skip existing files, and delete the sources and cache.ini.
' The browse button and the text box's Leave handler both shape the destination path that the copy
' uses.
Option Strict Off
Option Explicit On
Imports System.IO

Partial Public Class frmCache
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' The options are stored on Form1 before any check, so they are kept even when cache.ini is
    ''' missing. Every utversion from 1 to 4 uses the same cached-file extension, and only version 1
    ''' sets ut1pkg, which adds the Music folder and routes .umx entries there.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Form1.ccfolder = TextBox1.Text
        Form1.coverwrite = CheckBox3.Checked
        Form1.chierarchy = CheckBox2.Checked
        Form1.cdelete = CheckBox1.Checked
        Dim uext
        Dim ut1pkg
        Select Case Form1.utversion
            Case 1
                uext = ".uxx"
                ut1pkg = True
            Case 2
                uext = ".uxx"
            Case 3
                uext = ".uxx"
            Case 4
                uext = ".uxx"
        End Select
        Dim curcac = Form1.cfolder & "\cache.ini"
        Dim curcacf = TextBox1.Text
        ' When cache.ini is absent, nothing is created or moved.
        If File.Exists(curcac) = False Then
            MsgBox("Cache.ini wasn't found in the location specified in settings")
            Exit Sub
        End If
        If Not Directory.Exists(TextBox1.Text) Then
            Directory.CreateDirectory(TextBox1.Text)
        End If
        ' Subfolders are made only when sorting by type is chosen, and entries whose extension
        ' matches none of them land at the top of the destination folder.
        If CheckBox2.Checked = True Then
            If Not Directory.Exists(curcacf & "\Maps") Then
                Directory.CreateDirectory(curcacf & "\Maps")
            End If
            If Not Directory.Exists(curcacf & "\Textures") Then
                Directory.CreateDirectory(curcacf & "\Textures")
            End If
            If Not Directory.Exists(curcacf & "\Animations") Then
                Directory.CreateDirectory(curcacf & "\Animations")
            End If
            If Not Directory.Exists(curcacf & "\Sounds") Then
                Directory.CreateDirectory(curcacf & "\Sounds")
            End If
            If Not Directory.Exists(curcacf & "\StaticMeshes") Then
                Directory.CreateDirectory(curcacf & "\Staticmeshes")
            End If
            If Not Directory.Exists(curcacf & "\System") Then
                Directory.CreateDirectory(curcacf & "\System")
            End If
            If ut1pkg = True Then
                If Not Directory.Exists(curcacf & "\Music") Then
                    Directory.CreateDirectory(curcacf & "\Music")
                End If
            End If
        End If
        Dim isearch, pname, skipped, srcfile, destfile, converted, ncount, rname
        Dim snamecac() As String
        ' Every line is stored in order, the first one included, so index 0 holds the first line,
        ' which the copy loop skips.
        FileOpen(1, curcac, OpenMode.Input)
        While Not EOF(1)
            pname = LineInput(1)
            ReDim Preserve snamecac(isearch)
            snamecac((isearch)) = pname
            isearch = isearch + 1
        End While
        ' For five lines read, isearch ends at 5, so ncount is 4, or 5 when the last line is not
        ' empty.
        ncount = isearch - 1
        ' A last line that is an entry, with no blank line after it, is counted as well.
        If pname <> "" Then ncount = isearch
        FileClose(1)
        If CheckBox1.Checked = True Then
            ' cache.ini is deleted once its lines are in memory, before any file is copied.
            Kill(curcac)
        End If
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = ncount - 1
        converted = 0
        skipped = 0
        ' Starting at 1 leaves out the first line, so with ncount at 5 the loop handles indices 1
        ' to 4.
        For isearch = 1 To ncount - 1
            rname = ""
            ' The text before "=" names the cached file and the text after it is the real name.
            ' For "ABC=Foo.utx", InStr gives 4, so the source is cfolder\ABC plus uext and the
            ' destination name is the last 7 characters, Foo.utx.
            pname = InStr(snamecac(isearch), "=", CompareMethod.Text)
            srcfile = Form1.cfolder & "\" & Strings.Left(snamecac(isearch), (pname - 1)) & uext
            If CheckBox2.Checked = True Then
                ' The folder is chosen from the end of the real name, and at most one of these
                ' suffixes can match.
                If Strings.Right(snamecac(isearch), 2) = ".u" Then
                    rname = "\System"
                End If
                If Strings.Right(snamecac(isearch), 4) = ".ut2" Then
                    rname = "\Maps"
                End If
                If Strings.Right(snamecac(isearch), 4) = ".unr" Then
                    rname = "\Maps"
                End If
                If Strings.Right(snamecac(isearch), 4) = ".utx" Then
                    rname = "\Textures"
                End If
                If Strings.Right(snamecac(isearch), 4) = ".uax" Then
                    rname = "\Sounds"
                End If
                If Strings.Right(snamecac(isearch), 4) = ".usx" Then
                    rname = "\StaticMeshes"
                End If
                If Strings.Right(snamecac(isearch), 4) = ".ukx" Then
                    rname = "\Animations"
                End If
                ' Only UT1's run makes the Music folder.
                If ut1pkg = True And Strings.Right(snamecac(isearch), 4) = ".umx" Then
                    rname = "\Music"
                End If
            End If
            destfile = TextBox1.Text & rname & "\" & Strings.Right(snamecac(isearch), (Len(snamecac(isearch)) - pname))
            ' A missing source is counted as skipped, and the progress bar still advances at
            ' jump1.
            If Not File.Exists(srcfile) Then
                skipped = skipped + 1
                GoTo jump1
            End If
            ' Without overwrite, an existing destination counts as a skip, but with delete checked
            ' the cached source is still removed because a copy already exists.
            If CheckBox3.Checked = False Then
                If File.Exists(destfile) = True Then
                    skipped = skipped + 1
                    If CheckBox1.Checked = True Then
                        Kill(srcfile)
                    End If
                    GoTo jump1
                End If
            Else
                If File.Exists(destfile) = True Then
                    Kill(destfile)
                End If
            End If
            ' The copy runs before Kill, so if File.Copy throws, the source stays in place.
            If CheckBox1.Checked = True Then
                File.Copy(srcfile, destfile)
                Kill(srcfile)
            Else
                File.Copy(srcfile, destfile)
            End If
            converted = converted + 1
jump1:
            ProgressBar1.Value = isearch
        Next
        ' The bar is reset after the run, and the reported count, ncount - 1, is the number of
        ' entries the loop visited.
        ProgressBar1.Value = 1
        Dim msg1
        msg1 = "Done." & vbCrLf & (ncount - 1) & " item(s) were found in cache.ini." & vbCrLf & converted & " files were converted" & vbCrLf & skipped & " files were skipped."
        MsgBox(msg1)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim str As System.Object
        If TextBox1.Text = "" Then
            ' Browsing starts at the typed destination when there is one.
            str = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", "")
        Else : str = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", TextBox1.Text)
        End If
        ' An empty result leaves the current text unchanged.
        If Len(str) > 0 Then
            TextBox1.Text = str
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Hiding keeps this instance and its control values for the next time it is shown.
        Me.Hide()
    End Sub

    Private Sub TextBox1_leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        ' One trailing backslash is removed so paths built as TextBox1.Text & "\..." don't get a
        ' doubled separator.
        If Strings.Right(TextBox1.Text, 1) = "\" Then
            TextBox1.Text = Strings.Left(TextBox1.Text, Len(TextBox1.Text) - 1)
        End If
    End Sub

End Class
