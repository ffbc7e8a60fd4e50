''' <summary>
''' When clicked, it hands its stored handle to FormMain, calls FormMain.closeRecWin, then closes
''' itself.
''' </summary>
Public Class fcPickWinRecRecieve
    Public theHandle As Integer
    Private Sub frmFindRecRecieve_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        FormMain.catchFormHandle = theHandle
        FormMain.closeRecWin()
        Me.Close()
    End Sub
End Class
