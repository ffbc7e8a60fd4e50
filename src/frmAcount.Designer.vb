<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAcount
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAcount))
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbxPassWord = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbxUserMail = New System.Windows.Forms.TextBox()
        Me.btnLogout = New System.Windows.Forms.Button()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.lblHi = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblManeyRefer = New System.Windows.Forms.Label()
        Me.lblManey = New System.Windows.Forms.Label()
        Me.cbxRemAcc = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cbxAutoLogin = New System.Windows.Forms.CheckBox()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(124, 110)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 108
        Me.Label8.Text = "密码"
        '
        'tbxPassWord
        '
        Me.tbxPassWord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbxPassWord.Location = New System.Drawing.Point(156, 106)
        Me.tbxPassWord.Name = "tbxPassWord"
        Me.tbxPassWord.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbxPassWord.Size = New System.Drawing.Size(90, 21)
        Me.tbxPassWord.TabIndex = 107
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(83, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 12)
        Me.Label2.TabIndex = 106
        Me.Label2.Text = "邮箱/账号"
        '
        'tbxUserMail
        '
        Me.tbxUserMail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbxUserMail.Location = New System.Drawing.Point(156, 81)
        Me.tbxUserMail.Name = "tbxUserMail"
        Me.tbxUserMail.Size = New System.Drawing.Size(90, 21)
        Me.tbxUserMail.TabIndex = 105
        '
        'btnLogout
        '
        Me.btnLogout.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnLogout.Location = New System.Drawing.Point(177, 140)
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.Size = New System.Drawing.Size(49, 21)
        Me.btnLogout.TabIndex = 102
        Me.btnLogout.Text = "退 出"
        Me.btnLogout.UseVisualStyleBackColor = True
        '
        'btnLogin
        '
        Me.btnLogin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnLogin.Location = New System.Drawing.Point(126, 140)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(49, 21)
        Me.btnLogin.TabIndex = 101
        Me.btnLogin.Text = "登 录"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 12)
        Me.Label1.TabIndex = 109
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.LinkColor = System.Drawing.Color.OrangeRed
        Me.LinkLabel2.Location = New System.Drawing.Point(7, 7)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(185, 12)
        Me.LinkLabel2.TabIndex = 110
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "**注册前请先查看用户使用协议 **"
        '
        'lblHi
        '
        Me.lblHi.AutoSize = True
        Me.lblHi.Location = New System.Drawing.Point(254, 24)
        Me.lblHi.Name = "lblHi"
        Me.lblHi.Size = New System.Drawing.Size(0, 12)
        Me.lblHi.TabIndex = 113
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(99, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 114
        Me.Label3.Text = "剩余时长"
        '
        'lblManeyRefer
        '
        Me.lblManeyRefer.AutoSize = True
        Me.lblManeyRefer.Location = New System.Drawing.Point(162, 23)
        Me.lblManeyRefer.Name = "lblManeyRefer"
        Me.lblManeyRefer.Size = New System.Drawing.Size(47, 12)
        Me.lblManeyRefer.TabIndex = 118
        Me.lblManeyRefer.Text = "Label1"
        Me.lblManeyRefer.Visible = False
        '
        'lblManey
        '
        Me.lblManey.AutoSize = True
        Me.lblManey.Location = New System.Drawing.Point(162, 57)
        Me.lblManey.Name = "lblManey"
        Me.lblManey.Size = New System.Drawing.Size(47, 12)
        Me.lblManey.TabIndex = 119
        Me.lblManey.Text = "Label1"
        '
        'cbxRemAcc
        '
        Me.cbxRemAcc.AutoSize = True
        Me.cbxRemAcc.Checked = True
        Me.cbxRemAcc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxRemAcc.Location = New System.Drawing.Point(255, 83)
        Me.cbxRemAcc.Name = "cbxRemAcc"
        Me.cbxRemAcc.Size = New System.Drawing.Size(72, 16)
        Me.cbxRemAcc.TabIndex = 121
        Me.cbxRemAcc.Text = "记住账号"
        Me.cbxRemAcc.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCancel.Location = New System.Drawing.Point(228, 140)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(49, 21)
        Me.btnCancel.TabIndex = 122
        Me.btnCancel.Text = "取 消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cbxAutoLogin
        '
        Me.cbxAutoLogin.AutoSize = True
        Me.cbxAutoLogin.Checked = True
        Me.cbxAutoLogin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxAutoLogin.Location = New System.Drawing.Point(255, 108)
        Me.cbxAutoLogin.Name = "cbxAutoLogin"
        Me.cbxAutoLogin.Size = New System.Drawing.Size(72, 16)
        Me.cbxAutoLogin.TabIndex = 124
        Me.cbxAutoLogin.Text = "自动登录"
        Me.cbxAutoLogin.UseVisualStyleBackColor = True
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.LinkColor = System.Drawing.Color.OrangeRed
        Me.LinkLabel4.Location = New System.Drawing.Point(91, 9)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(0, 12)
        Me.LinkLabel4.TabIndex = 125
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.LinkColor = System.Drawing.Color.OrangeRed
        Me.LinkLabel1.Location = New System.Drawing.Point(7, 23)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(131, 12)
        Me.LinkLabel1.TabIndex = 126
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "**忘记密码请点击这里 **"
        '
        'frmAcount
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 172)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.LinkLabel4)
        Me.Controls.Add(Me.cbxAutoLogin)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cbxRemAcc)
        Me.Controls.Add(Me.lblManey)
        Me.Controls.Add(Me.lblManeyRefer)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblHi)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbxPassWord)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbxUserMail)
        Me.Controls.Add(Me.btnLogout)
        Me.Controls.Add(Me.btnLogin)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAcount"
        Me.Text = "账号管理"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbxPassWord As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbxUserMail As System.Windows.Forms.TextBox
    Friend WithEvents btnLogout As System.Windows.Forms.Button
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblHi As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblManeyRefer As System.Windows.Forms.Label
    Friend WithEvents lblManey As System.Windows.Forms.Label
    Friend WithEvents cbxRemAcc As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cbxAutoLogin As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
End Class
