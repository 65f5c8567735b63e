' Loads and saves per-mode program settings and handles the form controls that edit them. readreg
' fills the shared form fields (paths, upload server details, flags, query type) from built-in
' defaults for the current utversion, then overrides them with values stored via GetSetting and
' with an install folder read from HKEY_LOCAL_MACHINE. writereg stores the same fields back under
' the section for the current utversion. Each mode-switch menu handler calls writereg before
' changing utversion and readreg after it, so the old mode's values are saved under the old
' section and the new mode's values are loaded.
Imports Microsoft.Win32
Imports System.IO


Partial Public Class Form1
   Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the settings for the mode in utversion in two passes: first hard-coded defaults per
    ''' mode, then saved values that replace them where they exist. If utversion is outside 1 to 4,
    ''' no defaults are set and ws and templinkname stay empty.
    ''' </summary>
    Sub readreg()
        Dim key As RegistryKey
        Dim keyvalue, ws, directorypathtouse, hivekeystring, hivevaluestring, templinkname As String
        Dim myencrypter As New TripleDES
        Select Case utversion
            Case 1
                StatusBar1.Panels(0).Text = "Mode:  UT1"
                ws = "TORRATIA2"
                templinkname = "UT1"
                directorypathtouse = "C:\UnrealTournament"
                uccpath = "C:\UnrealTournament\System"
                comppath = "C:\UnrealTournament\Compressed"
                cfolder = "C:\UnrealTournament\Cache"
                decomppath = "C:\UnrealTournament\Decompressed"
                rurl = "http://uz.gameservers.net"
                ftpserv = "uz.gameservers.net"
                ftpport = "21"
                ftpuser = "upload"
                ftppath = "unrealtournament"
                ftppass = myencrypter.Encrypt("upload")
                hivekeystring = "SOFTWARE\Unreal Technology\Installed Apps\UnrealTournament"
                hivevaluestring = "Folder"
                ccfolder = "C:\UnrealTournament\Cache\Convert"
            Case 2
                StatusBar1.Panels(0).Text = "Mode:  UT2K3"
                ws = "TORRATIA2"
                templinkname = "UT2K3"
                directorypathtouse = "C:\UT2003"
                uccpath = "C:\UT2003"
                comppath = "C:\UT2003\Compressed"
                cfolder = "C:\UT2003\Cache"
                decomppath = "C:\UT2003\Decompressed"
                rurl = "http://uz2.gameservers.net/ut2003/"
                ftpserv = "uz2.gameservers.net"
                ftpport = "21"
                ftpuser = "upload"
                ftppath = "unrealtournament2003"
                ftppass = myencrypter.Encrypt("upload")
                hivekeystring = "SOFTWARE\Unreal Technology\Installed Apps\UT2003\"
                hivevaluestring = "Folder"
                ccfolder = "C:\UT2003\Cache\Convert"
            Case 3
                StatusBar1.Panels(0).Text = "Mode:  U2XMP"
                ws = "TORRATIA2"
                templinkname = "U2XMP"
                directorypathtouse = "C:\U2XMP"
                uccpath = "C:\U2XMP"
                comppath = "C:\U2XMP\Compressed"
                decomppath = "C:\U2XMP\Decompressed"
                cfolder = "C:\U2XMP\Cache"
                rurl = "http://uz2.gameservers.net/ut2003"
                ftpserv = "uz2.gameservers.net"
                ftpport = "21"
                ftpuser = "upload"
                ftppath = "unrealtournament2003"
                ftppass = myencrypter.Encrypt("upload")
                hivekeystring = "SOFTWARE\Unreal Technology\Installed Apps\U2XMP\"
                hivevaluestring = "Folder"
                ccfolder = "C:\U2XMP\Cache\Convert"
            Case 4
                StatusBar1.Panels(0).Text = "Mode:  UT2K4"
                ws = "TORRATIA2"
                templinkname = "UT2K4"
                directorypathtouse = "C:\UT2004"
                uccpath = "C:\UT2004\System"
                comppath = "C:\UT2004\Compressed"
                decomppath = "C:\UT2004\Decompressed"
                cfolder = "C:\UT2004\Cache"
                rurl = "http://uz2.gameservers.net/ut2004/"
                ftpserv = "uz2.gameservers.net"
                ftpport = "21"
                ftpuser = "upload"
                ftppath = "unrealtournament2004"
                ftppass = myencrypter.Encrypt("upload")
                hivekeystring = "SOFTWARE\Unreal Technology\Installed Apps\UT2004\"
                hivevaluestring = "Folder"
                ccfolder = "C:\UT2004\Cache\Convert"
        End Select
        ' Every GetSetting below uses the current field value as its fallback, so a setting that
        ' was never saved keeps the per-mode default from the Select above.
        ftppass = GetSetting(ws, templinkname, "ftppass", ftppass)
        ftppass = myencrypter.Decrypt(ftppass)
        copyfile = CBool(GetSetting(ws, templinkname, "copyfile", "False"))
        ignoredir = CBool(GetSetting(ws, templinkname, "ignoredir", "True"))
        fileloc = GetSetting(ws, templinkname, "mappath", directorypathtouse)
        rurl = GetSetting(ws, templinkname, "reserver", rurl)
        ' If the install key is missing, OpenSubKey returns Nothing and GetValue raises an error
        ' that is suppressed here. keyvalue then stays Nothing, which VB treats as equal to "", so
        ' the stored uccpath is used instead.
        On Error Resume Next
        key = Registry.LocalMachine.OpenSubKey(hivekeystring, False)
        keyvalue = key.GetValue(hivevaluestring)
        key.Close()
        Err.Clear()
        On Error GoTo 0
        If keyvalue = "" Then
            uccpath = GetSetting(ws, templinkname, "uccpath", uccpath)
        Else
            ' A registry folder of "D:\Games\X" gives the uccpath "D:\Games\X\System".
            uccpath = keyvalue & "\System"
        End If
        ' A saved uccpath wins over the registry folder only when ucc.exe actually exists in it,
        ' so a stale saved path does not hide a valid install.
        If System.IO.File.Exists(GetSetting(ws, templinkname, "uccpath", uccpath) & "\ucc.exe") Then 'To not re do it above after the sub is run.
            uccpath = GetSetting(ws, templinkname, "uccpath", uccpath)
        End If
        ' Drops one trailing backslash, so later code can always append "\name". For example,
        ' "C:\Game\System\" becomes "C:\Game\System".
        If Microsoft.VisualBasic.Right(uccpath, 1) = "\" Then
            uccpath = Microsoft.VisualBasic.Left(uccpath, Len(uccpath) - 1)
        End If
        comppath = GetSetting(ws, templinkname, "uz2path", comppath)
        decomppath = GetSetting(ws, templinkname, "decomppath", decomppath)
        ' recquery, ftppromptpw and the other flags below are stored as strings. CBool turns
        ' "True", "False", "1" and "0" into Booleans, and a non-boolean stored string raises an
        ' error here.
        CheckBox1.Checked = CBool(GetSetting(ws, templinkname, "recquery", True))
        ftpserv = GetSetting(ws, templinkname, "ftpsrv", ftpserv)
        ftpport = GetSetting(ws, templinkname, "ftpport", ftpport)
        ftpuser = GetSetting(ws, templinkname, "ftpuser", ftpuser)
        ftppath = GetSetting(ws, templinkname, "ftppath", ftppath)
        ftppromptpw = CBool(GetSetting(ws, templinkname, "ftppromptpw", "False"))
        cscomp = CBool(GetSetting(ws, templinkname, "casesenv", "1"))
        cachehtml = CBool(GetSetting(ws, templinkname, "cache", "0"))
        TOsmall = CBool(GetSetting(ws, templinkname, "smallcomp", "0"))
        useexcep = CBool(GetSetting(ws, templinkname, "useexcept", "1"))
        elist_touse = GetSetting(ws, templinkname, "elistuse", "Original Content")
        cfolder = GetSetting(ws, templinkname, "cfolder", cfolder)
        ftpquery = CBool(GetSetting(ws, templinkname, "ftpquery", "0"))
        qtype = CInt(GetSetting(ws, templinkname, "qtype", "1"))
        qfileloc = GetSetting(ws, templinkname, "qfileloc", "")
        ccfolder = GetSetting(ws, templinkname, "ccfolder", ccfolder)
        cdelete = GetSetting(ws, templinkname, "cdelete", "False")
        chierarchy = GetSetting(ws, templinkname, "chierarchy", "False")
        coverwrite = GetSetting(ws, templinkname, "coverwrite", "False")
        Text1.Text = fileloc
        ' Applies the saved query type by running the matching menu handler, so the menus and
        ' related state match what the menu click would produce. A qtype other than 1, 2 or 3
        ' triggers no handler.
        Select Case qtype
            Case 1
                mnuHqt_Click(Me, Nothing)
            Case 2
                mnuFqt_Click(Me, Nothing)
            Case 3
                mnuLqt_Click(Me, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Switches to mode 1. The temporary list file is deleted from the old uccpath before readreg
    ''' changes it. writereg must run while utversion still holds the old mode, so the settings are
    ''' saved under the section they came from.
    ''' </summary>
    Sub mnuUT1m_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUT1m.Click
        'Update all menu items
        If mnuUT1m.Checked = True Then Exit Sub
        If System.IO.File.Exists(uccpath & "\~templist.txt") Then Kill(uccpath & "\~templist.txt")
        writereg()
        utversion = 1
        readreg()
        mnuUT1m.Checked = True
        mnuUT2k3m.Checked = False
        mnuU2XMPm.Checked = False
        mnuUT2k4.Checked = False
        rtstatus.Text = ""
        ' Mode 1 turns the install and list menus off, while the other mode handlers in this class
        ' turn them on.
        mnuUinstall.Enabled = False
        mnuUList.Enabled = False
    End Sub

    ''' <summary>
    ''' Saves the shared fields under the section for the current utversion. ws and templinkname are
    ''' untyped, so they hold Objects that are passed to SaveSetting.
    ''' </summary>
    Sub writereg()
        Dim ws, templinkname
        Dim myencrypter As New TripleDES
        Select Case utversion
            Case 1
                ws = "TORRATIA2"
                templinkname = "UT1"
            Case 2
                ws = "TORRATIA2"
                templinkname = "UT2K3"
            Case 3
                ws = "TORRATIA2"
                templinkname = "U2XMP"
            Case 4
                ws = "TORRATIA2"
                templinkname = "UT2K4"
        End Select
        ' Encrypts ftppass in the field itself, not in a copy. After a mode switch, readreg
        ' decrypts the stored value again, which returns the field to plain text.
        ftppass = myencrypter.Encrypt(ftppass)
        SaveSetting(ws, templinkname, "copyfile", copyfile)
        SaveSetting(ws, templinkname, "ignoredir", ignoredir)
        SaveSetting(ws, templinkname, "ftppass", ftppass)
        SaveSetting(ws, templinkname, "uccpath", uccpath)
        SaveSetting(ws, templinkname, "recquery", CheckBox1.Checked)
        SaveSetting(ws, templinkname, "mappath", fileloc)
        SaveSetting(ws, templinkname, "reserver", rurl)
        SaveSetting(ws, templinkname, "uz2path", comppath)
        SaveSetting(ws, templinkname, "decomppath", decomppath)
        SaveSetting(ws, templinkname, "ftpsrv", ftpserv)
        SaveSetting(ws, templinkname, "ftpport", ftpport)
        SaveSetting(ws, templinkname, "ftpuser", ftpuser)
        SaveSetting(ws, templinkname, "ftppath", ftppath)
        SaveSetting(ws, templinkname, "ftppromptpw", ftppromptpw)
        SaveSetting(ws, templinkname, "casesenv", cscomp)
        SaveSetting(ws, templinkname, "cache", cachehtml)
        SaveSetting(ws, templinkname, "smallcomp", TOsmall)
        SaveSetting(ws, templinkname, "useexcept", useexcep)
        SaveSetting(ws, templinkname, "elistuse", elist_touse)
        SaveSetting(ws, templinkname, "cfolder", cfolder)
        ' The mode is saved in a shared "Config" section rather than the per-mode section, so the
        ' program can find the last active mode without first knowing it.
        SaveSetting(ws, "Config", "mode", utversion)
        SaveSetting(ws, templinkname, "qtype", qtype)
        SaveSetting(ws, templinkname, "qfileloc", qfileloc)
        SaveSetting(ws, templinkname, "ccfolder", ccfolder)
        SaveSetting(ws, templinkname, "cdelete", cdelete)
        SaveSetting(ws, templinkname, "chierarchy", chierarchy)
        SaveSetting(ws, templinkname, "coverwrite", coverwrite)
    End Sub

    Private Sub mnuUT2k3m_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUT2k3m.Click
        'Update all menu items
        If mnuUT2k3m.Checked = True Then Exit Sub
        If System.IO.File.Exists(uccpath & "\~templist.txt") Then Kill(uccpath & "\~templist.txt")
        writereg()
        utversion = 2
        readreg()
        mnuUT1m.Checked = False
        mnuUT2k3m.Checked = True
        mnuU2XMPm.Checked = False
        mnuUT2k4.Checked = False
        rtstatus.Text = ""
        mnuUinstall.Enabled = True
        mnuUList.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens a folder picker that starts at the current path when one has been typed. A cancelled
    ''' or empty result leaves Text1 unchanged. fileloc is only updated when Text1 loses focus.
    ''' </summary>
    Private Sub command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles command2.Click
        Dim tempfolder
        If Text1.Text = "" Then
            tempfolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select A Directory", "")
        Else
            tempfolder = BrowseDirectorysOnly.BrowseForFolder(Me, "Select a directory", Text1.Text)
        End If
        If Len(tempfolder) > 0 Then Text1.Text = tempfolder
    End Sub

    ''' <summary>
    ''' Normalizes the path the same way readreg normalizes uccpath, for example "C:\Maps\" becomes
    ''' "C:\Maps", and then stores it in fileloc, which writereg saves as "mappath".
    ''' </summary>
    Private Sub Text1_leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.Leave
        If Microsoft.VisualBasic.Right(Text1.Text, 1) = "\" Then
            Text1.Text = Microsoft.VisualBasic.Left(Text1.Text, Len(Text1.Text) - 1)
        End If
        fileloc = Text1.Text
    End Sub

    ''' <summary>
    ''' Flips the enabled state based on Text2's current state instead of reading the checkbox, so
    ''' Text2 and the sanity-check menu item always change together.
    ''' </summary>
    Private Sub Check2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Text2.Enabled = True Then
            Text2.Enabled = False
            mnuSanityCheck.Enabled = False
        Else
            Text2.Enabled = True
            mnuSanityCheck.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Same save, switch and load order as the mode 1 handler, for mode 4, with the install and
    ''' list menus enabled.
    ''' </summary>
    Private Sub mnuUT2k4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUT2k4.Click
        'Update all menu items
        If mnuUT2k4.Checked = True Then Exit Sub
        If System.IO.File.Exists(uccpath & "\~templist.txt") Then Kill(uccpath & "\~templist.txt")
        writereg()
        utversion = 4
        readreg()
        mnuUT1m.Checked = False
        mnuUT2k3m.Checked = False
        mnuU2XMPm.Checked = False
        mnuUT2k4.Checked = True
        rtstatus.Text = ""
        mnuUinstall.Enabled = True
        mnuUList.Enabled = True
    End Sub

    Private Sub Text2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text2.Leave
        If Text2.Text = "" Then Exit Sub
        If Not Microsoft.VisualBasic.Left(Text2.Text, 7) = "http://" And qtype = 1 Then
            Text2.Text = "http://" & Text2.Text
        End If
    End Sub

End Class 'End Form1
