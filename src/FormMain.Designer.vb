Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents WavPathTextBox As TextBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents tbxTitleFolder As TextBox
    Friend WithEvents btnText2 As Button
    Friend WithEvents tbxTempleteTitleFile As TextBox
    Friend WithEvents tbxTextHand As TextBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Label6 As Label
    Friend WithEvents btnTotalAI As Button
    Friend WithEvents rdbLangu_Do As RadioButton
    Friend WithEvents rdbLangu_Ao As RadioButton
    Friend WithEvents rdbLangu_Ta As RadioButton
    Friend WithEvents rdbLangu_Ch As RadioButton
    Friend WithEvents rdbLangu_He As RadioButton
    Friend WithEvents btnOpenProjFolder As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents cbxProjList As ComboBox
    Friend WithEvents Label19 As Label
    Friend WithEvents pgbProcessing As StepProgressBar
    Friend WithEvents btnTransAgin As Button
    Friend WithEvents tmrPickWin As Timer
    Friend WithEvents Label5 As Label
    Friend WithEvents btnTrans As Button
    Friend WithEvents BtnWav As Button
    Friend WithEvents btnTempleteTitleFile As Button
    Friend WithEvents btnPutTitiles As Button
    Friend WithEvents BindingSource1 As BindingSource
    Friend WithEvents GreetingLabel As Label
    Friend WithEvents Button12 As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents DfsfToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SfsfToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SfdsfToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SfadsfToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FsadsfaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FsafdToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SfadsfToolStripMenuItem1 As ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblHi = New System.Windows.Forms.Label()
        Me.btnAccount = New System.Windows.Forms.Button()
        Me.btnTut = New System.Windows.Forms.Button()
        Me.btnFeedback = New System.Windows.Forms.Button()
        Me.cbxUILanguage = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.BtnWav = New System.Windows.Forms.Button()
        Me.tbxWav = New System.Windows.Forms.TextBox()
        Me.btnText2 = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.tbxTextHand = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tbxTextTras = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnTempleteTitleFile = New System.Windows.Forms.Button()
        Me.tbxTempleteTitleFile = New System.Windows.Forms.TextBox()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tbxTitleFolder = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbxMode_Auto = New System.Windows.Forms.RadioButton()
        Me.cbxMode_Hand = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cbxSplit_newLine = New System.Windows.Forms.RadioButton()
        Me.cbxSplit_Space = New System.Windows.Forms.RadioButton()
        Me.cbxUseUTF8 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cbxInst_Half = New System.Windows.Forms.RadioButton()
        Me.cbxInst_Total = New System.Windows.Forms.RadioButton()
        Me.cbxInst_No = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbxMaxTitleLeng = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbxTitleExLong = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbxRate = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.rbtLeft = New System.Windows.Forms.RadioButton()
        Me.rbtCenter = New System.Windows.Forms.RadioButton()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.rdbPrSc = New System.Windows.Forms.RadioButton()
        Me.rdbEdSc = New System.Windows.Forms.RadioButton()
        Me.rdbPrSrt = New System.Windows.Forms.RadioButton()
        Me.VgSrtRadio = New System.Windows.Forms.RadioButton()
        Me.HhSrtRadio = New System.Windows.Forms.RadioButton()
        Me.FcSrtRadio = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.rdbLangu_Pu = New System.Windows.Forms.RadioButton()
        Me.rdbLangu_En = New System.Windows.Forms.RadioButton()
        Me.rdbLangu_Ao = New System.Windows.Forms.RadioButton()
        Me.rdbLangu_Ch = New System.Windows.Forms.RadioButton()
        Me.rdbLangu_Do = New System.Windows.Forms.RadioButton()
        Me.rdbLangu_He = New System.Windows.Forms.RadioButton()
        Me.rdbLangu_Ta = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btnTrans = New System.Windows.Forms.Button()
        Me.btnTransAgin = New System.Windows.Forms.Button()
        Me.btnCreateTitles = New System.Windows.Forms.Button()
        Me.btnCreateAgin = New System.Windows.Forms.Button()
        Me.btnPutTitiles = New System.Windows.Forms.Button()
        Me.btnPutAgin = New System.Windows.Forms.Button()
        Me.btnTotalAI = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnOpenProjFolder = New System.Windows.Forms.Button()
        Me.tbxProcessing = New StepTextBox()
        Me.pgbProcessing = New StepProgressBar()
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.tmrLogin = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPickWin = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHi
        '
        Me.lblHi.AutoSize = True
        Me.lblHi.Location = New System.Drawing.Point(12, 12)
        Me.lblHi.Name = "lblHi"
        Me.lblHi.Size = New System.Drawing.Size(300, 12)
        '
        'btnAccount
        '
        Me.btnAccount.Location = New System.Drawing.Point(560, 6)
        Me.btnAccount.Name = "btnAccount"
        Me.btnAccount.Size = New System.Drawing.Size(80, 23)
        Me.btnAccount.TabIndex = 0
        Me.btnAccount.Text = "Account"
        Me.btnAccount.UseVisualStyleBackColor = True
        '
        'btnTut
        '
        Me.btnTut.Location = New System.Drawing.Point(645, 6)
        Me.btnTut.Name = "btnTut"
        Me.btnTut.Size = New System.Drawing.Size(80, 23)
        Me.btnTut.TabIndex = 1
        Me.btnTut.Text = "Tutorial"
        Me.btnTut.UseVisualStyleBackColor = True
        '
        'btnFeedback
        '
        Me.btnFeedback.Location = New System.Drawing.Point(730, 6)
        Me.btnFeedback.Name = "btnFeedback"
        Me.btnFeedback.Size = New System.Drawing.Size(80, 23)
        Me.btnFeedback.TabIndex = 2
        Me.btnFeedback.Text = "Feedback"
        Me.btnFeedback.UseVisualStyleBackColor = True
        '
        'cbxUILanguage
        '
        Me.cbxUILanguage.AutoSize = True
        Me.cbxUILanguage.Location = New System.Drawing.Point(818, 9)
        Me.cbxUILanguage.Name = "cbxUILanguage"
        Me.cbxUILanguage.Size = New System.Drawing.Size(70, 16)
        Me.cbxUILanguage.TabIndex = 3
        Me.cbxUILanguage.Text = "中文"
        Me.cbxUILanguage.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BtnWav)
        Me.GroupBox3.Controls.Add(Me.tbxWav)
        Me.GroupBox3.Controls.Add(Me.btnText2)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.tbxTextHand)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.tbxTextTras)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 34)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(870, 110)
        Me.GroupBox3.Text = "Files"
        '
        'BtnWav
        '
        Me.BtnWav.Location = New System.Drawing.Point(8, 18)
        Me.BtnWav.Name = "BtnWav"
        Me.BtnWav.Size = New System.Drawing.Size(120, 23)
        Me.BtnWav.TabIndex = 4
        Me.BtnWav.Text = "Audio file"
        Me.BtnWav.UseVisualStyleBackColor = True
        '
        'tbxWav
        '
        Me.tbxWav.Location = New System.Drawing.Point(200, 19)
        Me.tbxWav.Name = "tbxWav"
        Me.tbxWav.Size = New System.Drawing.Size(660, 21)
        Me.tbxWav.TabIndex = 5
        '
        'btnText2
        '
        Me.btnText2.Location = New System.Drawing.Point(8, 47)
        Me.btnText2.Name = "btnText2"
        Me.btnText2.Size = New System.Drawing.Size(120, 23)
        Me.btnText2.TabIndex = 6
        Me.btnText2.Text = "Hand text"
        Me.btnText2.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(134, 52)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(60, 12)
        Me.Label15.Text = "Hand"
        '
        'tbxTextHand
        '
        Me.tbxTextHand.Location = New System.Drawing.Point(200, 48)
        Me.tbxTextHand.Name = "tbxTextHand"
        Me.tbxTextHand.Size = New System.Drawing.Size(660, 21)
        Me.tbxTextHand.TabIndex = 7
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(134, 81)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 12)
        Me.Label14.Text = "Auto"
        '
        'tbxTextTras
        '
        Me.tbxTextTras.Location = New System.Drawing.Point(200, 77)
        Me.tbxTextTras.Name = "tbxTextTras"
        Me.tbxTextTras.Size = New System.Drawing.Size(660, 21)
        Me.tbxTextTras.TabIndex = 8
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnTempleteTitleFile)
        Me.GroupBox4.Controls.Add(Me.tbxTempleteTitleFile)
        Me.GroupBox4.Controls.Add(Me.btnRemove)
        Me.GroupBox4.Controls.Add(Me.Button12)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.tbxTitleFolder)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 148)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(870, 80)
        Me.GroupBox4.Text = "Titles"
        '
        'btnTempleteTitleFile
        '
        Me.btnTempleteTitleFile.Location = New System.Drawing.Point(8, 18)
        Me.btnTempleteTitleFile.Name = "btnTempleteTitleFile"
        Me.btnTempleteTitleFile.Size = New System.Drawing.Size(120, 23)
        Me.btnTempleteTitleFile.TabIndex = 9
        Me.btnTempleteTitleFile.Text = "Template"
        Me.btnTempleteTitleFile.UseVisualStyleBackColor = True
        '
        'tbxTempleteTitleFile
        '
        Me.tbxTempleteTitleFile.Location = New System.Drawing.Point(134, 19)
        Me.tbxTempleteTitleFile.Name = "tbxTempleteTitleFile"
        Me.tbxTempleteTitleFile.Size = New System.Drawing.Size(560, 21)
        Me.tbxTempleteTitleFile.TabIndex = 10
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(700, 18)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 11
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(780, 18)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(80, 23)
        Me.Button12.TabIndex = 12
        Me.Button12.Text = "Pick window"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 52)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(120, 12)
        Me.Label16.Text = "Title folder"
        '
        'tbxTitleFolder
        '
        Me.tbxTitleFolder.Location = New System.Drawing.Point(134, 48)
        Me.tbxTitleFolder.Name = "tbxTitleFolder"
        Me.tbxTitleFolder.Size = New System.Drawing.Size(726, 21)
        Me.tbxTitleFolder.TabIndex = 13
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Panel2)
        Me.GroupBox2.Controls.Add(Me.cbxUseUTF8)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Panel3)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.tbxMaxTitleLeng)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.tbxTitleExLong)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.tbxRate)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.Panel5)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.Panel6)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Panel4)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 232)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(520, 262)
        Me.GroupBox2.Text = "Settings"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 12)
        Me.Label6.Text = "Mode"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cbxMode_Auto)
        Me.Panel1.Controls.Add(Me.cbxMode_Hand)
        Me.Panel1.Location = New System.Drawing.Point(100, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(410, 24)
        '
        'cbxMode_Auto
        '
        Me.cbxMode_Auto.AutoSize = True
        Me.cbxMode_Auto.Location = New System.Drawing.Point(0, 3)
        Me.cbxMode_Auto.Name = "cbxMode_Auto"
        Me.cbxMode_Auto.Size = New System.Drawing.Size(80, 16)
        Me.cbxMode_Auto.TabIndex = 14
        Me.cbxMode_Auto.Text = "Auto"
        Me.cbxMode_Auto.UseVisualStyleBackColor = True
        '
        'cbxMode_Hand
        '
        Me.cbxMode_Hand.AutoSize = True
        Me.cbxMode_Hand.Checked = True
        Me.cbxMode_Hand.Location = New System.Drawing.Point(90, 3)
        Me.cbxMode_Hand.Name = "cbxMode_Hand"
        Me.cbxMode_Hand.Size = New System.Drawing.Size(80, 16)
        Me.cbxMode_Hand.TabIndex = 15
        Me.cbxMode_Hand.Text = "Hand"
        Me.cbxMode_Hand.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 12)
        Me.Label5.Text = "Split"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cbxSplit_newLine)
        Me.Panel2.Controls.Add(Me.cbxSplit_Space)
        Me.Panel2.Location = New System.Drawing.Point(100, 42)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(300, 24)
        '
        'cbxSplit_newLine
        '
        Me.cbxSplit_newLine.AutoSize = True
        Me.cbxSplit_newLine.Checked = True
        Me.cbxSplit_newLine.Location = New System.Drawing.Point(0, 3)
        Me.cbxSplit_newLine.Name = "cbxSplit_newLine"
        Me.cbxSplit_newLine.Size = New System.Drawing.Size(80, 16)
        Me.cbxSplit_newLine.TabIndex = 16
        Me.cbxSplit_newLine.Text = "New line"
        Me.cbxSplit_newLine.UseVisualStyleBackColor = True
        '
        'cbxSplit_Space
        '
        Me.cbxSplit_Space.AutoSize = True
        Me.cbxSplit_Space.Location = New System.Drawing.Point(90, 3)
        Me.cbxSplit_Space.Name = "cbxSplit_Space"
        Me.cbxSplit_Space.Size = New System.Drawing.Size(80, 16)
        Me.cbxSplit_Space.TabIndex = 17
        Me.cbxSplit_Space.Text = "Space"
        Me.cbxSplit_Space.UseVisualStyleBackColor = True
        '
        'cbxUseUTF8
        '
        Me.cbxUseUTF8.AutoSize = True
        Me.cbxUseUTF8.Location = New System.Drawing.Point(410, 45)
        Me.cbxUseUTF8.Name = "cbxUseUTF8"
        Me.cbxUseUTF8.Size = New System.Drawing.Size(80, 16)
        Me.cbxUseUTF8.TabIndex = 18
        Me.cbxUseUTF8.Text = "UTF-8"
        Me.cbxUseUTF8.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 74)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(90, 12)
        Me.Label8.Text = "Marks"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cbxInst_Half)
        Me.Panel3.Controls.Add(Me.cbxInst_Total)
        Me.Panel3.Controls.Add(Me.cbxInst_No)
        Me.Panel3.Location = New System.Drawing.Point(100, 68)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(410, 24)
        '
        'cbxInst_Half
        '
        Me.cbxInst_Half.AutoSize = True
        Me.cbxInst_Half.Checked = True
        Me.cbxInst_Half.Location = New System.Drawing.Point(0, 3)
        Me.cbxInst_Half.Name = "cbxInst_Half"
        Me.cbxInst_Half.Size = New System.Drawing.Size(80, 16)
        Me.cbxInst_Half.TabIndex = 19
        Me.cbxInst_Half.Text = "Half"
        Me.cbxInst_Half.UseVisualStyleBackColor = True
        '
        'cbxInst_Total
        '
        Me.cbxInst_Total.AutoSize = True
        Me.cbxInst_Total.Location = New System.Drawing.Point(90, 3)
        Me.cbxInst_Total.Name = "cbxInst_Total"
        Me.cbxInst_Total.Size = New System.Drawing.Size(80, 16)
        Me.cbxInst_Total.TabIndex = 20
        Me.cbxInst_Total.Text = "Total"
        Me.cbxInst_Total.UseVisualStyleBackColor = True
        '
        'cbxInst_No
        '
        Me.cbxInst_No.AutoSize = True
        Me.cbxInst_No.Location = New System.Drawing.Point(180, 3)
        Me.cbxInst_No.Name = "cbxInst_No"
        Me.cbxInst_No.Size = New System.Drawing.Size(80, 16)
        Me.cbxInst_No.TabIndex = 21
        Me.cbxInst_No.Text = "None"
        Me.cbxInst_No.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(90, 12)
        Me.Label12.Text = "Max length"
        '
        'tbxMaxTitleLeng
        '
        Me.tbxMaxTitleLeng.Location = New System.Drawing.Point(100, 96)
        Me.tbxMaxTitleLeng.Name = "tbxMaxTitleLeng"
        Me.tbxMaxTitleLeng.Size = New System.Drawing.Size(60, 21)
        Me.tbxMaxTitleLeng.TabIndex = 22
        Me.tbxMaxTitleLeng.Text = "17"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(166, 100)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 12)
        Me.Label11.Text = "chars"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(250, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 12)
        Me.Label2.Text = "Extension"
        '
        'tbxTitleExLong
        '
        Me.tbxTitleExLong.Location = New System.Drawing.Point(340, 96)
        Me.tbxTitleExLong.Name = "tbxTitleExLong"
        Me.tbxTitleExLong.Size = New System.Drawing.Size(60, 21)
        Me.tbxTitleExLong.TabIndex = 23
        Me.tbxTitleExLong.Text = "0.2"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(406, 100)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 12)
        Me.Label9.Text = "s"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 126)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 12)
        Me.Label4.Text = "Rate"
        '
        'tbxRate
        '
        Me.tbxRate.Location = New System.Drawing.Point(100, 122)
        Me.tbxRate.Name = "tbxRate"
        Me.tbxRate.Size = New System.Drawing.Size(60, 21)
        Me.tbxRate.TabIndex = 24
        Me.tbxRate.Text = "3"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(166, 126)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.Text = "fps"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(250, 126)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(90, 12)
        Me.Label21.Text = "Alignment"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.rbtLeft)
        Me.Panel5.Controls.Add(Me.rbtCenter)
        Me.Panel5.Location = New System.Drawing.Point(340, 120)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(170, 24)
        '
        'rbtLeft
        '
        Me.rbtLeft.AutoSize = True
        Me.rbtLeft.Location = New System.Drawing.Point(0, 3)
        Me.rbtLeft.Name = "rbtLeft"
        Me.rbtLeft.Size = New System.Drawing.Size(70, 16)
        Me.rbtLeft.TabIndex = 25
        Me.rbtLeft.Text = "Left"
        Me.rbtLeft.UseVisualStyleBackColor = True
        '
        'rbtCenter
        '
        Me.rbtCenter.AutoSize = True
        Me.rbtCenter.Location = New System.Drawing.Point(75, 3)
        Me.rbtCenter.Name = "rbtCenter"
        Me.rbtCenter.Size = New System.Drawing.Size(80, 16)
        Me.rbtCenter.TabIndex = 26
        Me.rbtCenter.Text = "Center"
        Me.rbtCenter.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 154)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(90, 12)
        Me.Label17.Text = "Output"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.rdbPrSc)
        Me.Panel6.Controls.Add(Me.rdbEdSc)
        Me.Panel6.Controls.Add(Me.rdbPrSrt)
        Me.Panel6.Controls.Add(Me.VgSrtRadio)
        Me.Panel6.Controls.Add(Me.HhSrtRadio)
        Me.Panel6.Controls.Add(Me.FcSrtRadio)
        Me.Panel6.Location = New System.Drawing.Point(100, 148)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(410, 48)
        '
        'rdbPrSc
        '
        Me.rdbPrSc.AutoSize = True
        Me.rdbPrSc.Location = New System.Drawing.Point(0, 3)
        Me.rdbPrSc.Name = "rdbPrSc"
        Me.rdbPrSc.Size = New System.Drawing.Size(80, 16)
        Me.rdbPrSc.TabIndex = 27
        Me.rdbPrSc.Text = ".prSc"
        Me.rdbPrSc.UseVisualStyleBackColor = True
        '
        'rdbEdSc
        '
        Me.rdbEdSc.AutoSize = True
        Me.rdbEdSc.Location = New System.Drawing.Point(90, 3)
        Me.rdbEdSc.Name = "rdbEdSc"
        Me.rdbEdSc.Size = New System.Drawing.Size(80, 16)
        Me.rdbEdSc.TabIndex = 28
        Me.rdbEdSc.Text = ".edSc"
        Me.rdbEdSc.UseVisualStyleBackColor = True
        '
        'rdbPrSrt
        '
        Me.rdbPrSrt.AutoSize = True
        Me.rdbPrSrt.Checked = True
        Me.rdbPrSrt.Location = New System.Drawing.Point(180, 3)
        Me.rdbPrSrt.Name = "rdbPrSrt"
        Me.rdbPrSrt.Size = New System.Drawing.Size(80, 16)
        Me.rdbPrSrt.TabIndex = 29
        Me.rdbPrSrt.Text = ".srt"
        Me.rdbPrSrt.UseVisualStyleBackColor = True
        '
        'VgSrtRadio
        '
        Me.VgSrtRadio.AutoSize = True
        Me.VgSrtRadio.Location = New System.Drawing.Point(0, 26)
        Me.VgSrtRadio.Name = "VgSrtRadio"
        Me.VgSrtRadio.Size = New System.Drawing.Size(80, 16)
        Me.VgSrtRadio.TabIndex = 30
        Me.VgSrtRadio.Text = "Vg .srt"
        Me.VgSrtRadio.UseVisualStyleBackColor = True
        '
        'HhSrtRadio
        '
        Me.HhSrtRadio.AutoSize = True
        Me.HhSrtRadio.Location = New System.Drawing.Point(90, 26)
        Me.HhSrtRadio.Name = "HhSrtRadio"
        Me.HhSrtRadio.Size = New System.Drawing.Size(80, 16)
        Me.HhSrtRadio.TabIndex = 31
        Me.HhSrtRadio.Text = "Hh .srt"
        Me.HhSrtRadio.UseVisualStyleBackColor = True
        '
        'FcSrtRadio
        '
        Me.FcSrtRadio.AutoSize = True
        Me.FcSrtRadio.Location = New System.Drawing.Point(180, 26)
        Me.FcSrtRadio.Name = "FcSrtRadio"
        Me.FcSrtRadio.Size = New System.Drawing.Size(80, 16)
        Me.FcSrtRadio.TabIndex = 32
        Me.FcSrtRadio.Text = "Fc .srt"
        Me.FcSrtRadio.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 208)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 12)
        Me.Label10.Text = "Recognition"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.rdbLangu_Pu)
        Me.Panel4.Controls.Add(Me.rdbLangu_En)
        Me.Panel4.Controls.Add(Me.rdbLangu_Ao)
        Me.Panel4.Controls.Add(Me.rdbLangu_Ch)
        Me.Panel4.Controls.Add(Me.rdbLangu_Do)
        Me.Panel4.Controls.Add(Me.rdbLangu_He)
        Me.Panel4.Controls.Add(Me.rdbLangu_Ta)
        Me.Panel4.Location = New System.Drawing.Point(100, 202)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(410, 52)
        '
        'rdbLangu_Pu
        '
        Me.rdbLangu_Pu.AutoSize = True
        Me.rdbLangu_Pu.Checked = True
        Me.rdbLangu_Pu.Location = New System.Drawing.Point(0, 3)
        Me.rdbLangu_Pu.Name = "rdbLangu_Pu"
        Me.rdbLangu_Pu.Size = New System.Drawing.Size(50, 16)
        Me.rdbLangu_Pu.TabIndex = 33
        Me.rdbLangu_Pu.Text = "Pu"
        Me.rdbLangu_Pu.UseVisualStyleBackColor = True
        '
        'rdbLangu_En
        '
        Me.rdbLangu_En.AutoSize = True
        Me.rdbLangu_En.Location = New System.Drawing.Point(60, 3)
        Me.rdbLangu_En.Name = "rdbLangu_En"
        Me.rdbLangu_En.Size = New System.Drawing.Size(50, 16)
        Me.rdbLangu_En.TabIndex = 34
        Me.rdbLangu_En.Text = "En"
        Me.rdbLangu_En.UseVisualStyleBackColor = True
        '
        'rdbLangu_Ao
        '
        Me.rdbLangu_Ao.AutoSize = True
        Me.rdbLangu_Ao.Location = New System.Drawing.Point(120, 3)
        Me.rdbLangu_Ao.Name = "rdbLangu_Ao"
        Me.rdbLangu_Ao.Size = New System.Drawing.Size(50, 16)
        Me.rdbLangu_Ao.TabIndex = 35
        Me.rdbLangu_Ao.Text = "Ao"
        Me.rdbLangu_Ao.UseVisualStyleBackColor = True
        '
        'rdbLangu_Ch
        '
        Me.rdbLangu_Ch.AutoSize = True
        Me.rdbLangu_Ch.Location = New System.Drawing.Point(180, 3)
        Me.rdbLangu_Ch.Name = "rdbLangu_Ch"
        Me.rdbLangu_Ch.Size = New System.Drawing.Size(50, 16)
        Me.rdbLangu_Ch.TabIndex = 36
        Me.rdbLangu_Ch.Text = "Ch"
        Me.rdbLangu_Ch.UseVisualStyleBackColor = True
        '
        'rdbLangu_Do
        '
        Me.rdbLangu_Do.AutoSize = True
        Me.rdbLangu_Do.Location = New System.Drawing.Point(0, 27)
        Me.rdbLangu_Do.Name = "rdbLangu_Do"
        Me.rdbLangu_Do.Size = New System.Drawing.Size(50, 16)
        Me.rdbLangu_Do.TabIndex = 37
        Me.rdbLangu_Do.Text = "Do"
        Me.rdbLangu_Do.UseVisualStyleBackColor = True
        '
        'rdbLangu_He
        '
        Me.rdbLangu_He.AutoSize = True
        Me.rdbLangu_He.Location = New System.Drawing.Point(60, 27)
        Me.rdbLangu_He.Name = "rdbLangu_He"
        Me.rdbLangu_He.Size = New System.Drawing.Size(50, 16)
        Me.rdbLangu_He.TabIndex = 38
        Me.rdbLangu_He.Text = "He"
        Me.rdbLangu_He.UseVisualStyleBackColor = True
        '
        'rdbLangu_Ta
        '
        Me.rdbLangu_Ta.AutoSize = True
        Me.rdbLangu_Ta.Location = New System.Drawing.Point(120, 27)
        Me.rdbLangu_Ta.Name = "rdbLangu_Ta"
        Me.rdbLangu_Ta.Size = New System.Drawing.Size(50, 16)
        Me.rdbLangu_Ta.TabIndex = 39
        Me.rdbLangu_Ta.Text = "Ta"
        Me.rdbLangu_Ta.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnTrans)
        Me.GroupBox6.Controls.Add(Me.btnTransAgin)
        Me.GroupBox6.Controls.Add(Me.btnCreateTitles)
        Me.GroupBox6.Controls.Add(Me.btnCreateAgin)
        Me.GroupBox6.Controls.Add(Me.btnPutTitiles)
        Me.GroupBox6.Controls.Add(Me.btnPutAgin)
        Me.GroupBox6.Controls.Add(Me.btnTotalAI)
        Me.GroupBox6.Controls.Add(Me.Button1)
        Me.GroupBox6.Controls.Add(Me.btnOpenProjFolder)
        Me.GroupBox6.Location = New System.Drawing.Point(540, 232)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(342, 262)
        Me.GroupBox6.Text = "Steps"
        '
        'btnTrans
        '
        Me.btnTrans.Location = New System.Drawing.Point(10, 22)
        Me.btnTrans.Name = "btnTrans"
        Me.btnTrans.Size = New System.Drawing.Size(200, 28)
        Me.btnTrans.TabIndex = 40
        Me.btnTrans.Text = "1. Transcribe"
        Me.btnTrans.UseVisualStyleBackColor = True
        '
        'btnTransAgin
        '
        Me.btnTransAgin.Location = New System.Drawing.Point(216, 22)
        Me.btnTransAgin.Name = "btnTransAgin"
        Me.btnTransAgin.Size = New System.Drawing.Size(116, 28)
        Me.btnTransAgin.TabIndex = 41
        Me.btnTransAgin.Text = "Again"
        Me.btnTransAgin.UseVisualStyleBackColor = True
        '
        'btnCreateTitles
        '
        Me.btnCreateTitles.Location = New System.Drawing.Point(10, 58)
        Me.btnCreateTitles.Name = "btnCreateTitles"
        Me.btnCreateTitles.Size = New System.Drawing.Size(200, 28)
        Me.btnCreateTitles.TabIndex = 42
        Me.btnCreateTitles.Text = "2. Create titles"
        Me.btnCreateTitles.UseVisualStyleBackColor = True
        '
        'btnCreateAgin
        '
        Me.btnCreateAgin.Location = New System.Drawing.Point(216, 58)
        Me.btnCreateAgin.Name = "btnCreateAgin"
        Me.btnCreateAgin.Size = New System.Drawing.Size(116, 28)
        Me.btnCreateAgin.TabIndex = 43
        Me.btnCreateAgin.Text = "Again"
        Me.btnCreateAgin.UseVisualStyleBackColor = True
        '
        'btnPutTitiles
        '
        Me.btnPutTitiles.Location = New System.Drawing.Point(10, 94)
        Me.btnPutTitiles.Name = "btnPutTitiles"
        Me.btnPutTitiles.Size = New System.Drawing.Size(200, 28)
        Me.btnPutTitiles.TabIndex = 44
        Me.btnPutTitiles.Text = "3. Subtitle track"
        Me.btnPutTitiles.UseVisualStyleBackColor = True
        '
        'btnPutAgin
        '
        Me.btnPutAgin.Location = New System.Drawing.Point(216, 94)
        Me.btnPutAgin.Name = "btnPutAgin"
        Me.btnPutAgin.Size = New System.Drawing.Size(116, 28)
        Me.btnPutAgin.TabIndex = 45
        Me.btnPutAgin.Text = "Again"
        Me.btnPutAgin.UseVisualStyleBackColor = True
        '
        'btnTotalAI
        '
        Me.btnTotalAI.Location = New System.Drawing.Point(10, 136)
        Me.btnTotalAI.Name = "btnTotalAI"
        Me.btnTotalAI.Size = New System.Drawing.Size(200, 28)
        Me.btnTotalAI.TabIndex = 46
        Me.btnTotalAI.Text = "All steps"
        Me.btnTotalAI.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(216, 136)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(116, 28)
        Me.Button1.TabIndex = 47
        Me.Button1.Text = "All again"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnOpenProjFolder
        '
        Me.btnOpenProjFolder.Location = New System.Drawing.Point(10, 178)
        Me.btnOpenProjFolder.Name = "btnOpenProjFolder"
        Me.btnOpenProjFolder.Size = New System.Drawing.Size(322, 28)
        Me.btnOpenProjFolder.TabIndex = 48
        Me.btnOpenProjFolder.Text = "Open project file"
        Me.btnOpenProjFolder.UseVisualStyleBackColor = True
        '
        'tbxProcessing
        '
        Me.tbxProcessing.Location = New System.Drawing.Point(12, 500)
        Me.tbxProcessing.Name = "tbxProcessing"
        Me.tbxProcessing.Size = New System.Drawing.Size(870, 21)
        Me.tbxProcessing.TabIndex = 49
        '
        'pgbProcessing
        '
        Me.pgbProcessing.Location = New System.Drawing.Point(12, 526)
        Me.pgbProcessing.Name = "pgbProcessing"
        Me.pgbProcessing.Size = New System.Drawing.Size(870, 18)
        Me.pgbProcessing.TabIndex = 50
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Enabled = True
        Me.tmrUpdate.Interval = 1000
        '
        'tmrLogin
        '
        Me.tmrLogin.Enabled = True
        Me.tmrLogin.Interval = 1500
        '
        'tmrPickWin
        '
        Me.tmrPickWin.Interval = 100
        '
        'Timer3
        '
        Me.Timer3.Interval = 100
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(894, 556)
        Me.Controls.Add(Me.pgbProcessing)
        Me.Controls.Add(Me.tbxProcessing)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.cbxUILanguage)
        Me.Controls.Add(Me.btnFeedback)
        Me.Controls.Add(Me.btnTut)
        Me.Controls.Add(Me.btnAccount)
        Me.Controls.Add(Me.lblHi)
        Me.Name = "FormMain"
        Me.Text = "PopTitleAutoPr3"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
