Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents FsasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnTut As System.Windows.Forms.Button
    Friend WithEvents btnAccount As System.Windows.Forms.Button
    Friend WithEvents tbxTextTras As System.Windows.Forms.TextBox
    Friend WithEvents btnPutAgin As System.Windows.Forms.Button
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents tbxProcessing As StepTextBox
    Friend WithEvents tbxTitleExLong As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tbxMaxTitleLeng As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbxMode_Hand As System.Windows.Forms.RadioButton
    Friend WithEvents cbxMode_Auto As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cbxSplit_Space As System.Windows.Forms.RadioButton
    Friend WithEvents cbxSplit_newLine As System.Windows.Forms.RadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cbxInst_No As System.Windows.Forms.RadioButton
    Friend WithEvents cbxInst_Total As System.Windows.Forms.RadioButton
    Friend WithEvents cbxInst_Half As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnCreateTitles As System.Windows.Forms.Button
    Friend WithEvents btnCreateAgin As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents UseUtf8CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbxRate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents tmrLogin As System.Windows.Forms.Timer
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents EdScRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PrScRadio As System.Windows.Forms.RadioButton
    Friend WithEvents HhSrtRadio As System.Windows.Forms.RadioButton
End Class
