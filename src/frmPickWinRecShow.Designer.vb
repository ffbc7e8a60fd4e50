<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPickWinRecShow
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlButtom = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'pnlButtom
        '
        Me.pnlButtom.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlButtom.Location = New System.Drawing.Point(93, 398)
        Me.pnlButtom.Name = "pnlButtom"
        Me.pnlButtom.Size = New System.Drawing.Size(648, 10)
        Me.pnlButtom.TabIndex = 13
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlTop.Location = New System.Drawing.Point(92, 56)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(650, 10)
        Me.pnlTop.TabIndex = 12
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlRight.Location = New System.Drawing.Point(741, 56)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(10, 352)
        Me.pnlRight.TabIndex = 11
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Highlight
        Me.pnlLeft.Location = New System.Drawing.Point(83, 56)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(10, 352)
        Me.pnlLeft.TabIndex = 10
        '
        'frmFindRecShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(0, 0)
        Me.Controls.Add(Me.pnlButtom)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlLeft)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmFindRecShow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmFindRecShow"
        Me.TransparencyKey = System.Drawing.SystemColors.Control
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlButtom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
End Class
