#Region " Imports "
Imports System.IO
#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.WebClient1 = New System.Net.WebClient()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.command1 = New System.Windows.Forms.Button()
        Me.command5 = New System.Windows.Forms.Button()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.rtstatus = New System.Windows.Forms.TextBox()
        Me.command2 = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuTORRATIA = New System.Windows.Forms.MenuItem()
        Me.mnuRedirect_list = New System.Windows.Forms.MenuItem()
        Me.mnuSanityCheck = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.mnuUpdate = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MnuExit = New System.Windows.Forms.MenuItem()
        Me.mnuConfigMain = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuFTP = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.mnuClear_Cache = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuHqt = New System.Windows.Forms.MenuItem()
        Me.mnuFqt = New System.Windows.Forms.MenuItem()
        Me.mnuLqt = New System.Windows.Forms.MenuItem()
        Me.mnuMode = New System.Windows.Forms.MenuItem()
        Me.mnuUT2k4 = New System.Windows.Forms.MenuItem()
        Me.mnuU2XMPm = New System.Windows.Forms.MenuItem()
        Me.mnuUT2k3m = New System.Windows.Forms.MenuItem()
        Me.mnuUT1m = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MnuCompress = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuDecompress = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.mnuUinstall = New System.Windows.Forms.MenuItem()
        Me.mnuUList = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.mnuConvertCache = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.WebClient2 = New System.Net.WebClient()
        Me.Inet1 = New AxInetCtlsObjects.AxInet()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Inet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WebClient1
        '
        Me.WebClient1.BaseAddress = ""
        Me.WebClient1.Credentials = Nothing
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Location of files to check:"
        '
        'Text1
        '
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Location = New System.Drawing.Point(8, 24)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(248, 20)
        Me.Text1.TabIndex = 1
        Me.Text1.Text = ""
        Me.ToolTip1.SetToolTip(Me.Text1, "Locatin of files to check if on redirect.")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Redirect server to query (URL):"
        '
        'Text2
        '
        Me.Text2.BackColor = System.Drawing.SystemColors.Window
        Me.Text2.Location = New System.Drawing.Point(8, 88)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(248, 20)
        Me.Text2.TabIndex = 3
        Me.Text2.Text = ""
        Me.ToolTip1.SetToolTip(Me.Text2, "Your redirect server url, or local path.")
        '
        'command1
        '
        Me.command1.Location = New System.Drawing.Point(272, 8)
        Me.command1.Name = "command1"
        Me.command1.Size = New System.Drawing.Size(80, 32)
        Me.command1.TabIndex = 4
        Me.command1.Text = "Query Redirect"
        Me.ToolTip1.SetToolTip(Me.command1, "Query redirect for missing files.")
        '
        'command5
        '
        Me.command5.Location = New System.Drawing.Point(272, 48)
        Me.command5.Name = "command5"
        Me.command5.Size = New System.Drawing.Size(80, 32)
        Me.command5.TabIndex = 5
        Me.command5.Text = "FTP to Server"
        Me.ToolTip1.SetToolTip(Me.command5, "FTP files in compressed folder to redirect server.")
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Location = New System.Drawing.Point(272, 88)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(88, 32)
        Me.Check1.TabIndex = 6
        Me.Check1.Text = "Compress missing files"
        Me.ToolTip1.SetToolTip(Me.Check1, "Select this checkbox to compress missing files during a query.")
        '
        'rtstatus
        '
        Me.rtstatus.BackColor = System.Drawing.SystemColors.Window
        Me.rtstatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rtstatus.Location = New System.Drawing.Point(7, 128)
        Me.rtstatus.MaxLength = 527670000
        Me.rtstatus.Multiline = True
        Me.rtstatus.Name = "rtstatus"
        Me.rtstatus.ReadOnly = True
        Me.rtstatus.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.rtstatus.Size = New System.Drawing.Size(352, 208)
        Me.rtstatus.TabIndex = 7
        Me.rtstatus.Text = ""
        Me.rtstatus.WordWrap = False
        '
        'command2
        '
        Me.command2.Location = New System.Drawing.Point(216, 8)
        Me.command2.Name = "command2"
        Me.command2.Size = New System.Drawing.Size(32, 16)
        Me.command2.TabIndex = 9
        Me.command2.Text = "....."
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTORRATIA, Me.mnuConfigMain, Me.MenuItem2, Me.mnuMode, Me.MenuItem7, Me.MenuItem6})
        '
        'mnuTORRATIA
        '
        Me.mnuTORRATIA.Index = 0
        Me.mnuTORRATIA.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRedirect_list, Me.mnuSanityCheck, Me.MenuItem16, Me.MenuItem15, Me.MenuItem11, Me.mnuUpdate, Me.MenuItem13, Me.MnuExit})
        Me.mnuTORRATIA.Text = "TORRATIA"
        '
        'mnuRedirect_list
        '
        Me.mnuRedirect_list.Index = 0
        Me.mnuRedirect_list.Text = "Redirect File List..."
        '
        'mnuSanityCheck
        '
        Me.mnuSanityCheck.Index = 1
        Me.mnuSanityCheck.Text = "Sanity Check"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 2
        Me.MenuItem16.Text = "-"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 3
        Me.MenuItem15.Text = "Redirect Cleaner"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 4
        Me.MenuItem11.Text = "-"
        '
        'mnuUpdate
        '
        Me.mnuUpdate.Index = 5
        Me.mnuUpdate.Text = "Check for Update"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 6
        Me.MenuItem13.Text = "-"
        '
        'MnuExit
        '
        Me.MnuExit.Index = 7
        Me.MnuExit.Text = "Exit"
        '
        'mnuConfigMain
        '
        Me.mnuConfigMain.Index = 1
        Me.mnuConfigMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.mnuFTP, Me.MenuItem10, Me.mnuClear_Cache})
        Me.mnuConfigMain.Text = "Settings"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "TORRATIA Settings..."
        '
        'mnuFTP
        '
        Me.mnuFTP.Index = 1
        Me.mnuFTP.Text = "FTP Settings..."
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 2
        Me.MenuItem10.Text = "-"
        '
        'mnuClear_Cache
        '
        Me.mnuClear_Cache.Index = 3
        Me.mnuClear_Cache.Text = "Clear Cache"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHqt, Me.mnuFqt, Me.mnuLqt})
        Me.MenuItem2.Text = "Query Type"
        '
        'mnuHqt
        '
        Me.mnuHqt.Index = 0
        Me.mnuHqt.Text = "HTTP"
        '
        'mnuFqt
        '
        Me.mnuFqt.Index = 1
        Me.mnuFqt.Text = "FTP"
        '
        'mnuLqt
        '
        Me.mnuLqt.Index = 2
        Me.mnuLqt.Text = "Local Path"
        '
        'mnuMode
        '
        Me.mnuMode.Index = 3
        Me.mnuMode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUT2k4, Me.mnuU2XMPm, Me.mnuUT2k3m, Me.mnuUT1m})
        Me.mnuMode.Text = "Game Mode"
        '
        'mnuUT2k4
        '
        Me.mnuUT2k4.Index = 0
        Me.mnuUT2k4.Text = "UT2K4"
        '
        'mnuU2XMPm
        '
        Me.mnuU2XMPm.Index = 1
        Me.mnuU2XMPm.Text = "U2XMP"
        '
        'mnuUT2k3m
        '
        Me.mnuUT2k3m.Index = 2
        Me.mnuUT2k3m.Text = "UT2K3"
        '
        'mnuUT1m
        '
        Me.mnuUT1m.Index = 3
        Me.mnuUT1m.Text = "UT1"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 4
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuCompress, Me.MenuItem8, Me.MenuItem5, Me.mnuDecompress, Me.MenuItem9, Me.MenuItem12, Me.MenuItem17, Me.MenuItem18, Me.MenuItem20, Me.mnuUinstall, Me.mnuUList, Me.MenuItem19, Me.mnuConvertCache})
        Me.MenuItem7.Text = "Extras"
        '
        'MnuCompress
        '
        Me.MnuCompress.Index = 0
        Me.MnuCompress.Text = "Compress File"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.Text = "Batch Compress Files"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "-"
        '
        'mnuDecompress
        '
        Me.mnuDecompress.Index = 3
        Me.mnuDecompress.Text = "Decompress File"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 4
        Me.MenuItem9.Text = "Batch Decompress Files"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 5
        Me.MenuItem12.Text = "-"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 6
        Me.MenuItem17.Text = "Get Full MD5"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 7
        Me.MenuItem18.Text = "Get Quick MD5"
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 8
        Me.MenuItem20.Text = "-"
        '
        'mnuUinstall
        '
        Me.mnuUinstall.Index = 9
        Me.mnuUinstall.Text = "UMOD Installer"
        '
        'mnuUList
        '
        Me.mnuUList.Index = 10
        Me.mnuUList.Text = "UMOD List Contents"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 11
        Me.MenuItem19.Text = "-"
        '
        'mnuConvertCache
        '
        Me.mnuConvertCache.Index = 12
        Me.mnuConvertCache.Text = "Cache Converter"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 5
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem14, Me.MenuItem4})
        Me.MenuItem6.Text = "Help"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.Text = "Help"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 1
        Me.MenuItem14.Text = "-"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "About TORRATIA..."
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 358)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel3, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(368, 24)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 10
        Me.StatusBar1.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Text = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 108
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Width = 108
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel2.MinWidth = 50
        Me.StatusBarPanel2.Text = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 152
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 16)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Status:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(216, 72)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(32, 16)
        Me.Button1.TabIndex = 15
        Me.Button1.Text = "....."
        Me.Button1.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 48)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(120, 16)
        Me.CheckBox1.TabIndex = 16
        Me.CheckBox1.Text = "Search subfolders"
        Me.ToolTip1.SetToolTip(Me.CheckBox1, "This option will include subdirectories in query.")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(224, 352)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(136, 16)
        Me.ProgressBar1.TabIndex = 17
        Me.ProgressBar1.Visible = False
        '
        'WebClient2
        '
        Me.WebClient2.BaseAddress = ""
        Me.WebClient2.Credentials = Nothing
        '
        'Inet1
        '
        Me.Inet1.Enabled = True
        Me.Inet1.Location = New System.Drawing.Point(328, -32)
        Me.Inet1.Name = "Inet1"
        Me.Inet1.OcxState = CType(resources.GetObject("Inet1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Inet1.Size = New System.Drawing.Size(38, 38)
        Me.Inet1.TabIndex = 18
        '
        'Form1
        '
        Me.AcceptButton = Me.command1
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 382)
        Me.Controls.Add(Me.Inet1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.command2)
        Me.Controls.Add(Me.rtstatus)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.command5)
        Me.Controls.Add(Me.command1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(374, 416)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Redirect Server Checker"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Inet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Saves the window position and size under the "TORRATIA2\Config" settings, calls writereg,
    ''' deletes the temporary list in uccpath and then calls goodbye on a new frmSplash; Form1_Load
    ''' also calls it directly in automated mode, with e as Nothing.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        SaveSetting("TORRATIA2", "Config", "Top", Me.Top)
        SaveSetting("TORRATIA2", "Config", "Left", Me.Left)
        SaveSetting("TORRATIA2", "Config", "Width", Me.Width)
        SaveSetting("TORRATIA2", "Config", "Height", Me.Height)
        writereg()
        ' Kill raises an error when no file matches, so the existence check comes first.
        If File.Exists(uccpath & "\~templist.txt") Then
            Kill(uccpath & "\~templist.txt")
        End If
        Dim splash As New frmSplash()
        splash.goodbye()
    End Sub

    ''' <summary>
    ''' Every size and position is derived from the current form width and the status bar top, so
    ''' Form1_Load can call this to lay out the form.
    ''' </summary>
    Private Sub form1_resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim w As Object
        Dim statusTop As Object
        w = Me.Width
        statusTop = StatusBar1.Top
        ' At the minimum width of 374 the status box is 350 wide and the right-hand buttons sit at
        ' 272.
        rtstatus.Width = w - 24
        ' With the status bar at its designer top of 358, the box becomes 228 high and ends 2
        ' pixels above the bar's top.
        rtstatus.Height = statusTop - 130
        ' At width 374 both path boxes become Int(246.84) = 246.
        Text1.Width = Int(0.66 * w)
        Text2.Width = Int(0.66 * w)
        ' At width 374 the bar is 374 - 216 - 18 = 140 wide, and it sits 5 pixels below the status
        ' bar top.
        ProgressBar1.Width = (w - 216) - 18
        ProgressBar1.Top = statusTop + 5
        command1.Left = w - 102
        command5.Left = w - 102
        Check1.Left = w - 102
        ' Keeps the browse button 10 pixels inside the right edge of Text1.
        command2.Left = (Text1.Width + Text1.Left) - command2.Width - 10
        ' Keeps the hidden browse button for Text2 in the same column as the one for Text1.
        Button1.Left = command2.Left
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim modeSetting As Object
        Dim firstRun As Object
        ' In automated mode the game mode comes from frmSplash, and the first-run flag is not read
        ' from settings.
        If frmSplash.automated = True Then
            modeSetting = frmSplash.automode
        Else
            modeSetting = GetSetting("TORRATIA2", "Config", "mode", "4")
            firstRun = GetSetting("TORRATIA2", "Config", "frun", "0")
        End If
        ' apppath must be set before a query runs, because command1_Click builds the exclusion
        ' list paths from it.
        apppath = Application.StartupPath
        ' The form is scaled to the system font before Load; lay it out again at its final size.
        form1_resize(Me, e)
        utversion = modeSetting
        readreg()
        Versionstr = "2.12"
        StatusBar1.Panels.Item(2).Text = "TORRATIA " + Versionstr + " - www.redirectchecker.example"
        ' Only stored modes 1 to 4 select a game mode; the default "4" selects UT2K4.
        Select Case utversion
            Case 1
                mnuUT1m_Click(Nothing, Nothing)
            Case 2
                mnuUT2k3m_Click(Nothing, Nothing)
            Case 3
                mnuU2XMPm_Click(Nothing, Nothing)
            Case 4
                mnuUT2k4_Click(Nothing, Nothing)
        End Select
        ' In automated mode firstRun is never assigned, but AndAlso stops at the first test, so
        ' firstRun is not compared.
        If frmSplash.automated = False AndAlso firstRun = 0 Then
            SaveSetting("TORRATIA2", "Config", "frun", "1")
            rtupd("This appears to be your first time running TORRATIA, click settings on", False, True)
            rtupd("the menu to configure TORRATIA.", False, True)
        End If
        If frmSplash.beta = True Then
            rtupd("This is a private beta release, do not distribute.", False, True)
        End If
        If frmSplash.automated = True Then
            Me.WindowState = FormWindowState.Minimized
            Check1.Checked = True
            Call command1_Click("", Nothing)
            If frmSplash.autoftp = True Then
                ' The upload runs after the query, so the files compressed into comppath are
                ' already there.
                Call command5_Click(Me, Nothing)
            End If
            ' This runs the save-and-cleanup steps of the Closed handler directly; the form itself
            ' is not closed by this call.
            Call Form1_Closed(Me, Nothing)
        End If
    End Sub

End Class
