''' <summary>
''' FTP settings. Form1 fills the boxes; OK writes them back to Form1, Cancel leaves Form1 as it
''' was.
''' </summary>
Public Class frmftp

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Form1.ftpserv = Text1.Text
        Form1.ftpuser = Text2.Text
        Form1.ftppass = Text3.Text
        Form1.ftppath = Text4.Text
        Form1.ftpport = Text5.Text
        Form1.ftppromptpw = CheckBox1.Checked
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
