''' <summary>
''' Job 10: btnTrans cuts the recording at its pauses, sends the pieces to the service and writes
''' the timed words and the combined text; behind sign-in and credit.
''' </summary>
Public Class TranscribeTests
    Private Const theMail As String = "reader@example.com"

    ''' <summary>Waits, keeping the form alive, until the transcription step has ended.</summary>
    Private Shared Sub WaitForText(ByVal theForm As PopTitleAutoPr3.FormMain)
        ' Waits up to 180 s, calling DoEvents so work sent back to the form can run and sleeping
        ' 50 ms so the loop does not spin; on timeout it simply returns and the caller's
        ' assertions fail.
        Dim theEnd As DateTime = DateTime.Now.AddSeconds(180)
        While CInt(FieldOf(theForm, "theTd_PiceToText_State")) = 1 AndAlso DateTime.Now < theEnd
            Application.DoEvents()
            System.Threading.Thread.Sleep(50)
        End While
    End Sub

    Private Shared Function WordStarts(ByVal theFile As String) As List(Of Single)
        Dim theLines = File.ReadAllLines(theFile)
        ' Every third line from 0 is a start time; integer division drops a trailing partial
        ' triple.
        Return Enumerable.Range(0, theLines.Length \ 3).Select(Function(i) CSng(theLines(i * 3))).ToList()
    End Function

    ''' <summary>
    ''' Signed in with 5 credit, chooses a made recording of theSeconds (silent where thePause is 1),
    ''' transcribes it, and hands the form, the recording and the service to theChecks.
    ''' </summary>
    Private Shared Sub Transcribed(ByVal theSeconds As Integer, ByVal thePause As String, ByVal theChecks As Action(Of PopTitleAutoPr3.FormMain, String, ServiceStandIn.ServiceStandIn))
        Dim theService = NewService()
        OnUiThread(Sub()
                       ForgetAccount()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = Started(theService)
                           ' The account gets its credit before signing in.
                           theService.SetCredit(theMail, 5)
                           SignIn(theMail, "secret")
                           ' theSeconds and thePause shape the made recording, and the chosen
                           ' file's path comes back as theWav.
                           Dim theWav = LoadRecording(theForm, theDialogs, NewFolder(), theSeconds, thePause)

                           Click(theForm, "btnTrans_Click")
                           WaitForText(theForm)

                           ' No message box at all: no sign-in, credit or split complaint.
                           Assert.Empty(theDialogs.Messages)
                           ' The busy check is free again.
                           Assert.Equal(2, CInt(FieldOf(theForm, "theTd_SplitAudioToPice_State")))
                           ' Both the split and the transcription end in state 2, finished.
                           Assert.Equal(2, CInt(FieldOf(theForm, "theTd_PiceToText_State")))
                           Assert.StartsWith("w1w2w3", File.ReadAllText(theForm.tbxTextTras.Text))
                           theChecks(theForm, theWav, theService)
                       End Using
                   End Sub)
        theService.Stop()
    End Sub

    <Fact>
    Public Sub SignedInWithCreditTheRecordingBecomesTimedWordsAndTheCombinedText()
        ' gte(mod(t,10),8) is 1 from second 8 to 10 of every ten, so the 100 s recording falls
        ' silent at 8, 18, 28, 38 s and so on.
        Transcribed(100, "gte(mod(t,10),8)",
                    Sub(theForm, theWav, theService)
                        ' Three pieces; the first ends in the pause at 38 s.
                        Assert.Equal(3, Directory.GetFiles(Path.GetDirectoryName(theWav), "talk.wav_Time*_LINK.procestext").Length)
                        ' _Time1_LINK.txt holds the second piece's start in seconds; the cut lies
                        ' in the 38–40 s pause, with 0.5 s slack either side.
                        Dim theSecondStart As Single = CSng(File.ReadAllText(theWav & "_Time1_LINK.txt"))
                        Assert.InRange(theSecondStart, 37.5F, 40.5F)
                        Dim theFirst = WordStarts(theWav & "_Time0_LINK.procestext")
                        Dim theSecond = WordStarts(theWav & "_Time1_LINK.procestext")
                        Assert.Equal(0, theFirst(0))
                        ' Word times are offsets into the whole recording: the second piece's
                        ' first word starts at that piece's start, to 2 decimals, and not before
                        ' the first piece's last word.
                        Assert.Equal(theSecondStart, theSecond(0), 2)
                        Assert.True(theSecond(0) >= theFirst.Last())
                        ' Each accepted piece was charged.
                        Assert.Equal(5 - 3 * 0.225F, theService.GetCredit(theMail), 3)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ARecordingWithNoPauseInTheFirstProbeIsStillCutAndSent()
        ' Sound throughout the first probe, 36.7 s to 55 s.
        Transcribed(100, "between(t,20,21)+between(t,70,72)",
                    Sub(theForm, theWav, theService)
                        ' The pattern is 1 only from 20 to 21 s and from 70 to 72 s; the run still
                        ' finishes, writes the _ISFINISHED marker and sends at least two pieces.
                        Assert.True(File.Exists(theWav & "_ISFINISHED.txt"))
                        Assert.True(Directory.GetFiles(Path.GetDirectoryName(theWav), "talk.wav_Time*_LINK.procestext").Length >= 2)
                    End Sub)
    End Sub

    <Fact>
    Public Sub WithoutSignInOrWithoutCreditNothingIsCut()
        Dim theService = NewService()
        Dim theFolder = NewFolder()
        OnUiThread(Sub()
                       ForgetAccount()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = Started(theService)
                           ' 5 s with a pause expression of 0, never silent.
                           LoadRecording(theForm, theDialogs, theFolder, 5, "0")
                           ' The first click is not signed in, so the form only asks for sign-in.
                           Click(theForm, "btnTrans_Click")
                           SignIn(theMail, "secret")
                           ' Signed in, but this account holds no credit, so the second click
                           ' stops at the credit check.
                           Click(theForm, "btnTrans_Click")
                           Assert.Equal(2, theDialogs.Messages.Count)
                           Assert.StartsWith("Click btnTrans", theDialogs.Messages(0))
                           Assert.StartsWith("Your co-money in your account now is 0 ", theDialogs.Messages(1))
                       End Using
                   End Sub)
        ' Checked after the UI work: neither click wrote any file named after talk.wav.
        Assert.Empty(Directory.GetFiles(theFolder, "talk.wav_*"))
        theService.Stop()
    End Sub

    <Fact>
    Public Sub AFailedSplitIsToldAndLeavesTheStepFreeForTheNextTry()
        Dim theService = NewService()
        Dim theFolder = NewFolder()
        OnUiThread(Sub()
                       ForgetAccount()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = Started(theService)
                           theService.SetCredit(theMail, 5)
                           SignIn(theMail, "secret")
                           ' Not a recording the encoder can read.
                           theDialogs.FileToOpen = Path.Combine(theFolder, "talk.wav")
                           ' Plain text under a .wav name, so the split fails.
                           File.WriteAllText(theDialogs.FileToOpen, "no sound here")
                           Click(theForm, "btnWav_Click")
                           ' The split's message box is on the split's thread, which the form's thread joins.
                           Dim theSplitMessages As New List(Of String)
                           ' A thread-pool timer polls every 200 ms because the form's thread is
                           ' blocked in the join; each box is read and closed on its own thread
                           ' through Invoke, which lets the split thread end and the click return.
                           Dim theWatcher As New System.Threading.Timer(Sub()
                                                                            For Each theBox In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                                                                theBox.Invoke(Sub()
                                                                                                  theSplitMessages.Add(DialogCatcher.MessageText(theBox))
                                                                                                  theBox.Close()
                                                                                              End Sub)
                                                                            Next
                                                                        End Sub, Nothing, 200, 200)
                           ' Each try adds one split message and leaves both states at 0, so the
                           ' second click is not refused as busy.
                           For theTry As Integer = 1 To 2
                               Click(theForm, "btnTrans_Click")
                               Assert.Equal(theTry, theSplitMessages.Count)
                               Assert.StartsWith("Audio split failed: ", theSplitMessages.Last())
                               Assert.Equal(0, CInt(FieldOf(theForm, "theTd_SplitAudioToPice_State")))
                               Assert.Equal(0, CInt(FieldOf(theForm, "theTd_PiceToText_State")))
                           Next
                           theWatcher.Dispose()
                           ' The form's own thread showed no box; every message came from the
                           ' split thread.
                           Assert.Empty(theDialogs.Messages)
                       End Using
                   End Sub)
        ' A failed split leaves no finished marker.
        Assert.False(File.Exists(Path.Combine(theFolder, "talk.wav_ISFINISHED.txt")))
        theService.Stop()
    End Sub

    <Fact>
    Public Sub WhenTheServiceRefusesAPieceTheNoCreditMessageEndsTheRun()
        Dim theService = NewService()
        Dim theFolder = NewFolder()
        OnUiThread(Sub()
                       ForgetAccount()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = Started(theService)
                           ' Enough for the first piece only: its charge takes the credit below 1.
                           theService.SetCredit(theMail, 1)
                           SignIn(theMail, "secret")
                           ' 70 s with the ten-second pause pattern, so there is more than one
                           ' piece to send.
                           Dim theWav = LoadRecording(theForm, theDialogs, theFolder, 70, "gte(mod(t,10),8)")
                           ' A leftover piece file, which the again handler must clear before
                           ' cutting.
                           File.WriteAllText(theWav & "_Time7_LINK.procestext", "left from an earlier run")

                           Click(theForm, "btnTransAgin_Click")
                           WaitForText(theForm)

                           ' The leftover _Time7 is gone and piece 0 was written, but piece 1 was
                           ' not: piece 0's charge left 1 − 0.225 = 0.775, under 1.
                           Assert.False(File.Exists(theWav & "_Time7_LINK.procestext"))
                           Assert.True(File.Exists(theWav & "_Time0_LINK.procestext"))
                           Assert.False(File.Exists(theWav & "_Time1_LINK.procestext"))
                           ' Exactly one message, the no-credit one, which ends the run.
                           Assert.Equal({"You have no more point to convert, please buy more point to continue！"}, theDialogs.Messages)
                           ' The form's credit field shows the same 0.775 left after the one
                           ' charge.
                           Assert.Equal(0.775F, theForm.theManey, 3)
                       End Using
                   End Sub)
        theService.Stop()
    End Sub
End Class

''' <summary>
''' Job 13: all steps in turn, from the recording to the subtitle file.
''' </summary>
Public Class AllStepsTests
    <Fact>
    Public Sub AllStepsTurnTheRecordingIntoASubtitleFile()
        Dim theService = NewService()
        Dim theFolder = NewFolder()
        OnUiThread(Sub()
                       ForgetAccount()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = Started(theService)
                           theService.SetCredit("all@example.com", 5)
                           SignIn("all@example.com", "secret")
                           ' 30 s with a pause near the end of every 10 s.
                           Dim theWav = LoadRecording(theForm, theDialogs, theFolder, 30, "gte(mod(t,10),8)")
                           ' The open dialog answers with the shipped template, so the template
                           ' button sets that path.
                           theDialogs.FileToOpen = Application.StartupPath & "\Templetes\PopCaption.prSc"
                           Click(theForm, "btnTempleteTitleFile_Click")
                           ' PerformClick raises the radio's Click event, as a user's click would,
                           ' instead of only setting Checked.
                           theForm.rdbPrSrt.PerformClick()

                           ' One click runs every step in turn; the file is read right after it,
                           ' so the whole chain has ended by the time the click returns.
                           Click(theForm, "btnTotalAI_Click")

                           Assert.Empty(theDialogs.Messages)
                           Dim theSrt As String = File.ReadAllText(theWav & ".Subtitles From Titles(Srt).srt")
                           ' The first block starts at 0 and ends before 10 s.
                           Assert.StartsWith("1" & Environment.NewLine & "00:00:00,000 --> 00:00:0", theSrt)
                           Assert.Contains("w1w2w3", theSrt)
                       End Using
                   End Sub)
        theService.Stop()
    End Sub
End Class
