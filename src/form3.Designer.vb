Partial Class Form3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents Check2 As System.Windows.Forms.CheckBox
    Friend WithEvents Check3 As System.Windows.Forms.CheckBox
    Friend WithEvents Check4 As System.Windows.Forms.CheckBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Text2 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents text3 As System.Windows.Forms.TextBox
    Friend WithEvents check5 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents text4 As System.Windows.Forms.TextBox
    Friend WithEvents check6 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button7 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form3))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Check4 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.check6 = New System.Windows.Forms.CheckBox()
        Me.check5 = New System.Windows.Forms.CheckBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.text3 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.text4 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button7 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Path to ucc.exe:"
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(8, 24)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(264, 20)
        Me.Text1.TabIndex = 1
        Me.Text1.Text = ""
        Me.ToolTip1.SetToolTip(Me.Text1, "Enter your path to ucc.exe here.  Usually in the System folder (ie c:\ut2004serv" & _
                "er\System)")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Location to put compressed files:"
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(8, 64)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(264, 20)
        Me.Text2.TabIndex = 3
        Me.Text2.Text = ""
        Me.ToolTip1.SetToolTip(Me.Text2, "Enter a path where you would like TORRATIA to save the files it compresses to.")
        '
        'Check1
        '
        Me.Check1.Location = New System.Drawing.Point(8, 16)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(256, 16)
        Me.Check1.TabIndex = 4
        Me.Check1.Text = "Use case-sensitive compare (recommended)"
        Me.ToolTip1.SetToolTip(Me.Check1, "If your web server doesn't preserve file case, disable this.")
        '
        'Check2
        '
        Me.Check2.Location = New System.Drawing.Point(8, 32)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(232, 16)
        Me.Check2.TabIndex = 5
        Me.Check2.Text = "Cache HTML list (faster)"
        Me.ToolTip1.SetToolTip(Me.Check2, "Enable this to make your HTTP queries faster.")
        '
        'Check3
        '
        Me.Check3.BackColor = System.Drawing.Color.Transparent
        Me.Check3.Location = New System.Drawing.Point(8, 88)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(264, 16)
        Me.Check3.TabIndex = 6
        Me.Check3.Text = "Do not compress files smaller than 4k (TO only)"
        '
        'Check4
        '
        Me.Check4.Location = New System.Drawing.Point(8, 48)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(232, 16)
        Me.Check4.TabIndex = 7
        Me.Check4.Text = "Use exception list:"
        Me.ToolTip1.SetToolTip(Me.Check4, "TORRATIA will use a list of files to filter out files that aren't needed on the redir" & _
                "ect")
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(64, 384)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(240, 8)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(32, 16)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "....."
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(240, 48)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(32, 16)
        Me.Button3.TabIndex = 10
        Me.Button3.Text = "....."
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(152, 384)
        Me.Button4.Name = "Button4"
        Me.Button4.TabIndex = 11
        Me.Button4.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.check6, Me.check5, Me.ComboBox1, Me.Check3, Me.Check2, Me.Check1, Me.Button7, Me.Check4})
        Me.GroupBox1.Location = New System.Drawing.Point(8, 200)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 176)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Misc"
        '
        'check6
        '
        Me.check6.Location = New System.Drawing.Point(8, 136)
        Me.check6.Name = "check6"
        Me.check6.Size = New System.Drawing.Size(240, 32)
        Me.check6.TabIndex = 10
        Me.check6.Text = "Ignore cache folder and decompress folder when doing recursive queries"
        Me.ToolTip1.SetToolTip(Me.check6, "If TORRATIA finds files in either of the folders during a recursive query, TORRATIA will ig" & _
                "nore them.")
        '
        'check5
        '
        Me.check5.Location = New System.Drawing.Point(8, 104)
        Me.check5.Name = "check5"
        Me.check5.Size = New System.Drawing.Size(256, 32)
        Me.check5.TabIndex = 9
        Me.check5.Text = "Copy files instead of moving them when compressing/decompressing files"
        Me.ToolTip1.SetToolTip(Me.check5, "Copying files will inherit permissions from parent folder, where as moving will " & _
                "preserve them if on same volume.")
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(24, 64)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(168, 21)
        Me.ComboBox1.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.ComboBox1, "Select what exception list you want to use.")
        '
        'text3
        '
        Me.text3.Location = New System.Drawing.Point(8, 160)
        Me.text3.Name = "text3"
        Me.text3.Size = New System.Drawing.Size(264, 20)
        Me.text3.TabIndex = 13
        Me.text3.Text = ""
        Me.ToolTip1.SetToolTip(Me.text3, "Enter the path to your cache folder (ie c:\ut2004\Cache")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 144)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Cache folder:"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(240, 144)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(32, 16)
        Me.Button5.TabIndex = 15
        Me.Button5.Text = "....."
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(184, 16)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Location to put decompressed files:"
        '
        'text4
        '
        Me.text4.Location = New System.Drawing.Point(8, 104)
        Me.text4.Name = "text4"
        Me.text4.Size = New System.Drawing.Size(264, 20)
        Me.text4.TabIndex = 17
        Me.text4.Text = ""
        Me.ToolTip1.SetToolTip(Me.text4, "Enter a path where you would like TORRATIA to save the files it decompresses to.")
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(240, 88)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(32, 16)
        Me.Button6.TabIndex = 18
        Me.Button6.Text = "....."
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(152, 48)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(40, 16)
        Me.Button7.TabIndex = 19
        Me.Button7.Text = "edit"
        '
        'Form3
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 412)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button6, Me.text4, Me.Label4, Me.Button5, Me.text3, Me.Button4, Me.Button3, Me.Button2, Me.Button1, Me.Text2, Me.Label2, Me.Text1, Me.Label1, Me.GroupBox1, Me.Label3})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TORRATIA General Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
