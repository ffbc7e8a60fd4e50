''' <summary>
''' Job 1: the program's start.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub TheMainFormHoldsTheControlsTheJobsUseAndItsTwoTimersFireOnce()
        OnUiThread(Sub()
                       ' Clears any remembered sign-in first, so the login timer has nothing to
                       ' restore and the account window is left showing at the end.
                       ForgetAccount()
                       Dim theForm = MainForm()
                       For Each theName In {"tbxWav", "tbxTextTras", "tbxTextHand", "tbxTempleteTitleFile", "tbxTitleFolder", "tbxMaxTitleLeng",
                                            "tbxTitleExLong", "tbxRate", "tbxProcessing", "pgbProcessing", "lblHi", "cbxUILanguage", "cbxUseUTF8",
                                            "BtnWav", "btnText2", "btnTempleteTitleFile", "btnRemove", "Button12", "btnTrans", "btnTransAgin",
                                            "btnCreateTitles", "btnPutTitiles", "btnPutAgin", "btnTotalAI", "Button1", "btnOpenProjFolder",
                                            "btnAccount", "btnTut", "btnFeedback", "rdbPrSc", "rdbEdSc", "rdbPrSrt", "VgSrtRadio", "HhSrtRadio",
                                            "FcSrtRadio", "rbtLeft", "rbtCenter", "rdbLangu_Ta", "Label21"}
                           ' Designer controls are looked up as properties by name, so the flags
                           ' take public and non-public instance members alike; a listed name with
                           ' no such property makes GetProperty return Nothing and the test fails
                           ' on that line.
                           Dim theControl As Control = theForm.GetType().GetProperty(theName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(theForm)
                           Assert.True(theControl.Parent IsNot Nothing, theName & " is not placed")
                       Next
                       ' Each radio group is exclusive on its own.
                       Assert.Same(theForm.cbxMode_Auto.Parent, theForm.cbxMode_Hand.Parent)
                       ' The mode buttons share one container and the split buttons another, so
                       ' choosing a mode cannot clear a split choice; the output-format buttons
                       ' likewise share rdbPrSc's container.
                       Assert.NotSame(theForm.cbxMode_Hand.Parent, theForm.cbxSplit_newLine.Parent)
                       Assert.Same(theForm.rdbPrSc.Parent, theForm.FcSrtRadio.Parent)
                       ' The defaults before any input are hand mode, the Half and Pu options, and
                       ' a maximum title length of 17.
                       Assert.True(theForm.cbxMode_Hand.Checked And theForm.cbxInst_Half.Checked And theForm.rdbLangu_Pu.Checked)
                       Assert.Equal("17", theForm.tbxMaxTitleLeng.Text)

                       ' Both timers are enabled before the form is shown; their ticks are called
                       ' by name rather than waited for.
                       Assert.True(theForm.tmrUpdate.Enabled And theForm.tmrLogin.Enabled)
                       theForm.Show()
                       ' Each tick stops its own timer, so each fires once.
                       Click(theForm, "tmrUpdate_Tick")
                       Click(theForm, "tmrLogin_Tick")
                       Assert.False(theForm.tmrUpdate.Enabled Or theForm.tmrLogin.Enabled)
                       ' tmrLogin opened the account window; nothing is remembered, so it stays open.
                       Assert.True(Account().Visible)
                   End Sub)
    End Sub
End Class
