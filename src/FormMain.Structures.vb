' Declares a private delegate that takes and returns an Integer, and two private value types that
' FormMain uses to hold time, size, flag and text fields.
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Private Delegate Function DelegatePiceToTextState(a As Integer) As Integer

    ''' <summary>
    ''' As a Structure, each copy is independent, so a changed field must be written back to its
    ''' array slot or variable.
    ''' </summary>
    Private Structure struAudioDale
        Public theTime As Double
        Public LeftTime As Double
        Public RightTime As Double
        Public theTimeReal As Double
        Public Height As Integer
        Public Width As Integer
        Public SplitPoint As Boolean
        Public SplitPointReal As Boolean
        Public RemoveMe As Boolean
        Public theMaxLong As Single
        Public theMinLong As Single
        Public thePiceLong As Single
        Public thePiceLongTooShort As Boolean
        Public thePiceLongReal As Single
        Public SplitAmount As Integer
    End Structure

    ''' <summary>
    ''' Unlike the other record's Double times, a word's start and end times are Single.
    ''' </summary>
    Private Structure struWord
        Public StartTime As Single
        Public Word As String
        Public EndTime As Single
    End Structure
End Class
