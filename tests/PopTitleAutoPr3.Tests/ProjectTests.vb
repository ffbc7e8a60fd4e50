''' <summary>
''' Jobs 6, 7, 8, 9 and 14: the pickers, the project file and the settings events.
''' </summary>
Public Class ProjectTests
    ''' <summary>
    ''' Reads the project file beside the chosen file, named as that file plus ".txt", as a JSON
    ''' object of strings keyed by control name.
    ''' </summary>
    Private Shared Function ProjectOf(ByVal theFile As String) As Dictionary(Of String, String)
        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(File.ReadAllText(theFile & ".txt"))
    End Function

    <Fact>
    Public Sub ANewProjectFromAHandTextMakesItsFoldersAndFileAndReopeningRestoresEverySetting()
        Dim theFolder = NewFolder()
        Dim theText = Path.Combine(theFolder, "song.txt")
        File.WriteAllText(theText, "一、二、三")
        Dim theTemplete = Path.Combine(theFolder, "look.prSc")
        ' Left empty; the test checks only that its path is saved and that rdbPrSc is checked.
        File.WriteAllText(theTemplete, "")
        OnUiThread(Sub()
                       ' DialogCatcher answers the open dialog with the text file; the second
                       ' thread below opens the same file to reopen the project.
                       Using theDialogs As New DialogCatcher With {.FileToOpen = theText}
                           Dim theForm = Started(Nothing)
                           Click(theForm, "btnText2_Click")
                           Assert.Equal(theText, theForm.tbxTextHand.Text)
                           ' The project folder takes the text's name without its extension and
                           ' sits beside it, with Temp\LocalizedAudio and Temp\TitleFiles inside.
                           Assert.True(Directory.Exists(Path.Combine(theFolder, "song", "Temp", "LocalizedAudio")))
                           Assert.True(Directory.Exists(Path.Combine(theFolder, "song", "Temp", "TitleFiles")))
                           ' A second file, named "Temp" plus the file name plus ".txt", lies in
                           ' the project folder, apart from the one ProjectOf reads.
                           Assert.True(File.Exists(Path.Combine(theFolder, "song", "Tempsong.txt.txt")))
                           Assert.Equal(theForm.tbxTitleFolder.Text, ProjectOf(theText)("tbxTitleFolder"))

                           ' Each setting, changed as the user changes it.
                           theForm.cbxSplit_Space.Checked = True
                           Click(theForm, "rdbLangu_En_Click")
                           ' This is read after the language click, so by then the new value of
                           ' cbxSplit_Space must be saved.
                           Assert.Equal("True", ProjectOf(theText)("cbxSplit_Space"))
                           theForm.cbxInst_No.Checked = True
                           theForm.tbxMaxTitleLeng.Text = "12"
                           theForm.tbxTitleExLong.Text = "0.5"
                           theForm.tbxRate.Text = "25"
                           theForm.rdbLangu_Ch.Checked = True
                           theDialogs.FileToOpen = theTemplete
                           ' Choosing a .prSc template checks rdbPrSc and saves its path in the
                           ' project file.
                           Click(theForm, "btnTempleteTitleFile_Click")
                           Assert.True(theForm.rdbPrSc.Checked)
                           Assert.Equal(theTemplete, ProjectOf(theText)("tbxTempleteTitleFile"))
                           theForm.rbtCenter.Checked = True
                           ' Setting Checked raises CheckedChanged but not Click, so the Click
                           ' handler is called as well.
                           Click(theForm, "rbtCenter_Click")
                           ' No step above may show a message.
                           Assert.Empty(theDialogs.Messages)
                       End Using
                   End Sub)
        ' New forms on a new thread: every value must come back from the project file, not from
        ' the earlier instances.
        OnUiThread(Sub()
                       Using theDialogs As New DialogCatcher With {.FileToOpen = theText}
                           Dim theForm = Started(Nothing)
                           Click(theForm, "btnText2_Click")
                           Assert.Equal(theText, theForm.tbxTextHand.Text)
                           Assert.True(theForm.cbxSplit_Space.Checked And theForm.cbxInst_No.Checked And theForm.rdbLangu_Ch.Checked)
                           Assert.True(theForm.rbtCenter.Checked And theForm.rdbEdSc.Checked)
                           Assert.Equal({"12", "0.5", "25", theTemplete}, {theForm.tbxMaxTitleLeng.Text, theForm.tbxTitleExLong.Text, theForm.tbxRate.Text, theForm.tbxTempleteTitleFile.Text})
                           Assert.EndsWith("LocalizedAudio", theForm.tbxTitleFolder.Text)

                           ' Removing the template empties its box and switches to rdbPrSrt, and
                           ' both changes are saved.
                           Click(theForm, "btnRemove_Click")
                           Assert.Equal("", theForm.tbxTempleteTitleFile.Text)
                           Assert.True(theForm.rdbPrSrt.Checked)
                           Assert.Equal({"", "True"}, {ProjectOf(theText)("tbxTempleteTitleFile"), ProjectOf(theText)("rdbPrSrt")})
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnIncompleteProjectFolderGivesTheMessageAndClearsTheBox()
        Dim theFolder = NewFolder()
        Dim theText = Path.Combine(theFolder, "song.txt")
        File.WriteAllText(theText, "一")
        ' Only song\Temp exists, without the project file or the subfolders, so the folder is
        ' incomplete.
        Directory.CreateDirectory(Path.Combine(theFolder, "song", "Temp"))
        OnUiThread(Sub()
                       Using theDialogs As New DialogCatcher With {.FileToOpen = theText}
                           Dim theForm = Started(Nothing)
                           Click(theForm, "btnText2_Click")
                           Assert.Equal({"pls choose audio file or text file, compelete project file doesn't exist"}, theDialogs.Messages)
                           ' The text box is cleared rather than left pointing at the rejected
                           ' file.
                           Assert.Equal("", theForm.tbxTextHand.Text)
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheChosenAudioMakesItsAutoProjectAndChoosingItAgainReopensIt()
        Dim theFolder = NewFolder()
        ' A pause of "0" never silences, so this is one second of unbroken tone.
        Dim theWav = MakeRecording(Path.Combine(theFolder, "voice.wav"), 1, "0")
        OnUiThread(Sub()
                       Using theDialogs As New DialogCatcher With {.FileToOpen = theWav}
                           Dim theForm = Started(Nothing)
                           Click(theForm, "btnOpenProjFolder_Click")
                           ' Opening the project folder before any audio is chosen only shows this
                           ' message.
                           Assert.Equal({"Please load audio firstly"}, theDialogs.Messages)
                           Click(theForm, "btnWav_Click")
                           Assert.Equal(theWav, theForm.tbxWav.Text)
                           ' Choosing audio turns auto mode on and makes a text file for the
                           ' transcription.
                           Assert.True(theForm.cbxMode_Auto.Checked)
                           ' The text file that the transcription writes and the title folder, made and named.
                           Assert.True(File.Exists(theForm.tbxTextTras.Text))
                           Assert.Equal(Path.Combine(theFolder, "voice", "Temp", "LocalizedAudio"), theForm.tbxTitleFolder.Text.Replace("\", "/"))
                           Assert.True(Directory.Exists(theForm.tbxTitleFolder.Text))
                           ' For audio, the project file sits beside the recording and is keyed by
                           ' its path.
                           Assert.Equal({theWav, theForm.tbxTextTras.Text}, {ProjectOf(theWav)("tbxWav"), ProjectOf(theWav)("tbxTextTras")})
                           theForm.rdbLangu_Ta.Checked = True
                           Assert.Equal("True", ProjectOf(theWav)("rdbLangu_Ta"))
                           ' PerformClick raises Click as a user's click would, unlike setting
                           ' Checked above.
                           theForm.VgSrtRadio.PerformClick()
                           Assert.Equal("True", ProjectOf(theWav)("VgSrtRadio"))
                       End Using
                   End Sub)
        OnUiThread(Sub()
                       Using theDialogs As New DialogCatcher With {.FileToOpen = theWav}
                           Dim theForm = Started(Nothing)
                           ' Choosing the same recording again reopens its project, restoring the
                           ' mode and both radios, with no message.
                           Click(theForm, "btnWav_Click")
                           Assert.True(theForm.cbxMode_Auto.Checked And theForm.rdbLangu_Ta.Checked And theForm.VgSrtRadio.Checked)
                           Assert.Empty(theDialogs.Messages)
                       End Using
                   End Sub)
    End Sub
End Class
