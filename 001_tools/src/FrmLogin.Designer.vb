<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLogin
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnEnter As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents Comadds As System.Windows.Forms.ComboBox
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Comadds = New System.Windows.Forms.ComboBox
        Me.BtnEnter = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "请在下面地址栏填写需要登录服务器的地址："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Comadds
        '
        Me.Comadds.Location = New System.Drawing.Point(8, 48)
        Me.Comadds.Name = "Comadds"
        Me.Comadds.Size = New System.Drawing.Size(400, 20)
        Me.Comadds.TabIndex = 1
        '
        'BtnEnter
        '
        Me.BtnEnter.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnEnter.Location = New System.Drawing.Point(83, 96)
        Me.BtnEnter.Name = "BtnEnter"
        Me.BtnEnter.TabIndex = 2
        Me.BtnEnter.Text = "确定(&E)"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(259, 96)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "取消(&C)"
        '
        'FrmLogin
        '
        Me.AcceptButton = Me.BtnEnter
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(416, 143)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnEnter)
        Me.Controls.Add(Me.Comadds)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "登录服务器"
        Me.ResumeLayout(False)

    End Sub

End Class
