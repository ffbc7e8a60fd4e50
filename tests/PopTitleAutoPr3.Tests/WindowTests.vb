''' <summary>
''' Jobs 5, 15 and 16: the tutorial, the interface language and the window picker.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub TheTutorialButtonShowsTheTutorialWithItsLinks()
        OnUiThread(Sub()
                       Dim theForm = Started(Nothing)
                       Click(theForm, "btnTut_Click")
                       ' The tutorial is checked through the project's default instance, the one
                       ' the button shows.
                       Dim theTutorial = PopTitleAutoPr3.My.MyProject.Forms.frmTutorial
                       Assert.True(theTutorial.Visible)
                       ' Three LinkLabels sit directly on the tutorial form.
                       Assert.Equal(3, theTutorial.Controls.OfType(Of LinkLabel).Count())
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheLanguageSwitchRunsToItsSavesBothWaysAndTheShiftsComeBack()
        Dim theFolder = NewFolder()
        Dim theText = Path.Combine(theFolder, "hand.txt")
        File.WriteAllText(theText, "")
        OnUiThread(Sub()
                       Dim theForm = Started(Nothing)
                       theForm.tbxTextHand.Text = theText
                       ' Positions before the switch, from the account window and the tutorial,
                       ' kept to check the shift and its undo.
                       Dim theLefts = {Account().Label2.Left, Account().Label8.Left, PopTitleAutoPr3.My.MyProject.Forms.frmTutorial.LinkLabel1.Left}
                       theForm.cbxUILanguage.Checked = True
                       ' The handler is called after Checked is set, so it sees the new state.
                       Click(theForm, "cbxUILanguage_Click")
                       ' The hidden string table's stand-in gives every caption as "".
                       Assert.Equal("", theForm.btnAccount.Text)
                       ' Switching on moves Label2 11 pixels left.
                       Assert.Equal(Account().Label2.Left, theLefts(0) - 11)
                       ' Each switch writes theText.txt beside the hand text; it is deleted in
                       ' between so the switch back must write it again.
                       Assert.True(File.Exists(theText & ".txt"))
                       File.Delete(theText & ".txt")
                       theForm.cbxUILanguage.Checked = False
                       Click(theForm, "cbxUILanguage_Click")
                       Assert.True(File.Exists(theText & ".txt"))
                       ' Switching back restores all three positions.
                       Assert.Equal(theLefts, {Account().Label2.Left, Account().Label8.Left, PopTitleAutoPr3.My.MyProject.Forms.frmTutorial.LinkLabel1.Left})
                   End Sub)
    End Sub

    <Fact>
    Public Sub PickingAWindowHidesTheFormUntilAWindowIsCaughtThenSetsTheDefaultTemplate()
        OnUiThread(Sub()
                       Dim theForm = Started(Nothing)
                       Click(theForm, "Button12_Click")
                       Assert.False(theForm.Visible)
                       Assert.True(theForm.tmrPickWin.Enabled)
                       Click(theForm, "tmrPickWin_Tick")
                       ' A tick before any window is caught leaves the timer running and the form
                       ' hidden.
                       Assert.True(theForm.tmrPickWin.Enabled)

                       ' The click on the frame's receiver catches the window under it.
                       Dim theReceiver As New PopTitleAutoPr3.fcPickWinRecRecieve With {.theHandle = 4242}
                       ' The receiver's mouse-down handler is called by name and copies its
                       ' theHandle into the form's catchFormHandle.
                       CallMember(theReceiver, "frmFindRecRecieve_MouseDown", theReceiver, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       Assert.Equal(4242, theForm.catchFormHandle)
                       ' The next tick finds the caught handle, stops the timer, shows the form
                       ' and sets the default Title.text template.
                       Click(theForm, "tmrPickWin_Tick")
                       Assert.False(theForm.tmrPickWin.Enabled)
                       Assert.True(theForm.Visible)
                       Assert.Equal(Application.StartupPath & "\Title.text", theForm.tbxTempleteTitleFile.Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheFramesReceiverFollowsItToAnotherWindowAndStaysShown()
        OnUiThread(Sub()
                       Dim theFrame As New PopTitleAutoPr3.frmPickWinRecShow With {.StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(100, 100, 300, 200)}
                       theFrame.Show()
                       ' A window of the same size elsewhere, then one of another size.
                       theFrame.Location = New Point(400, 150)
                       ' DoEvents lets the move events run so the receiver can follow.
                       Application.DoEvents()
                       Assert.Equal(theFrame.Location, theFrame.theResFrm.Location)
                       ' A new size as well: the receiver takes the frame's whole bounds and stays
                       ' visible.
                       theFrame.Bounds = New Rectangle(50, 60, 200, 120)
                       Application.DoEvents()
                       Assert.True(theFrame.theResFrm.Visible)
                       Assert.Equal(theFrame.Bounds, theFrame.theResFrm.Bounds)
                       theFrame.Close()
                   End Sub)
    End Sub
End Class
