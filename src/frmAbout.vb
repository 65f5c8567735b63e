''' <summary>
''' Shows an about box whose label joins the program name, Form1's version string and a subtitle on
''' two lines; its button closes it.
''' </summary>
Public Class frmAbout

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "TORRATIA " & Form1.Versionstr & vbCrLf & "Redirect Server Checker"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
