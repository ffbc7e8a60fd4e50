<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbxContent = New System.Windows.Forms.TextBox()
        Me.tbxDownUrl = New System.Windows.Forms.TextBox()
        Me.llbVideoTutorial = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.wbsBBS = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'tbxContent
        '
        Me.tbxContent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbxContent.Location = New System.Drawing.Point(5, 37)
        Me.tbxContent.Multiline = True
        Me.tbxContent.Name = "tbxContent"
        Me.tbxContent.Size = New System.Drawing.Size(365, 260)
        Me.tbxContent.TabIndex = 22
        Me.tbxContent.Text = "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX"
        '
        'tbxDownUrl
        '
        Me.tbxDownUrl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbxDownUrl.Location = New System.Drawing.Point(65, 304)
        Me.tbxDownUrl.Name = "tbxDownUrl"
        Me.tbxDownUrl.Size = New System.Drawing.Size(303, 21)
        Me.tbxDownUrl.TabIndex = 20
        Me.tbxDownUrl.Text = "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX"
        '
        'llbVideoTutorial
        '
        Me.llbVideoTutorial.AutoSize = True
        Me.llbVideoTutorial.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.llbVideoTutorial.LinkColor = System.Drawing.Color.OrangeRed
        Me.llbVideoTutorial.Location = New System.Drawing.Point(139, 79)
        Me.llbVideoTutorial.Name = "llbVideoTutorial"
        Me.llbVideoTutorial.Size = New System.Drawing.Size(0, 12)
        Me.llbVideoTutorial.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(207, 329)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(161, 12)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "该项目没有即将发行的新版本"
        '
        'lblHeadline
        '
        Me.lblHeadline.AutoSize = True
        Me.lblHeadline.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHeadline.Location = New System.Drawing.Point(8, 13)
        Me.lblHeadline.Name = "lblHeadline"
        Me.lblHeadline.Size = New System.Drawing.Size(107, 12)
        Me.lblHeadline.TabIndex = 23
        Me.lblHeadline.Text = "X.X.X.X版更新日志"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(6, 308)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 12)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "下载地址:"
        '
        'wbsBBS
        '
        Me.wbsBBS.Location = New System.Drawing.Point(4, 3)
        Me.wbsBBS.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbsBBS.Name = "wbsBBS"
        Me.wbsBBS.Size = New System.Drawing.Size(436, 409)
        Me.wbsBBS.TabIndex = 26
        '
        'frmUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 416)
        Me.Controls.Add(Me.wbsBBS)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblHeadline)
        Me.Controls.Add(Me.tbxContent)
        Me.Controls.Add(Me.tbxDownUrl)
        Me.Controls.Add(Me.llbVideoTutorial)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmUpdate"
        Me.Text = "更新日志"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbxContent As System.Windows.Forms.TextBox
    Friend WithEvents tbxDownUrl As System.Windows.Forms.TextBox
    Friend WithEvents llbVideoTutorial As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents wbsBBS As System.Windows.Forms.WebBrowser
End Class
