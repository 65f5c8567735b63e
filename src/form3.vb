''' <summary>
''' An options dialog that edits settings stored in fields on Form1: four folder paths, six
''' check-box flags and the name of an exception list. Each browse button opens
''' BrowseDirectorysOnly.BrowseForFolder, starting at the matching text box's current folder if it
''' has one, and writes the chosen folder back into that box. Button1 copies every control into
''' Form1 and closes the form. Button4 closes without copying, so any edits are lost. Button7 opens
''' the selected exception list in Notepad for the current game version, and offers to create an
''' empty file first if it is missing.
''' </summary>
Public Class Form3

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' This is the only place the dialog's values reach Form1, so a new control needs a line here
    ''' as well. The check boxes do not map in numeric order: Check4 feeds useexcep and Check3 feeds
    ''' TOsmall.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Form1.uccpath = Text1.Text
        Form1.comppath = Text2.Text
        Form1.cfolder = text3.Text
        Form1.decomppath = text4.Text
        Form1.cscomp = Check1.Checked
        Form1.cachehtml = Check2.Checked
        Form1.useexcep = Check4.Checked
        Form1.TOsmall = Check3.Checked
        Form1.elist_touse = ComboBox1.Text
        Form1.copyfile = check5.Checked
        Form1.ignoredir = check6.Checked
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
' The GoTo below returns here, so the folder dialog reopens until the user picks a folder that
' holds ucc.exe or cancels.
popup:
        Dim vNewFolder
        If Text1.Text = "" Then
            vNewFolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", "")
        Else
            vNewFolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", Text1.Text)
        End If
        ' A cancelled browse returns an empty string, and Text1 keeps its previous value.
        If vNewFolder = "" Then
            Exit Sub
        End If
        ' Dir returns the matched file name, or an empty string if there is none. LCase makes the
        ' test ignore case, so a folder holding "UCC.EXE" gives "ucc.exe" and is accepted.
        Dim uccFile = Dir(vNewFolder & "\ucc.exe") ' check to see if there is indeed a ucc.exe there
        If LCase(uccFile) = "ucc.exe" Then
            Text1.Text = vNewFolder
            Me.Focus()
        Else
            MsgBox("UCC.exe could not be located in this directory.  Try again.", MsgBoxStyle.OkOnly)
            GoTo popup
        End If
    End Sub

    ''' <summary>
    ''' Unlike Button2, this accepts any folder without checking what it contains.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim vNewFolder
        If Text2.Text = "" Then
            vNewFolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", "")
        Else
            vNewFolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", Text2.Text)
        End If
        ' A zero length means the dialog was cancelled, so Text2 stays as it was.
        If Len(vNewFolder) > 0 Then
            Text2.Text = vNewFolder
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The list choice only matters when exceptions are in use, so ComboBox1 is usable only while
    ''' Check4 is checked.
    ''' </summary>
    Private Sub Check4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check4.CheckedChanged
        If Check4.Checked = True Then
            ComboBox1.Enabled = True
        Else
            ComboBox1.Enabled = False
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
    End Sub

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Follows the same browse-and-keep-on-cancel pattern as Button3, but for text3.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim vNewFolder
        If text3.Text = "" Then
            vNewFolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", "")
        Else
            vNewFolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", text3.Text)
        End If
        If Len(vNewFolder) > 0 Then
            text3.Text = vNewFolder
        End If
    End Sub

    Private Sub text4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles text4.TextChanged

    End Sub

    ''' <summary>
    ''' Follows the same pattern for text4, the value Button1 saves as decomppath.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim vNewFolder
        If text4.Text = "" Then
            vNewFolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", "")
        Else
            vNewFolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", text4.Text)
        End If
        If Len(vNewFolder) > 0 Then
            text4.Text = vNewFolder
        End If
    End Sub

    ''' <summary>
    ''' Builds the list's path from Form1.apppath, a subfolder for the version and a file chosen by
    ''' the combo text. For example, version 4 with "Custom (2k4custom.ini)" gives apppath &amp;
    ''' "\elists\UT2004\2k4custom.ini".
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim selectedList = ComboBox1.Text
        Dim elistFile
        Dim extension
        Dim version = Form1.utversion
        Dim path = Form1.apppath
        ' The combo text must match one of these labels exactly. The custom labels name a
        ' different file for each game version, so a label from one version matches nothing under
        ' another. An unknown version, or a text that matches no label, exits without doing anything.
        Select Case version
            Case 1
                extension = "uz"
                If selectedList = "Original Content" Then
                    elistFile = path & "\elists\ut99\ut1.ini"
                End If
                If selectedList = "Original & Bonus Pack Content" Then
                    elistFile = path & "\elists\ut99\ut1&bonuses.ini"
                End If
                If selectedList = "Custom (ut1custom.ini)" Then
                    elistFile = path & "\elists\ut99\ut1custom.ini"
                End If
                If selectedList = "Custom #2 (ut1custom2.ini)" Then
                    elistFile = path & "\elists\ut99\ut1custom2.ini"
                End If
            Case 2
                extension = "uz2"
                If selectedList = "Original Content" Then
                    elistFile = path & "\elists\UT2003\2k3.ini"
                End If
                If selectedList = "Original & Bonus Pack Content" Then
                    elistFile = path & "\elists\UT2003\2k3&bonuses.ini"
                End If
                If selectedList = "Custom (2k3custom.ini)" Then
                    elistFile = path & "\elists\UT2003\2k3custom.ini"
                End If
                If selectedList = "Custom #2 (2k3custom2.ini)" Then
                    elistFile = path & "\elists\UT2003\2k3custom2.ini"
                End If
            Case 3
                extension = "uz2"
                If selectedList = "Original Content" Then
                    elistFile = path & "\elists\U2XMP\u2xmp.ini"
                End If
                If selectedList = "Original & Bonus Pack Content" Then
                    elistFile = path & "\elists\U2XMP\u2xmp&bonuses.ini"
                End If
                If selectedList = "Custom (u2xmpcustom.ini)" Then
                    elistFile = path & "\elists\U2XMP\u2xmpcustom.ini"
                End If
                If selectedList = "Custom #2 (u2xmpcustom2.ini)" Then
                    elistFile = path & "\elists\U2XMP\u2xmpcustom2.ini"
                End If
            Case 4
                extension = "uz2"
                If selectedList = "Original Content" Then
                    elistFile = path & "\elists\UT2004\2k4.ini"
                End If
                If selectedList = "Original & Bonus Pack Content" Then
                    elistFile = path & "\elists\UT2004\2k4&bonuses.ini"
                End If
                If selectedList = "Custom (2k4custom.ini)" Then
                    elistFile = path & "\elists\UT2004\2k4custom.ini"
                End If
                If selectedList = "Custom #2 (2k4custom2.ini)" Then
                    elistFile = path & "\elists\UT2004\2k4custom2.ini"
                End If
            Case Else
                Exit Sub
        End Select
        ' When no label matched, elistFile is never assigned. Here that compares equal to an empty
        ' string, so nothing is opened.
        If elistFile = "" Then Exit Sub

        If System.IO.File.Exists(elistFile) = False Then ' if the exception file doesn't exist then torratia must create it
            Dim ask = MsgBox("Exception list doesn't exist, would you like to create it?", _
                MsgBoxStyle.YesNo, "Create elist")
            If ask = MsgBoxResult.Yes Then
                ' Opening in Output mode creates the file with no content. It is closed at once so
                ' Notepad can open it next.
                FileOpen(1, elistFile, (OpenMode.Output))
                FileClose(1)
            Else
                Exit Sub
            End If
        End If

        ' The path is wrapped in quotes so folders with spaces reach Notepad as one argument.
        ' Shell returns straight away and does not wait for the editor to close.
        Shell("notepad """ & elistFile & """", AppWinStyle.NormalFocus)
    End Sub
End Class
