''' <summary>
''' Jobs 2, 3 and 4: the account window, the update check and feedback, against the service
''' stand-in.
''' </summary>
Public Class AccountTests
    Private Const theMail As String = "writer@example.com"

    <Fact>
    Public Sub SigningInShowsTheGreetingAndCreditOnBothFormsAndLogoutClearsThem()
        Dim theService = NewService()
        OnUiThread(Sub()
                       ForgetAccount()
                       ' Started turns off tmrUpdate and tmrLogin before showing the form, so only
                       ' this test's own steps call the service.
                       Dim theForm = Started(theService)
                       Click(theForm, "btnAccount_Click")
                       SignIn(theMail, "secret")
                       Assert.EndsWith(" writer", theForm.lblHi.Text)
                       Assert.Equal(theForm.lblHi.Text, Account().lblHi.Text)
                       Assert.Equal("0天", Account().lblManey.Text)
                       Assert.Equal(0.0F, theForm.theManey)

                       Click(Account(), "btnLogout_Click")
                       Assert.Equal("", theForm.lblHi.Text)
                       Assert.Equal("", Account().lblHi.Text)
                       Assert.Equal("", theForm.thePassWord)
                   End Sub)
        ' Exactly one sign-in and one logout reached the service, in that order; any other call
        ' would add a path and fail this.
        Assert.Equal({"/api/CheckUser.php", "/api/CheckOut.php"}, theService.Requests)
        theService.Stop()
    End Sub

    <Fact>
    Public Sub AnEmptyFieldGivesTheMessageAndAsksNothingAndTheServiceRefusalsAreShown()
        Dim theService = NewService()
        OnUiThread(Sub()
                       ForgetAccount()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = Started(theService)
                           ' An empty password stops the sign-in before any request, as the empty
                           ' Requests list shows.
                           SignIn(theMail, "")
                           Assert.Equal({"Please enter your account and password."}, theDialogs.Messages)
                           Assert.Empty(theService.Requests)
                           SignIn("no-account", "secret")
                           theService.SetExpired(theMail)
                           SignIn(theMail, "secret")
                           ' Skip(1) passes over the empty-field message; the two refusals follow
                           ' in order, and neither signs in.
                           Assert.Equal({"No account no-account", "The account " & theMail & " has expired"}, theDialogs.Messages.Skip(1))
                           Assert.Equal("", theForm.lblHi.Text)
                       End Using
                   End Sub)
        theService.Stop()
    End Sub

    <Fact>
    Public Sub ARememberedAccountComesBackAtTheNextStartAndTmrLoginSignsItIn()
        Dim theService = NewService()
        OnUiThread(Sub()
                       ForgetAccount()
                       Started(theService)
                       ' Remember is ticked before signing in, so the account is saved in the
                       ' settings, which outlive the form instances that the next thread makes
                       ' afresh.
                       Account().cbxRemAcc.Checked = True
                       SignIn(theMail, "secret")
                   End Sub)
        OnUiThread(Sub()
                       Dim theForm = Started(theService)
                       Assert.Equal(theMail, Account().tbxUserMail.Text)
                       Assert.Equal("secret", Account().tbxPassWord.Text)
                       ' Called by hand because Started disabled tmrLogin.
                       Click(theForm, "tmrLogin_Tick")
                       Assert.EndsWith(" writer", theForm.lblHi.Text)
                   End Sub)
        ' Cancel forgets it again.
        OnUiThread(Sub()
                       Started(theService)
                       Click(Account(), "btnCancel_Click")
                   End Sub)
        OnUiThread(Sub()
                       Started(theService)
                       Assert.Equal("", Account().tbxUserMail.Text)
                       Assert.False(Account().cbxRemAcc.Checked)
                   End Sub)
        theService.Stop()
    End Sub

    <Fact>
    Public Sub TheUpdateCheckFillsTheUpdateWindowOnlyForAnOlderVersion()
        ' The version posted is the running program's; the service's newest is that one, then a later one.
        For Each theNewest In {Application.ProductVersion.Split("+"c)(0), "99.1"}
            Dim theService = NewService(theNewest)
            OnUiThread(Sub()
                           Dim theForm = Started(theService)
                           Click(theForm, "tmrUpdate_Tick")
                           Dim theUpdate = PopTitleAutoPr3.My.MyProject.Forms.frmUpdate
                           ' frmUpdate shows only for 99.1; its headline and download box take the
                           ' second and third "#" fields of the answer.
                           Assert.Equal(theNewest = "99.1", theUpdate.Visible)
                           If theNewest = "99.1" Then
                               Assert.Equal("Version 99.1", theUpdate.lblHeadline.Text)
                               Assert.Equal(theService.Url & "/download", theUpdate.tbxDownUrl.Text)
                           End If
                       End Sub)
            ' Each loop has its own service, and each check posts once to SaveDebug whatever the
            ' answer.
            Assert.Equal(1, theService.Debugs.Count)
            theService.Stop()
        Next
    End Sub

    <Fact>
    Public Sub FeedbackStepsItsCaptionOnlyWhenSentAndTheReplyComesBackOnLoad()
        Dim theService = NewService()
        OnUiThread(Sub()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = Started(theService)
                           SignIn(theMail, "secret")
                           Click(theForm, "btnFeedback_Click")
                           Dim theFeedBack = PopTitleAutoPr3.My.MyProject.Forms.frmFeedBack
                           Assert.Equal("", theFeedBack.tbxOnly.Text)
                           Click(theFeedBack, "btnSubmit_Click")
                           Assert.Equal("发送", theFeedBack.btnSubmit.Text)
                           Assert.Equal({"发送失败，请换个邮箱再尝试吧"}, theDialogs.Messages)
                           theFeedBack.tbxOnly.Text = "More fonts, please"
                           Click(theFeedBack, "btnSubmit_Click")
                           Assert.Equal("我还有意见", theFeedBack.btnSubmit.Text)
                           ' More feedback: the box comes back empty, and the next click sends it.
                           Click(theFeedBack, "btnSubmit_Click")
                           Assert.Equal("我还有意见", theFeedBack.btnSubmit.Text)
                           Assert.Equal("", theFeedBack.tbxOnly.Text)
                           Assert.InRange(theFeedBack.tbxOnly.Left, 0, theFeedBack.ClientSize.Width - 1)
                           theFeedBack.tbxOnly.Text = "And karaoke"
                           Click(theFeedBack, "btnSubmit_Click")
                           Assert.Equal("知道啦，马上回复", theFeedBack.btnSubmit.Text)
                       End Using
                   End Sub)
        OnUiThread(Sub()
                       Started(theService)
                       SignIn(theMail, "secret")
                       PopTitleAutoPr3.My.MyProject.Forms.frmFeedBack.Show()
                       Assert.Equal("And karaoke", PopTitleAutoPr3.My.MyProject.Forms.frmFeedBack.tbxOnly.Text)
                   End Sub)
        theService.Stop()
    End Sub
End Class
