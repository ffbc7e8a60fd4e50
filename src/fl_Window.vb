''' <summary>
''' The structures the image search fills.
''' </summary>
Module myLib_Data_Structure
    Public Structure CorrectPoint
        Public x As Integer
        Public y As Integer
        Public CRate As Single
    End Structure

    Public Structure truXYZInt
        Public x As Integer
        Public y As Integer
        Public z As Integer
    End Structure
End Module

Module fl_Mouse
    ''' <summary>
    ''' The mouse position on screen.
    ''' </summary>
    Public Function GetPos() As Point
        Return Cursor.Position
    End Function
End Module

''' <summary>
''' Window moves and reads through user32 (Windows only). theSpeed scales the pause that lets the
''' window settle, in tenths of a second.
''' </summary>
Module WindowHelper
    Private Const SW_RESTORE As Integer = 9
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOZORDER As Integer = &H4

    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Boolean
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Boolean
    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef lpRect As RECT) As Boolean

    Public Sub SendMessage_Restore(ByVal theHandle As Integer, ByVal theSpeed As Single)
        ShowWindow(New IntPtr(theHandle), SW_RESTORE)
        Waiting(theSpeed * 3)
    End Sub

    Public Sub SetWinPos(ByVal theHandle As String, ByVal theX As Integer, ByVal theY As Integer, ByVal theSpeed As Single)
        SetWindowPos(New IntPtr(CInt(theHandle)), IntPtr.Zero, theX, theY, 0, 0, SWP_NOSIZE Or SWP_NOZORDER)
        Waiting(theSpeed * 3)
    End Sub

    Public Sub SetWinSize(ByVal theHandle As String, ByVal theWidth As Integer, ByVal theHeight As Integer, ByVal theSpeed As Single)
        SetWindowPos(New IntPtr(CInt(theHandle)), IntPtr.Zero, 0, 0, theWidth, theHeight, SWP_NOMOVE Or SWP_NOZORDER)
        Waiting(theSpeed * 3)
    End Sub

    Public Sub SetWindowForeground(ByVal theHandle As String, ByVal theSpeed As Single)
        SetForegroundWindow(New IntPtr(CInt(theHandle)))
        Waiting(theSpeed * 3)
    End Sub

    Public Function GetWinRec(ByVal theHandle As Integer) As Rectangle
        Dim r As RECT
        GetWindowRect(New IntPtr(theHandle), r)
        Return Rectangle.FromLTRB(r.Left, r.Top, r.Right, r.Bottom)
    End Function
End Module

Module fl_Keyboard
    ''' <summary>
    ''' Presses theKey with up to two modifier keys held, as SendKeys writes them ("^", "%",
    ''' "+"); with theWait it returns only once the keys are handled, then pauses theSpeed tenths
    ''' of a second.
    ''' </summary>
    Public Sub SendKey(ByVal theModifier1 As String, ByVal theModifier2 As String, ByVal theKey As String, ByVal theWait As Boolean, ByVal theSpeed As Single)
        Dim keys As String = theModifier1 & theModifier2 & theKey
        If theWait Then
            SendKeys.SendWait(keys)
        Else
            SendKeys.Send(keys)
        End If
        Waiting(theSpeed)
    End Sub
End Module
