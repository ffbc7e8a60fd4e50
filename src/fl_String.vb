''' <summary>
''' Text helpers: the part after a mark, and the parts between two marks.
''' </summary>
Module fl_String

    ''' <summary>
    ''' The text after the last theMark; the whole text when theMark is not in it.
    ''' </summary>
    Public Function GetAfter(ByVal theStr As String, ByVal theMark As String) As String
        Dim i As Integer = InStrRev(theStr, theMark)
        If i = 0 Then Return theStr
        Return Mid(theStr, i + Len(theMark))
    End Function

    ''' <summary>
    ''' The text between the first theStart and the next theEnd after it; "" when either is
    ''' missing.
    ''' </summary>
    Public Function GetBetween(ByVal theStr As String, ByVal theStart As String, ByVal theEnd As String) As String
        Dim i As Integer = InStr(theStr, theStart)
        If i = 0 Then Return ""
        i += Len(theStart)
        Dim j As Integer = InStr(i, theStr, theEnd)
        If j = 0 Then Return ""
        Return Mid(theStr, i, j - i)
    End Function

    ''' <summary>
    ''' Every text that stands between theStart and the next theEnd, in order.
    ''' </summary>
    Public Function getBetweens(ByVal theStr As String, ByVal theStart As String, ByVal theEnd As String) As ArrayList
        Dim list As New ArrayList
        Dim u As Integer = 1
        Do
            Dim i As Integer = InStr(u, theStr, theStart)
            If i = 0 Then Exit Do
            i += Len(theStart)
            Dim j As Integer = InStr(i, theStr, theEnd)
            If j = 0 Then Exit Do
            list.Add(Mid(theStr, i, j - i))
            u = j + Len(theEnd)
        Loop
        Return list
    End Function

End Module
