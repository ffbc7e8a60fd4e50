''' <summary>
''' Jobs 11 and 12: the title files with their times, and the subtitle track built from them.
''' </summary>
Public Class TitleTests
    ''' <summary>
    ''' Reads a .tdTitle file's first two lines, the start and end seconds, as Single; later lines
    ''' are ignored, and a non-numeric line makes CSng throw.
    ''' </summary>
    Private Shared Function Times(ByVal theFile As String) As Single()
        Return File.ReadAllLines(theFile).Take(2).Select(Function(l) CSng(l)).ToArray()
    End Function

    ''' <summary>
    ''' Writes a finished title by hand: theIndex.text holds theText between the two title markers,
    ''' followed by an [Events] part with a Dialogue line, and theIndex.tdTitle holds the start and
    ''' end as given, so the track tests need no title-making step.
    ''' </summary>
    Private Shared Sub WriteTitle(ByVal theFolder As String, ByVal theIndex As Integer, ByVal theText As String, ByVal theStart As String, ByVal theEnd As String)
        File.WriteAllText(Path.Combine(theFolder, theIndex & ".text"), "<字幕条目>" & theText & "</字幕条目>[Events]" & theText & "Dialogue: 6,0000:00:00.01,")
        File.WriteAllLines(Path.Combine(theFolder, theIndex & ".tdTitle"), {theStart, theEnd})
    End Sub

    <Fact>
    Public Sub ManualTitlesFromAHandTextGetTitleFilesAndTimesByTheirLength()
        Dim theFolder = NewFolder()
        Dim theText = Path.Combine(theFolder, "hand.txt")
        ' Three pieces split at the same mark, of 6, 5 and 1 characters.
        File.WriteAllText(theText, "今天天气很好、我们去公园、好")
        OnUiThread(Sub()
                       Dim theForm = Started(Nothing)
                       theForm.tbxTextHand.Text = theText
                       theForm.tbxTempleteTitleFile.Text = Application.StartupPath & "\Title.text"
                       theForm.tbxTitleFolder.Text = Path.Combine(theFolder, "titles")
                       Directory.CreateDirectory(theForm.tbxTitleFolder.Text)
                       ' Hand mode is the default, so the click splits the hand text at its marks
                       ' and writes one .text and one .tdTitle per piece, numbered from 0.
                       Click(theForm, "btnCreateTitles_Click")
                       Dim theTitles = theForm.tbxTitleFolder.Text
                       Assert.Equal({"今天天气很好", "我们去公园", "好"}, Enumerable.Range(0, 3).Select(Function(i) PopTitleAutoPr3.fl_String.GetBetween(File.ReadAllText(Path.Combine(theTitles, i & ".text")), "<字幕条目>", "</字幕条目>")))
                       ' Each title lasts its length / 3.666 s, with 0.1 s before it.
                       Dim theFirst = Times(Path.Combine(theTitles, "0.tdTitle"))
                       ' Traced: the first title runs from 0.1 to 0.1 + 6 / 3.666 ≈ 1.737; the
                       ' second starts 0.1 later at ≈ 1.837 and ends at 0.2 + 11 / 3.666 ≈ 3.200,
                       ' where 11 is the characters so far, 6 + 5.
                       Assert.Equal(0.1F, theFirst(0), 3)
                       Assert.Equal(0.1F + 6 / 3.666F, theFirst(1), 3)
                       Dim theSecond = Times(Path.Combine(theTitles, "1.tdTitle"))
                       Assert.Equal(0.2F + 6 / 3.666F, theSecond(0), 3)
                       Assert.Equal(0.2F + 11 / 3.666F, theSecond(1), 3)
                       ' The one-character title gets its files too; only their existence is
                       ' checked.
                       Assert.True(File.Exists(Path.Combine(theTitles, "2.tdTitle")))
                       ' State 2 marks the hand step finished, the same value the auto tests wait
                       ' for.
                       Assert.Equal(2, CInt(FieldOf(theForm, "theTd_TextToTitle0_State")))
                   End Sub)
    End Sub

    ''' <summary>
    ''' A recording's recognised words in theFolder, as the transcription writes them (start, tab and
    ''' word, end), loaded in Auto mode with titles of at most four characters into theFolder.
    ''' </summary>
    Private Shared Function AutoForm(ByVal theFolder As String) As PopTitleAutoPr3.FormMain
        ' The recording only has to exist: the step reads the .procestext beside it, named after
        ' the recording with _Time0_LINK.
        Dim theWav = Path.Combine(theFolder, "voice.wav")
        File.WriteAllText(theWav, "")
        ' Triples of start, tab and word, end: ab 0–1, cd 1–2, a break mark 2–2.5, then ef 3–4, gh
        ' 4–5, ij 5–6, kl 6–7; 2.5 to 3 is the only gap.
        File.WriteAllLines(theWav & "_Time0_LINK.procestext", {"0", vbTab & "ab", "1", "1", vbTab & "cd", "2", "2", vbTab & "，", "2.5",
                                                                "3", vbTab & "ef", "4", "4", vbTab & "gh", "5", "5", vbTab & "ij", "6", "6", vbTab & "kl", "7"})
        Dim theForm = Started(Nothing)
        theForm.tbxWav.Text = theWav
        theForm.cbxMode_Auto.Checked = True
        ' With at most 4 characters, two two-letter words fill a title, which gives three titles.
        theForm.tbxMaxTitleLeng.Text = "4"
        theForm.tbxTitleExLong.Text = "0.5"
        theForm.tbxTempleteTitleFile.Text = Application.StartupPath & "\Title.text"
        theForm.tbxTitleFolder.Text = theFolder
        Return theForm
    End Function

    ''' <summary>Clicks theHandler and waits while the auto titles are made; their end state.</summary>
    Private Shared Function AutoTitlesBy(ByVal theForm As PopTitleAutoPr3.FormMain, ByVal theHandler As String) As Integer
        Click(theForm, theHandler)
        ' The auto step runs off the form's thread, so the loop pumps messages while the state is
        ' 1 (busy); after 30 s it stops waiting and returns whatever state is left, which the
        ' caller's assertion then rejects.
        Dim theEnd As DateTime = DateTime.Now.AddSeconds(30)
        While CInt(FieldOf(theForm, "theTd_TextToTitle_State")) = 1 And DateTime.Now < theEnd
            Application.DoEvents()
        End While
        Return CInt(FieldOf(theForm, "theTd_TextToTitle_State"))
    End Function

    Private Shared Function TitleText(ByVal theFile As String) As String
        Return PopTitleAutoPr3.fl_String.GetBetween(File.ReadAllText(theFile), "<字幕条目>", "</字幕条目>")
    End Function

    <Fact>
    Public Sub AutoTitlesCutTheWordsAtTheMaximumLengthAndBreakMarksAndStretchByTheExtension()
        Dim theFolder = NewFolder()
        OnUiThread(Sub()
                       Dim theForm = AutoForm(theFolder)
                       Assert.Equal(2, AutoTitlesBy(theForm, "btnCreateTitles_Click"))
                       ' Every word, the piece's last ones too.
                       Assert.Equal({"abcd", "efgh", "ijkl"}, Enumerable.Range(0, 3).Select(Function(i) TitleText(Path.Combine(theFolder, i & ".text"))))
                       ' No fourth title, since nothing is left after kl.
                       Assert.False(File.Exists(Path.Combine(theFolder, "3.text")))
                       ' 0.3 s longer, but never past the next line's start; the last line is simply longer.
                       Assert.Equal({0.0F, 2.3F}, Times(Path.Combine(theFolder, "0.tdTitle")))
                       ' Traced: abcd ends with cd at 2 and gains 0.3 to 2.3, still before ef at
                       ' 3; efgh ends at 5 and would reach 5.3, but ij starts at 5 so it stays
                       ' 5.0; ijkl ends at 7 and, being last, becomes 7.3.
                       Assert.Equal({3.0F, 5.0F}, Times(Path.Combine(theFolder, "1.tdTitle")))
                       Assert.Equal({5.0F, 7.3F}, Times(Path.Combine(theFolder, "2.tdTitle")))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AutoTitlesThatFailAreToldAndLeaveTheStepFree()
        Dim theFolder = NewFolder()
        OnUiThread(Sub()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = AutoForm(theFolder)
                           ' A length that is not a number makes the background step fail, not the
                           ' click.
                           theForm.tbxMaxTitleLeng.Text = "four"
                           ' State 0 rather than 2: the failure puts the step back to free.
                           Assert.Equal(0, AutoTitlesBy(theForm, "btnCreateTitles_Click"))
                           Dim theEnd As DateTime = DateTime.Now.AddSeconds(5)
                           ' The failure message can come after the state changes, so messages are
                           ' pumped for up to 5 s while waiting for it.
                           While theDialogs.Messages.Count = 0 And DateTime.Now < theEnd
                               Application.DoEvents()
                           End While
                           Assert.StartsWith("The subtitle timeline processing failed: ", Assert.Single(theDialogs.Messages))
                           theForm.tbxMaxTitleLeng.Text = "4"
                           ' On the same form with a valid length the step runs again, which shows
                           ' the busy state was cleared.
                           Assert.Equal(2, AutoTitlesBy(theForm, "btnCreateTitles_Click"))
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub TitlesAreMadeAgainIntoTheFolderOfAFinishedTrack()
        Dim theFolder = NewFolder()
        OnUiThread(Sub()
                       Dim theForm = AutoForm(theFolder)
                       Assert.Equal(2, AutoTitlesBy(theForm, "btnCreateTitles_Click"))
                       theForm.rdbPrSrt.Checked = True
                       ' Putting titles writes an .srt named after the recording, the finished
                       ' track the titles are then remade beside.
                       Click(theForm, "btnPutTitiles_Click")
                       Assert.True(File.Exists(theForm.tbxWav.Text & ".Subtitles From Titles(Srt).srt"))
                       ' With 8 characters, abcd still ends at the break mark after cd, while
                       ' efgh, ij and kl, 8 characters together, fit in one title.
                       theForm.tbxMaxTitleLeng.Text = "8"
                       ' The again handler remakes the titles in the same folder, so 0.text and
                       ' 1.text are overwritten with the new cuts.
                       Assert.Equal(2, AutoTitlesBy(theForm, "btnCreateTitlesAgin_Click"))
                       Assert.Equal("abcd", TitleText(Path.Combine(theFolder, "0.text")))
                       Assert.Equal("efghijkl", TitleText(Path.Combine(theFolder, "1.text")))
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheSrtTrackHasNumberedBlocksWithTheTimesOfTheTimeFiles()
        Dim theFolder = NewFolder()
        Dim theText = Path.Combine(theFolder, "hand.txt")
        ' An empty hand text: the track reads only the title files already in the folder and is
        ' named after this text file.
        File.WriteAllText(theText, "")
        WriteTitle(theFolder, 0, "Hello", "1.5", "3.25")
        ' 65.2 s and 3725.5 s test the minute and hour fields: 3725.5 = 1 h 2 min 5.5 s, written
        ' 01:02:05,500.
        WriteTitle(theFolder, 1, "World", "65.2", "3725.5")
        OnUiThread(Sub()
                       Dim theForm = Started(Nothing)
                       theForm.tbxTextHand.Text = theText
                       theForm.tbxTitleFolder.Text = theFolder
                       theForm.rdbPrSrt.Checked = True
                       File.WriteAllText(theText & ".Subtitles From Titles.prSc", "from an earlier track")
                       ' Again: the earlier track's files go first.
                       Click(theForm, "btnPutAgin_Click")
                       Assert.False(File.Exists(theText & ".Subtitles From Titles.prSc"))
                       ' The file text is brought to CRLF in two passes, LF to CRLF and then the
                       ' doubled CR back, so the comparison holds for either line ending; each
                       ' block is its number, the times with comma milliseconds, the text and a
                       ' blank line.
                       Assert.Equal("1" & vbCrLf & "00:00:01,500 --> 00:00:03,250" & vbCrLf & "Hello" & vbCrLf & vbCrLf &
                                    "2" & vbCrLf & "00:01:05,200 --> 01:02:05,500" & vbCrLf & "World" & vbCrLf & vbCrLf,
                                    File.ReadAllText(theText & ".Subtitles From Titles(Srt).srt").Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ThePrScTrackHasOneSegmentATitleWithItsFramesAtTheRate()
        Dim theFolder = NewFolder()
        Dim theText = Path.Combine(theFolder, "hand.txt")
        File.WriteAllText(theText, "")
        WriteTitle(theFolder, 0, "Hello", "1.5", "3.25")
        WriteTitle(theFolder, 1, "World", "4", "6")
        OnUiThread(Sub()
                       Using theDialogs As New DialogCatcher
                           Dim theForm = Started(Nothing)
                           theForm.tbxTextHand.Text = theText
                           theForm.tbxTitleFolder.Text = theFolder
                           theForm.rdbPrSc.Checked = True
                           theForm.tbxRate.Text = "25"
                           theForm.tbxTempleteTitleFile.Text = Path.Combine(theFolder, "none.prSc")
                           ' A missing template stops the put with one message and no script; the
                           ' message is exactly this text, with no path after it.
                           Click(theForm, "btnPutTitiles_Click")
                           Assert.Equal({"The Templates File is not FOUND: "}, theDialogs.Messages)

                           theForm.tbxTempleteTitleFile.Text = Application.StartupPath & "\Templetes\PopCaption.prSc"
                           Click(theForm, "btnPutTitiles_Click")
                           Dim theScript As String = File.ReadAllText(theText & ".Subtitles From Titles.prSc")
                           ' Splitting on the marker gives one more part than there are markers,
                           ' so 2 means one segment per title.
                           Assert.Equal(2, theScript.Split({"<=Segment=>"}, StringSplitOptions.None).Length - 1)
                           ' Each segment names the title file it shows.
                           For Each theSegment As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(theScript, "<=Segment=>(.*?)\[Events\]")
                               ' The lazy group takes the text between each marker and the next
                               ' [Events], which must be the path of an existing title file.
                               Assert.True(File.Exists(theSegment.Groups(1).Value), theSegment.Groups(1).Value)
                           Next
                           ' At rate 25 the frame numbers follow from the times: 1.5 × 25 = 37.5,
                           ' written 38; 3.25 × 25 = 81.25, written 81; 4 and 6 s give 100 and
                           ' 150.
                           Assert.Contains("Dialogue: 6,38,Arial,140,0,81,0000,,", theScript)
                           Assert.Contains("Dialogue: 6,100,Arial,140,0,150,0000,,", theScript)
                           ' A script made from a hand text has no audio line.
                           Assert.DoesNotContain("Audio File:", theScript)
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnSrtOfTitlesMadeWithTheShippedPrScTemplateCarriesEachTitlesText()
        Dim theFolder = NewFolder()
        Dim theText = Path.Combine(theFolder, "hand.txt")
        File.WriteAllText(theText, "今天天气很好、我们去公园")
        OnUiThread(Sub()
                       Dim theForm = Started(Nothing)
                       theForm.tbxTextHand.Text = theText
                       theForm.tbxTempleteTitleFile.Text = Application.StartupPath & "\Templetes\PopCaption.prSc"
                       ' CreateDirectory returns the new folder, so its full path goes straight
                       ' into the folder box.
                       theForm.tbxTitleFolder.Text = Directory.CreateDirectory(Path.Combine(theFolder, "titles")).FullName
                       ' Titles are made from the shipped .prSc template rather than Title.text.
                       Click(theForm, "btnCreateTitles_Click")
                       theForm.rdbPrSrt.Checked = True
                       Click(theForm, "btnPutTitiles_Click")
                       Dim theSrt As String = File.ReadAllText(theText & ".Subtitles From Titles(Srt).srt")
                       For Each theTitle In {"今天天气很好", "我们去公园"}
                           ' Each title must be a whole SRT text line: after the newline ending
                           ' the time line and before the blank line closing its block.
                           Assert.Contains(Environment.NewLine & theTitle & Environment.NewLine & Environment.NewLine, theSrt)
                       Next
                   End Sub)
    End Sub
End Class
