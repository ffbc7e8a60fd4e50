''' <summary>
''' Frames the form with four 1-pixel panels and keeps a receiver form over the same bounds. Each
''' move or resize lays out the panels again and copies position and size to the receiver. Each
''' visibility change passes the handle on and shows or hides the receiver with the frame.
''' </summary>
Public Class frmPickWinRecShow
    Public theHandle As Integer
    Public theResFrm As New fcPickWinRecRecieve
    Private Sub frmFindRecShow_Resize(sender As Object, e As EventArgs) Handles Me.Resize, Me.Move
        Me.pnlLeft.Left = 0
        Me.pnlLeft.Top = 0
        Me.pnlLeft.Width = 1
        Me.pnlLeft.Height = Me.Height

        Me.pnlRight.Left = Me.Width - 1
        Me.pnlRight.Top = 0
        Me.pnlRight.Width = 1
        Me.pnlRight.Height = Me.Height

        Me.pnlTop.Left = 1
        Me.pnlTop.Top = 0
        Me.pnlTop.Width = Me.Width - 2
        Me.pnlTop.Height = 1

        Me.pnlButtom.Left = 1
        Me.pnlButtom.Top = Me.Height - 1
        Me.pnlButtom.Width = Me.Width - 2
        Me.pnlButtom.Height = 1

        ' The receiver takes the same bounds on each move or resize, then hides unless the frame
        ' is shown; VisibleChanged shows it with the frame.
        Me.theResFrm.Show()
        Me.theResFrm.Location = Me.Location
        Me.theResFrm.Width = Me.Width
        Me.theResFrm.Height = Me.Height
        If Not Me.Visible Then Me.theResFrm.Hide()

    End Sub


    Private Sub frmFindRecShow_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            ' The handle is copied only when the form becomes visible, so theHandle must be set
            ' before showing this form.
            theResFrm.theHandle = theHandle
            theResFrm.Show()
        Else
            theResFrm.Hide()
        End If

    End Sub
End Class
