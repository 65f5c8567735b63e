Imports System.IO

''' <summary>The main window's menus and small controls, and the dialogs they open.</summary>
Public Class WindowTests
    <Fact>
    Public Sub GameModeKeepsEachModesSettingsAndTheUmodMenusFollowIt()
        ' The root folder that Game returns is not needed here; the test uses only the UT2K4
        ' settings it prepares.
        Game(4)
        Run(Sub()
                Window.mnuHqt.PerformClick()
                Window.Text2.Text = "http://127.0.0.1/mine/"
                Form1.ftppass = "pass word"
                ' Switching to UT1 must load a different redirect URL and turn off both the
                ' install and list menus; with Or, the assertion fails if either one is still
                ' enabled.
                Window.mnuUT1m.PerformClick()
                Assert.Equal("Mode:  UT1", Window.StatusBar1.Panels(0).Text)
                Assert.False(Window.mnuUinstall.Enabled Or Window.mnuUList.Enabled)
                Assert.NotEqual("http://127.0.0.1/mine/", Form1.rurl)
                Window.mnuUT2k3m.PerformClick()
                Assert.Equal("Mode:  UT2K3", Window.StatusBar1.Panels(0).Text)
                ' In UT2K3 mode both menus must be on; And fails if either is off.
                Assert.True(Window.mnuUinstall.Enabled And Window.mnuUList.Enabled)
                Window.mnuU2XMPm.PerformClick()
                Assert.False(Window.mnuUinstall.Enabled)
                ' Going back to UT2K4 must restore the URL and password typed earlier. The
                ' registry value under TORRATIA2/UT2K4 must differ, so the password is expected to
                ' be kept in memory, not written to settings, by the switch.
                Window.mnuUT2k4.PerformClick()
                Assert.Equal("Mode:  UT2K4", Window.StatusBar1.Panels(0).Text)
                Assert.True(Window.mnuUinstall.Enabled)
                Assert.Equal("http://127.0.0.1/mine/", Window.Text2.Text)
                Assert.Equal("pass word", Form1.ftppass)
                Assert.NotEqual("pass word", GetSetting("TORRATIA2", "UT2K4", "ftppass"))
            End Sub)
    End Sub

    ''' <summary>
    ''' The status strings are compared exactly, and the Local text has one space after the colon
    ''' while FTP and HTTP have two.
    ''' </summary>
    <Fact>
    Public Sub QueryTypeMenuSwitchesTheRedirectBox()
        Game(4)
        Run(Sub()
                Window.mnuFqt.PerformClick()
                Assert.Equal("Query type:  FTP", Window.StatusBar1.Panels(1).Text)
                Assert.False(Window.Text2.Enabled Or Window.mnuSanityCheck.Enabled)
                Window.mnuLqt.PerformClick()
                Assert.Equal("Query type: Local", Window.StatusBar1.Panels(1).Text)
                Assert.True(Window.Text2.Enabled And Window.Button1.Visible)
                Window.mnuHqt.PerformClick()
                Assert.Equal("Query type:  HTTP", Window.StatusBar1.Panels(1).Text)
                ' HTTP mode refills the redirect box from Form1.rurl and hides the browse button
                ' that Local mode showed.
                Assert.Equal(Form1.rurl, Window.Text2.Text)
                Assert.False(Window.Button1.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub SmallControlsClearTheStatusCompleteThePathsAndBrowse()
        Dim root As String = Game(4)
        Directory.CreateDirectory(root & "/Redirect/Sub")
        Run(Sub()
                Window.rtupd("something")
                ' Clicking Label3 clears the status box, leaving only a CRLF.
                Raise(Window.Label3, "Click")
                Assert.Equal(vbCrLf, Window.rtstatus.Text)
                Window.mnuHqt.PerformClick()
                Window.Text2.Text = "127.0.0.1/redirect"
                Raise(Window.Text2, "Leave")
                Assert.Equal("http://127.0.0.1/redirect", Window.Text2.Text)
                Window.Text1.Text = root & "/Maps\"
                ' Leaving Text1 stores the path in Form1.fileloc without its trailing backslash.
                Raise(Window.Text1, "Leave")
                Assert.Equal(root & "/Maps", Form1.fileloc)
                Window.mnuLqt.PerformClick()
                Window.Text2.Text = root & "/Redirect/Sub"
            End Sub)
        ' Both answers are queued before the clicks that open the two browse dialogs. The
        ' assertions expect each browse to end one folder above its box's path: root/Maps gives
        ' root, and root/Redirect/Sub gives root/Redirect.
        Answer(Up, Up)
        Run(Sub() Window.command2.PerformClick())
        Run(Sub() Window.Button1.PerformClick())
        Run(Sub()
                Assert.Equal(root, Window.Text1.Text)
                Assert.Equal(root & "/Redirect", Form1.qfileloc)
            End Sub)
    End Sub

    ''' <summary>
    ''' The dialog is found as the last Form3 among the open forms, so the newest instance is the
    ''' one returned.
    ''' </summary>
    Private Function Settings() As Form3
        Dim found As Form3 = Nothing
        Run(Sub()
                Window.MenuItem1.PerformClick()
                found = Application.OpenForms.OfType(Of Form3)().Last()
            End Sub)
        Return found
    End Function

    ''' <summary>
    ''' Cancel (Button4) must leave Form1.comppath unchanged after Text2 is edited. OK (Button1)
    ''' must copy both the edited path and the Check2 state (cachehtml) into Form1.
    ''' </summary>
    <Fact>
    Public Sub SettingsDialogShowsTheModesSettingsOkCopiesThemCancelLeavesThem()
        Dim root As String = Game(4)
        Dim dialog As Form3 = Settings()
        Run(Sub()
                Assert.Equal(root & "/System", dialog.Text1.Text)
                Assert.Equal(root & "/Compressed", dialog.Text2.Text)
                Assert.Equal("Original Content", dialog.ComboBox1.Text)
                dialog.Text2.Text = root & "/Other"
                dialog.Button4.PerformClick()
                Assert.Equal(root & "/Compressed", Form1.comppath)
            End Sub)
        dialog = Settings()
        Run(Sub()
                dialog.Text2.Text = root & "/Other"
                dialog.Check2.Checked = True
                dialog.Button1.PerformClick()
                Assert.Equal(root & "/Other", Form1.comppath)
                Assert.True(Form1.cachehtml)
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingsBrowseButtonsTakeOnlyAFolderWithUccAndEditCreatesTheList()
        Dim root As String = Game(4)
        Directory.CreateDirectory(root & "/System/Sub")
        Directory.CreateDirectory(root & "/Compressed")
        Dim dialog As Form3 = Settings()
        Dim list As String = Form1.apppath & "/elists/UT2004/2k4.ini"
        Run(Sub() dialog.Text1.Text = root & "/Maps")
        ' The first browse starts from Maps and is answered OK then Cancel, and it must leave
        ' Text1 as typed.
        Answer(Up, Click("OK"), Click("Cancel"))
        Run(Sub() dialog.Button2.PerformClick())
        Run(Sub() Assert.Equal(root & "/Maps", dialog.Text1.Text))
        Run(Sub() dialog.Text1.Text = root & "/System/Sub")
        ' With these answers, browsing from System/Sub must set Text1 to System, and the Button3
        ' browse must set Text2 to root.
        Answer(Up, Up, Click("Yes"))
        Run(Sub() dialog.Button2.PerformClick())
        Run(Sub() dialog.Button3.PerformClick())
        Run(Sub()
                Assert.Equal(root & "/System", dialog.Text1.Text)
                Assert.Equal(root, dialog.Text2.Text)
                ' Button7 must create 2k4.ini under apppath/elists/UT2004 and show it. The test
                ' polls until the Shown file names the list.
                dialog.Button7.PerformClick()
            End Sub)
        Assert.True(File.Exists(list))
        Assert.True(Eventually(Function() File.Exists(Shown) AndAlso File.ReadAllText(Shown).Contains("2k4.ini")))
        File.Delete(list)
        Run(Sub() dialog.Button4.PerformClick())
        ' A saved label that the list does not offer names no file: "edit" does nothing.
        Run(Sub() Form1.elist_touse = "Custom (xmpcustom.ini)")
        dialog = Settings()
        ' The test expects the timer from Answer to be still enabled after Button7, and it is
        ' stopped before Cancel so it does not keep running.
        Dim asked As Timer = Answer(Click("Yes"))
        Run(Sub()
                dialog.Button7.PerformClick()
                Assert.True(asked.Enabled)
                asked.Stop()
                dialog.Button4.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub FtpSettingsOkWritesTheValuesBack()
        Game(4)
        Run(Sub()
                ' The FTP dialog must open with Text1 prefilled from Form1.ftpserv.
                Form1.ftpserv = "old.example"
                Window.mnuFTP.PerformClick()
                Dim dialog As frmftp = Application.OpenForms.OfType(Of frmftp)().Last()
                Assert.Equal("old.example", dialog.Text1.Text)
                dialog.Text1.Text = "127.0.0.1"
                dialog.Text2.Text = "user"
                dialog.Text3.Text = "secret"
                dialog.Text4.Text = "ut2004"
                dialog.Text5.Text = "2121"
                dialog.CheckBox1.Checked = True
                dialog.Button1.PerformClick()
                ' OK must write all five boxes back, in this order: server, user, password, path,
                ' port.
                Assert.Equal({"127.0.0.1", "user", "secret", "ut2004", "2121"}, {Form1.ftpserv, Form1.ftpuser, Form1.ftppass, Form1.ftppath, Form1.ftpport})
                Assert.True(Form1.ftppromptpw)
                ' The prompt flag is set back to False so it does not carry into other tests.
                Form1.ftppromptpw = False
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Run(Sub()
                Window.MenuItem4.PerformClick()
                Dim about As frmAbout = Application.OpenForms.OfType(Of frmAbout)().Last()
                ' The About label must contain 2.12, and Button1 must dispose the form rather than
                ' only hide it.
                Assert.Contains("2.12", about.Label1.Text)
                about.Button1.PerformClick()
                Assert.True(about.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Public Sub HelpOpensThePage()
        Run(Sub() Window.MenuItem3.PerformClick())
        ' The test polls until the Shown file holds the readme's heading, then checks that it
        ' names the Help readme path.
        Assert.True(Eventually(Function() File.Exists(Shown) AndAlso File.ReadAllText(Shown).Contains("<h1>TORRATIA")))
        Assert.Contains("Help/TORRATIA Readme.htm", File.ReadAllText(Shown))
    End Sub
End Class
