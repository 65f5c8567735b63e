' Declares the main window's controls and menu items, which the constructor builds through the
' designer's InitializeComponent call and Dispose releases. Alongside these per-instance controls
' it holds a set of Shared settings fields for paths, flags, FTP connection values and cache
' options. These belong to the class rather than to any one window, so every Form1 instance and
' any other code reading them through Form1 sees the same values. Each Form1 also creates its own
' Form3, frmftp, frmAbout and frmCache, and these exist before any control is built.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Field initializers such as form3 and frmftp run right after MyBase.New and before
    ''' InitializeComponent, so those forms exist by the time the controls are created; code that
    ''' touches the controls must come after the InitializeComponent call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose (disposing True) releases the components container; when
        ' reached from the finalizer, managed objects may already be finalized, so they are left
        ' alone.
        If disposing Then
            ' components stays Nothing if nothing was added to it, so this check prevents a
            ' NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own window handle and child controls are
        ' released too.
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' WithEvents lets handler methods attach to this item's events through a Handles clause, and
    ''' reassigning the field moves those handlers to the new object; the same holds for every
    ''' WithEvents field below.
    ''' </summary>
    Friend WithEvents mnuUpdate As System.Windows.Forms.MenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents command1 As System.Windows.Forms.Button
    Friend WithEvents command5 As System.Windows.Forms.Button
    Friend WithEvents Inet1 As AxInetCtlsObjects.AxInet
    ''' <summary>
    ''' WebClient1 and WebClient2 are also declared WithEvents, so their download events can be
    ''' handled with Handles clauses just like control events.
    ''' </summary>
    Friend WithEvents WebClient2 As System.Net.WebClient
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents command2 As System.Windows.Forms.Button
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuUList As System.Windows.Forms.MenuItem
    Friend WithEvents WebClient1 As System.Net.WebClient
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mnuUinstall As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rtstatus As System.Windows.Forms.TextBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDecompress As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCompress As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConvertCache As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuTORRATIA As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents mnuClear_Cache As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUT2k3m As System.Windows.Forms.MenuItem
    Friend WithEvents mnuU2XMPm As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUT1m As System.Windows.Forms.MenuItem
    Friend WithEvents MnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents mnuFTP As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConfigMain As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuLqt As System.Windows.Forms.MenuItem
    Friend WithEvents Text2 As System.Windows.Forms.TextBox
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuMode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFqt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUT2k4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRedirect_list As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHqt As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSanityCheck As System.Windows.Forms.MenuItem

#End Region

#Region " Dim "
    ''' <summary>
    ''' Shared fields are initialized once per application domain when the class is first used;
    ''' apart from Versionstr, the strings start as Nothing, the Booleans as False and qtype as 0
    ''' until code assigns them.
    ''' </summary>
    Public Shared Versionstr As String = "1.11"
    Public Shared apppath As String
    Public Shared utversion As String
    Public Shared uccpath As String
    Public Shared comppath As String
    Public Shared decomppath As String
    Public Shared cscomp As Boolean
    Public Shared cachehtml As Boolean
    Public Shared useexcep As Boolean
    Public Shared TOsmall As Boolean
    Public Shared elist_touse As String
    Public Shared copyfile As Boolean
    Public Shared ignoredir As Boolean

    Public Shared rurl As String
    Public Shared fileloc As String
    Public Shared qfileloc As String
    Public Shared compress As Boolean

    ''' <summary>
    ''' ftpport is held as a String rather than a number, so code that needs a numeric port must
    ''' convert it and cope with text that does not parse.
    ''' </summary>
    Public Shared ftpserv As String
    Public Shared ftpport As String
    Public Shared ftpuser As String
    Public Shared ftppass As String
    Public Shared ftppath As String
    Public Shared ftpquery As Boolean
    Public Shared ftppromptpw As Boolean
    Public Shared qtype As Integer

    ''' <summary>
    ''' Unlike the Shared settings, these forms are per instance: each new Form1 creates its own
    ''' Form3, frmftp, frmAbout and frmCache, and each field keeps referring to that same object
    ''' unless it is reassigned.
    ''' </summary>
    Dim form3 As New Form3
    Private frmftp As New frmftp
    Private frmabout As New frmAbout
    Private frmcache As New frmCache
    ''' <summary>
    ''' These c-prefixed settings are Shared like the ones above, so a value assigned from any form
    ''' is the value every reader sees.
    ''' </summary>
    Public Shared cfolder As String
    Public Shared ccfolder As String
    Public Shared cdelete As String
    Public Shared chierarchy As String
    Public Shared coverwrite As String
#End Region

End Class
