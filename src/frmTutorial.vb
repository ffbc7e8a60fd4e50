''' <summary>
''' Opens one fixed web page in the default browser when any of the three link labels is clicked.
''' </summary>
Public Class frmTutorial
    Private Sub LinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked, LinkLabel2.LinkClicked, llbVideoTutorial.LinkClicked
        System.Diagnostics.Process.Start("http://wx.veldelin.com/jtlic")
    End Sub
End Class
