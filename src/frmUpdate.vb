''' <summary>
''' A form whose Load handler is empty, so loading does nothing.
''' </summary>
Public Class frmUpdate
    Private Sub frmUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub
End Class
