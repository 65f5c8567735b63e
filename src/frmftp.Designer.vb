Partial Class frmftp
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Text2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Text3 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Text4 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Text5 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Text3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Text4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Text5 = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "FTP server:"
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(96, 8)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(176, 20)
        Me.Text1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "User name:"
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(96, 32)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(176, 20)
        Me.Text2.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Password:"
        '
        'Text3
        '
        Me.Text3.Location = New System.Drawing.Point(96, 56)
        Me.Text3.Name = "Text3"
        Me.Text3.Size = New System.Drawing.Size(176, 20)
        Me.Text3.TabIndex = 5
        Me.Text3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Remote folder:"
        '
        'Text4
        '
        Me.Text4.Location = New System.Drawing.Point(96, 80)
        Me.Text4.Name = "Text4"
        Me.Text4.Size = New System.Drawing.Size(176, 20)
        Me.Text4.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Port:"
        '
        'Text5
        '
        Me.Text5.Location = New System.Drawing.Point(96, 104)
        Me.Text5.Name = "Text5"
        Me.Text5.Size = New System.Drawing.Size(176, 20)
        Me.Text5.TabIndex = 9
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(96, 128)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(176, 16)
        Me.CheckBox1.TabIndex = 10
        Me.CheckBox1.Text = "Prompt for password"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(64, 152)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(152, 152)
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "Cancel"
        '
        'frmftp
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(280, 184)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button2, Me.Button1, Me.CheckBox1, Me.Text5, Me.Label5, Me.Text4, Me.Label4, Me.Text3, Me.Label3, Me.Text2, Me.Label2, Me.Text1, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "frmftp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FTP Settings"
        Me.ResumeLayout(False)

    End Sub

End Class
