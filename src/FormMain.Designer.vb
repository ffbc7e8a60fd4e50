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
    Friend WithEvents pgbProcessing As ProgressBar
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
End Class
