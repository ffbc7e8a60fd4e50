''' <summary>
''' Pauses. On the UI thread (STA) the form keeps painting while it waits; a worker thread just
''' sleeps.
''' </summary>
Module fl_Time

    ''' <summary>
    ''' Waits theTimes tenths of a second.
    ''' </summary>
    Public Sub Waiting(ByVal theTimes As Single)
        WaitingMilliSeconds(theTimes * 100)
    End Sub

    Public Sub WaitingSeconds(ByVal theSeconds As Single)
        WaitingMilliSeconds(theSeconds * 1000)
    End Sub

    Public Sub WaitingMilliSeconds(ByVal theMilliSeconds As Integer)
        If System.Threading.Thread.CurrentThread.GetApartmentState() <> System.Threading.ApartmentState.STA Then
            System.Threading.Thread.Sleep(Math.Max(theMilliSeconds, 0))
            Exit Sub
        End If
        Dim theEnd As DateTime = DateTime.Now.AddMilliseconds(theMilliSeconds)
        Do
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Loop While DateTime.Now < theEnd
    End Sub

End Module
