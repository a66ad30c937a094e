Partial Class Frmmain
    Inherits System.Windows.Forms.Form

#Region " Windows Form 设计器生成的代码 "

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '该调用是 Windows 窗体设计器所必需的。
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents TabRes As System.Windows.Forms.TabControl
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOption As System.Windows.Forms.MenuItem
    Friend WithEvents MenuTools As System.Windows.Forms.MenuItem
    Friend WithEvents Menuhelp As System.Windows.Forms.MenuItem
    Friend WithEvents Menuexit As System.Windows.Forms.MenuItem
    Friend WithEvents Menuseveradd As System.Windows.Forms.MenuItem
    Friend WithEvents Menuabout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents tabnewsadd As System.Windows.Forms.TabPage
    Friend WithEvents Tabsoftwareadd As System.Windows.Forms.TabPage
    Friend WithEvents Menuadminsetup As System.Windows.Forms.MenuItem
    Friend WithEvents Textuser As System.Windows.Forms.TextBox
    Friend WithEvents Textpwd As System.Windows.Forms.TextBox
    Friend WithEvents PanTop As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Textnewstitle As System.Windows.Forms.TextBox
    Friend WithEvents Textimgadd As System.Windows.Forms.TextBox
    Friend WithEvents chktj As System.Windows.Forms.CheckBox
    Friend WithEvents Textoutlink As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Textabout As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Btnline As System.Windows.Forms.Button
    Friend WithEvents Comtype As System.Windows.Forms.ComboBox
    Friend WithEvents Textcontent As System.Windows.Forms.TextBox
    Friend WithEvents Textjj As System.Windows.Forms.TextBox
    Friend WithEvents Btnsubmit As System.Windows.Forms.Button
    Friend WithEvents Textly As System.Windows.Forms.TextBox
    Friend WithEvents Textzz As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabRes = New System.Windows.Forms.TabControl
        Me.tabnewsadd = New System.Windows.Forms.TabPage
        Me.Textcontent = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Textjj = New System.Windows.Forms.TextBox
        Me.Btnsubmit = New System.Windows.Forms.Button
        Me.Textly = New System.Windows.Forms.TextBox
        Me.Textzz = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Textabout = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Textoutlink = New System.Windows.Forms.TextBox
        Me.chktj = New System.Windows.Forms.CheckBox
        Me.Textimgadd = New System.Windows.Forms.TextBox
        Me.Textnewstitle = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Comtype = New System.Windows.Forms.ComboBox
        Me.Tabsoftwareadd = New System.Windows.Forms.TabPage
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuOpen = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.Menuexit = New System.Windows.Forms.MenuItem
        Me.MenuOption = New System.Windows.Forms.MenuItem
        Me.Menuseveradd = New System.Windows.Forms.MenuItem
        Me.Menuadminsetup = New System.Windows.Forms.MenuItem
        Me.MenuTools = New System.Windows.Forms.MenuItem
        Me.Menuhelp = New System.Windows.Forms.MenuItem
        Me.Menuabout = New System.Windows.Forms.MenuItem
        Me.Textuser = New System.Windows.Forms.TextBox
        Me.Textpwd = New System.Windows.Forms.TextBox
        Me.PanTop = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Btnline = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.TabRes.SuspendLayout()
        Me.tabnewsadd.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabRes
        '
        Me.TabRes.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabRes.Controls.Add(Me.tabnewsadd)
        Me.TabRes.Controls.Add(Me.Tabsoftwareadd)
        Me.TabRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabRes.Location = New System.Drawing.Point(0, 40)
        Me.TabRes.Name = "TabRes"
        Me.TabRes.SelectedIndex = 0
        Me.TabRes.Size = New System.Drawing.Size(656, 457)
        Me.TabRes.TabIndex = 0
        '
        'tabnewsadd
        '
        Me.tabnewsadd.Controls.Add(Me.Textcontent)
        Me.tabnewsadd.Controls.Add(Me.Panel1)
        Me.tabnewsadd.Location = New System.Drawing.Point(4, 24)
        Me.tabnewsadd.Name = "tabnewsadd"
        Me.tabnewsadd.Size = New System.Drawing.Size(648, 429)
        Me.tabnewsadd.TabIndex = 0
        Me.tabnewsadd.Text = "文章添加"
        '
        'Textcontent
        '
        Me.Textcontent.BackColor = System.Drawing.SystemColors.Info
        Me.Textcontent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Textcontent.Location = New System.Drawing.Point(0, 224)
        Me.Textcontent.Multiline = True
        Me.Textcontent.Name = "Textcontent"
        Me.Textcontent.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Textcontent.Size = New System.Drawing.Size(648, 205)
        Me.Textcontent.TabIndex = 0
        Me.Textcontent.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Textjj)
        Me.Panel1.Controls.Add(Me.Btnsubmit)
        Me.Panel1.Controls.Add(Me.Textly)
        Me.Panel1.Controls.Add(Me.Textzz)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.Textabout)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Textoutlink)
        Me.Panel1.Controls.Add(Me.chktj)
        Me.Panel1.Controls.Add(Me.Textimgadd)
        Me.Panel1.Controls.Add(Me.Textnewstitle)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Comtype)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(648, 224)
        Me.Panel1.TabIndex = 0
        '
        'Textjj
        '
        Me.Textjj.BackColor = System.Drawing.SystemColors.Info
        Me.Textjj.Location = New System.Drawing.Point(112, 176)
        Me.Textjj.Multiline = True
        Me.Textjj.Name = "Textjj"
        Me.Textjj.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Textjj.Size = New System.Drawing.Size(488, 40)
        Me.Textjj.TabIndex = 11
        Me.Textjj.Text = ""
        '
        'Btnsubmit
        '
        Me.Btnsubmit.Location = New System.Drawing.Point(481, 40)
        Me.Btnsubmit.Name = "Btnsubmit"
        Me.Btnsubmit.Size = New System.Drawing.Size(104, 96)
        Me.Btnsubmit.TabIndex = 12
        Me.Btnsubmit.Text = "写完提交"
        '
        'Textly
        '
        Me.Textly.Location = New System.Drawing.Point(320, 152)
        Me.Textly.Name = "Textly"
        Me.Textly.Size = New System.Drawing.Size(136, 21)
        Me.Textly.TabIndex = 10
        Me.Textly.Text = ""
        '
        'Textzz
        '
        Me.Textzz.BackColor = System.Drawing.SystemColors.Info
        Me.Textzz.Location = New System.Drawing.Point(112, 152)
        Me.Textzz.Name = "Textzz"
        Me.Textzz.Size = New System.Drawing.Size(136, 21)
        Me.Textzz.TabIndex = 9
        Me.Textzz.Text = ""
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(264, 152)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 23)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "来源："
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Textabout
        '
        Me.Textabout.BackColor = System.Drawing.SystemColors.Info
        Me.Textabout.Location = New System.Drawing.Point(112, 128)
        Me.Textabout.Name = "Textabout"
        Me.Textabout.Size = New System.Drawing.Size(344, 21)
        Me.Textabout.TabIndex = 8
        Me.Textabout.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 176)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 23)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "文章简介："
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 152)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 23)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "作者："
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Textoutlink
        '
        Me.Textoutlink.Location = New System.Drawing.Point(112, 104)
        Me.Textoutlink.Name = "Textoutlink"
        Me.Textoutlink.Size = New System.Drawing.Size(344, 21)
        Me.Textoutlink.TabIndex = 7
        Me.Textoutlink.Text = ""
        '
        'chktj
        '
        Me.chktj.Location = New System.Drawing.Point(112, 80)
        Me.chktj.Name = "chktj"
        Me.chktj.TabIndex = 6
        Me.chktj.Text = "推荐文章"
        '
        'Textimgadd
        '
        Me.Textimgadd.Location = New System.Drawing.Point(112, 56)
        Me.Textimgadd.Name = "Textimgadd"
        Me.Textimgadd.Size = New System.Drawing.Size(344, 21)
        Me.Textimgadd.TabIndex = 5
        Me.Textimgadd.Text = ""
        '
        'Textnewstitle
        '
        Me.Textnewstitle.BackColor = System.Drawing.SystemColors.Info
        Me.Textnewstitle.Location = New System.Drawing.Point(112, 32)
        Me.Textnewstitle.Name = "Textnewstitle"
        Me.Textnewstitle.Size = New System.Drawing.Size(344, 21)
        Me.Textnewstitle.TabIndex = 4
        Me.Textnewstitle.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 128)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 23)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "相关文章："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 23)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "站外连接："
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 23)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "属性选择："
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 23)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "标题图片地址："
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 23)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "文章标题："
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 23)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "分类选择："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Comtype
        '
        Me.Comtype.BackColor = System.Drawing.SystemColors.Info
        Me.Comtype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Comtype.Location = New System.Drawing.Point(112, 8)
        Me.Comtype.Name = "Comtype"
        Me.Comtype.Size = New System.Drawing.Size(344, 20)
        Me.Comtype.TabIndex = 0
        '
        'Tabsoftwareadd
        '
        Me.Tabsoftwareadd.Location = New System.Drawing.Point(4, 24)
        Me.Tabsoftwareadd.Name = "Tabsoftwareadd"
        Me.Tabsoftwareadd.Size = New System.Drawing.Size(608, 373)
        Me.Tabsoftwareadd.TabIndex = 1
        Me.Tabsoftwareadd.Text = "软件添加"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuOption, Me.MenuTools, Me.Menuhelp})
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpen, Me.MenuItem1, Me.Menuexit})
        Me.MenuFile.Text = "文件"
        '
        'MenuOpen
        '
        Me.MenuOpen.Index = 0
        Me.MenuOpen.Text = "打开服务器..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'Menuexit
        '
        Me.Menuexit.Index = 2
        Me.Menuexit.Text = "退出"
        '
        'MenuOption
        '
        Me.MenuOption.Index = 1
        Me.MenuOption.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Menuseveradd, Me.Menuadminsetup})
        Me.MenuOption.Text = "设置"
        '
        'Menuseveradd
        '
        Me.Menuseveradd.Index = 0
        Me.Menuseveradd.Text = "服务器地址..."
        '
        'Menuadminsetup
        '
        Me.Menuadminsetup.Index = 1
        Me.Menuadminsetup.Text = "管理员设置..."
        '
        'MenuTools
        '
        Me.MenuTools.Index = 2
        Me.MenuTools.Text = "工具"
        '
        'Menuhelp
        '
        Me.Menuhelp.Index = 3
        Me.Menuhelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Menuabout})
        Me.Menuhelp.Text = "帮助"
        '
        'Menuabout
        '
        Me.Menuabout.Index = 0
        Me.Menuabout.Text = "关于"
        '
        'Textuser
        '
        Me.Textuser.Location = New System.Drawing.Point(328, 8)
        Me.Textuser.Name = "Textuser"
        Me.Textuser.Size = New System.Drawing.Size(120, 21)
        Me.Textuser.TabIndex = 0
        Me.Textuser.Text = ""
        '
        'Textpwd
        '
        Me.Textpwd.Location = New System.Drawing.Point(528, 8)
        Me.Textpwd.Name = "Textpwd"
        Me.Textpwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Textpwd.Size = New System.Drawing.Size(120, 21)
        Me.Textpwd.TabIndex = 1
        Me.Textpwd.Text = ""
        '
        'PanTop
        '
        Me.PanTop.Controls.Add(Me.Button3)
        Me.PanTop.Controls.Add(Me.Button2)
        Me.PanTop.Controls.Add(Me.Button1)
        Me.PanTop.Controls.Add(Me.Btnline)
        Me.PanTop.Controls.Add(Me.Label2)
        Me.PanTop.Controls.Add(Me.Label1)
        Me.PanTop.Controls.Add(Me.Textuser)
        Me.PanTop.Controls.Add(Me.Textpwd)
        Me.PanTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanTop.Location = New System.Drawing.Point(0, 0)
        Me.PanTop.Name = "PanTop"
        Me.PanTop.Size = New System.Drawing.Size(656, 40)
        Me.PanTop.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(448, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 24)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "管理员密码："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(232, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "管理员用户名："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Btnline
        '
        Me.Btnline.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Btnline.Location = New System.Drawing.Point(8, 8)
        Me.Btnline.Name = "Btnline"
        Me.Btnline.Size = New System.Drawing.Size(40, 23)
        Me.Btnline.TabIndex = 5
        Me.Btnline.Text = "连接"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Location = New System.Drawing.Point(56, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "连接"
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button2.Location = New System.Drawing.Point(104, 8)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 23)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "连接"
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button3.Location = New System.Drawing.Point(152, 8)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 23)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "连接"
        '
        'Frmmain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(656, 497)
        Me.Controls.Add(Me.TabRes)
        Me.Controls.Add(Me.PanTop)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "网站管理客户端V1.0 (Beta)"
        Me.TabRes.ResumeLayout(False)
        Me.tabnewsadd.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PanTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
