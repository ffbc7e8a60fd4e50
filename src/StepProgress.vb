''' <summary>
''' The progress bar and the progress text that the steps' worker threads set while the form's
''' thread paints: a value or text set on another thread is handed to the form's thread, so a
''' control is never changed while it paints. The form's thread sets them at once.
''' </summary>
Public Class StepProgressBar
    Inherits ProgressBar

    Public Shadows Property Value As Integer
        Get
            Return MyBase.Value
        End Get
        Set(ByVal theValue As Integer)
            If InvokeRequired Then BeginInvoke(New Action(Of Integer)(AddressOf SetValue), theValue) Else SetValue(theValue)
        End Set
    End Property

    Private Sub SetValue(ByVal theValue As Integer)
        MyBase.Value = theValue
    End Sub
End Class

Public Class StepTextBox
    Inherits TextBox

    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal theText As String)
            If InvokeRequired Then BeginInvoke(New Action(Of String)(AddressOf SetText), theText) Else SetText(theText)
        End Set
    End Property

    Private Sub SetText(ByVal theText As String)
        MyBase.Text = theText
    End Sub
End Class
