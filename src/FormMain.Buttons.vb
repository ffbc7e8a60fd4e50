' Button handlers of the main form that drive the subtitle workflow: opening the project's text
' file, full automatic processing, re-transcribing, choosing a template, a hand-made text or a
' title folder, and creating titles. Full processing runs the audio split on a worker thread and
' waits for it, then starts transcription on a second thread that it does not wait for. Every
' stage shares the theTd_*_State flags, where 1 means a stage is running, so a new job starts only
' when no related flag is 1. Most handlers reset tbxProcessing and theProcessStep, and those that
' change settings call saveProj. Messages follow cbxUILanguage: checked gives Chinese, unchecked
' gives English.
Imports System.Management

Imports RestSharp
Imports System.IO
Imports Newtonsoft.Json
Imports System.Media
Imports System.Threading
Imports PopTitleAutoPr3.Publics
Imports System.Runtime.InteropServices
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks a .prSc template; btnTempleteTitleFile_Click checks it or rdbEdSc according to the
    ''' chosen file's extension.
    ''' </summary>
    Friend WithEvents rdbPrSc As System.Windows.Forms.RadioButton

#Region "方案1:自动转文字后字幕预览"

    ''' <summary>
    ''' No Handles clause ties this to a control here; it opens the trimmed transcription text path
    ''' with the editor at a fixed path, appended after one space.
    ''' </summary>
    Private Sub btnText_Click(sender As Object, e As EventArgs)

        Shell("C:\notepad.exe " + Trim(Me.tbxTextTras.Text), AppWinStyle.NormalFocus)

    End Sub

#End Region

#Region "打开歌曲文件夹"
    ''' <summary>
    ''' The audio path takes priority over the hand-made text path; either way the opened file is
    ''' that path plus ".txt", started with its associated program.
    ''' </summary>
    Private Sub btnOpenProjFolder_Click(sender As Object, e As EventArgs) Handles btnOpenProjFolder.Click
        Try
            If Trim(tbxWav.Text) <> "" Then
                System.Diagnostics.Process.Start(tbxWav.Text & ".txt")
            Else
                If Trim(tbxTextHand.Text) <> "" Then
                    System.Diagnostics.Process.Start(tbxTextHand.Text & ".txt")
                Else
                    If cbxUILanguage.Checked = True Then
                        MsgBox("先加载音频!", , "提示")
                    Else
                        MsgBox("Please load audio firstly", , "提示")
                    End If

                End If
            End If
        Catch ex As Exception
            ' A failed Process.Start, such as a missing .txt, lands here and shows the same
            ' load-audio prompt as an empty path.
            If cbxUILanguage.Checked = True Then
                MsgBox("先加载音频!", , "提示")
            Else
                MsgBox("Please load audio firstly", , "提示")
            End If

        End Try
    End Sub
#End Region

#Region "全自动处理"
    ''' <summary>
    ''' Guards run in order: a logged-in greeting in lblHi, a balance of at least 1, an existing
    ''' audio file, an existing transcription text, and no busy stage. The first guard that fails
    ''' shows its message and nothing starts.
    ''' </summary>
    Private Sub btnTrans_Click(sender As Object, e As EventArgs) Handles btnTrans.Click
        Try
            tbxProcessing.Text = ""
            theProcessStep = "提交任务"
            If lblHi.Text <> "" Then
                If theManey >= 1 Then

                    If File.Exists(Trim(tbxWav.Text)) Then
                        If File.Exists(Trim(tbxTextTras.Text)) Then
                            ' Only the value 1 blocks a stage; 2 is the finished value tested
                            ' below, and any other value lets the job start.
                            If Not theTd_SplitAudioToPice_State = 1 And Not theTd_PiceToText_State = 1 And Not theTd_TextToTitle_State = 1 And Not theTd_TitleToTrack_State = 1 Then


                                theTd_SplitAudioToPice = New System.Threading.Thread(AddressOf SplitAudioToPice2)
                                theTd_SplitAudioToPice_State = 1
                                ' Turning this off lets the worker threads touch form controls
                                ' without the cross-thread InvalidOperationException.
                                Control.CheckForIllegalCrossThreadCalls = False
                                ' An existing <wav>_ISFINISHED.txt, which the split writes at its end,
                                ' marks the split as already done. The split is skipped and its state
                                ' is set to 2 rather than left at 1, so the busy check does not block
                                ' later runs.
                                If Not File.Exists(Trim(tbxWav.Text) & "_ISFINISHED.txt") Then
                                    theTd_SplitAudioToPice.Start()
                                    ' Join blocks this handler until the split thread ends, so the
                                    ' state checked next is the split's final state; the form does
                                    ' not repaint meanwhile.
                                    theTd_SplitAudioToPice.Join()
                                Else
                                    theTd_SplitAudioToPice_State = 2
                                End If

                                ' Transcription follows only when the split ended with state 2,
                                ' whether it just ran or was skipped because of the marker file.
                                If theEnoughManey = True And theTd_SplitAudioToPice_State = 2 Then
                                    Dim theTd_PiceToText As New System.Threading.Thread(AddressOf ForwardPiceToText)
                                    theTd_PiceToText_State = 1
                                    ' This thread is not joined, so the click returns at once; its
                                    ' state stays 1 and blocks further jobs until the thread
                                    ' changes it.
                                    theTd_PiceToText.Start()
                                Else
                                    ' No transcription starts in this branch (too little credit, or
                                    ' the split failed). The flag is set back
                                    ' to True, so the next click tries again instead of staying
                                    ' blocked.
                                    theEnoughManey = True

                                End If
                            Else
                                If cbxUILanguage.Checked = True Then
                                    MsgBox("上一个处理工作尚未完成,您可以取消上一个处理工作!", , "提示")
                                Else
                                    MsgBox("Another correlative process hasn't been finished, pls cancel the other process firstly!", , "提示")
                                End If

                            End If
                        Else
                            If cbxUILanguage.Checked = True Then
                                MsgBox("字幕文件不存在!", , "提示")
                            Else
                                MsgBox("Text file doesn't exists!", , "提示")
                            End If

                        End If
                    Else
                        If cbxUILanguage.Checked = True Then
                            MsgBox("歌曲文件不存在!", , "提示")
                        Else
                            MsgBox("Wave audio file doesn't exists!", , "提示")
                        End If

                    End If

                Else
                    If cbxUILanguage.Checked = True Then
                        MsgBox("账号余额剩" & theManey & "元,点击""全自动处理"",可""充值""", , "提示")
                    Else
                        MsgBox("Your co-money in your account now is " & theManey & " ,click ""automation processing"", you can ""recharge", , "提示")
                    End If

                End If
            Else
                If cbxUILanguage.Checked = True Then
                    MsgBox("点击""全自动处理"",账号有几秒延迟，刷新网页,输入账号和密码正确,稍后获取余额信息!", , "提示")
                Else
                    MsgBox("Click btnTrans ""Automation Transfer"", if need wait some senconds,submit your userName and password and wait or check your UserName and password, and then wait for get your account balance", , "提示")
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Deleting the finished marker makes btnTrans_Click run the split again instead of skipping
    ''' it; File.Delete raises no error if the marker is absent.
    ''' </summary>
    Private Sub btnTransAgin_Click(sender As Object, e As EventArgs) Handles btnTransAgin.Click
        Try
            System.IO.File.Delete(Trim(tbxWav.Text) & "_ISFINISHED.txt")
            Dim theOldFiles() As String
            ' Everything the last run wrote beside the audio (<wav>_Time…) is removed first.
            theOldFiles = Directory.GetFiles(IO.Path.GetDirectoryName(Trim(tbxWav.Text)), IO.Path.GetFileName(Trim(tbxWav.Text)) & "_Time*")
            ' For audio song.wav, the pattern song.wav_Time* matches files such as
            ' song.wav_Time3_LINK.procestext.
            For i As Integer = 0 To theOldFiles.Length - 1
                File.Delete(theOldFiles(i))
            Next
            ' The cleared project is then processed exactly as by the full-processing button, with
            ' all of its guards.
            btnTrans_Click(sender, e)
        Catch ex As Exception
            ' Any failure before the rerun, such as an empty or invalid audio path, ends here and
            ' nothing is resubmitted.
            If cbxUILanguage.Checked = True Then
                MsgBox("重新转录失败：" & ex.Message, , "提示")
            Else
                MsgBox("Transcribe again failed: " & ex.Message, , "提示")
            End If
        End Try
    End Sub

#End Region

#Region "第二层方案设置"

    ''' <summary>
    ''' The radio button is chosen by the last five characters of the file name; a cancelled dialog
    ''' gives an empty name, so neither branch runs, yet the step text is still reset and the
    ''' project saved.
    ''' </summary>
    Private Sub btnTempleteTitleFile_Click(sender As Object, e As EventArgs) Handles btnTempleteTitleFile.Click
        Dim openFile_User As New OpenFileDialog
        openFile_User.Filter = "*.prSc(字幕文件模板文件)|*.prSc|*.edSc(KaraokeEditorProTemp模板文件)|*.edSc"
        openFile_User.ShowDialog()
        If Microsoft.VisualBasic.Right(openFile_User.FileName, 5) = ".prSc" Then
            rdbPrSc.Checked = True
            tbxTempleteTitleFile.Text = openFile_User.FileName
        ElseIf Microsoft.VisualBasic.Right(openFile_User.FileName, 5) = ".edSc" Then
            rdbEdSc.Checked = True
            tbxTempleteTitleFile.Text = openFile_User.FileName
        End If
        tbxProcessing.Text = ""
        theProcessStep = "提交任务"
        saveProj()
    End Sub

    ''' <summary>
    ''' Choosing a text file switches to hand mode: resetProj runs first, then the project folder
    ''' for that text is opened or created.
    ''' </summary>
    Private Sub btnText2_Click(sender As Object, e As EventArgs) Handles btnText2.Click
        Try
            Dim openFile_User As New OpenFileDialog
            openFile_User.Filter = "*.txt|*.txt"
            openFile_User.ShowDialog()
            If openFile_User.FileName <> "" Then
                resetProj()
                cbxMode_Hand.Checked = True
                ' Both statements after Then belong to the single-line If, so the box is cleared
                ' only when it was disabled; the next line overwrites it anyway.
                If tbxTextHand.Enabled = False Then tbxTextHand.Enabled = True : tbxTextHand.Text = ""

                tbxTextHand.Text = openFile_User.FileName
                ' The returned project folder is not used here; the call's effect is through the
                ' shared fields, the boxes and saveProj.
                openOrNewProj(openFile_User.FileName, tbxTextHand)
            End If
            tbxProcessing.Text = ""
            theProcessStep = "提交任务"
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The project of a chosen source file (theBox holds it): its folders and project file made
    ''' beside it, or an existing one reopened; an incomplete one clears theBox. Returns the project
    ''' folder.
    ''' </summary>
    Private Function openOrNewProj(ByVal theFile As String, ByVal theBox As TextBox) As String
        ' These three form fields are shared state, overwritten on every call.
        theFileName = IO.Path.GetFileName(theFile)
        ' Mid is 1-based and drops the last four characters, assuming a three-letter extension:
        ' "song.txt" of length 8 keeps the first 4, giving "song".
        theFileNameNoEx = Mid(theFileName, 1, theFileName.Length - 4)
        ' The path keeps its trailing backslash: C:\a\song.txt minus song.txt leaves C:\a\.
        theFilePath = Mid(theFile, 1, theFile.Length - theFileName.Length)


        ' The folder is named without the extension. For example, C:\a\ and song.txt give
        ' C:\a\song\Temp.
        Dim theProjFolder As String = theFilePath & theFileNameNoEx & "\Temp"
        If Directory.Exists(theProjFolder) Then
            '判断是否存在样式1的目录结构
            Dim hasAudioFolder As Boolean = False
            ' An existing folder counts as a project only if it holds both the audio subfolder and
            ' the project file.
            Dim hasProjFile As Boolean = False
            ' The audio subfolder name depends on the current UI language, so a folder made under
            ' the other language is judged incomplete.
            If cbxUILanguage.Checked = True Then
                If Directory.Exists(theProjFolder & "\中文本地化的音频文件") Then
                    hasAudioFolder = True
                End If
            Else
                If Directory.Exists(theProjFolder & "\LocalizedAudio") Then
                    hasAudioFolder = True
                End If
            End If


            '判断是否存在工程文件
            If File.Exists(theProjFolder & theFileName & ".txt") Then
                hasProjFile = True
            End If

            If hasAudioFolder = True And hasProjFile = True Then

                ' Only a complete project is reopened; an incomplete one clears the source box so
                ' the user picks again.
                openProj()
            Else
                tbxProcessing.Text = ""
                theProcessStep = "提交任务"
                theBox.Text = ""
                If cbxUILanguage.Checked = True Then
                    MsgBox("检测到不完整的工程目录,请重新选择字幕文件!", , "提示")
                Else
                    MsgBox("pls choose audio file or text file, compelete project file doesn't exist", , "提示")
                End If

            End If
        Else
            '创建目录
            Directory.CreateDirectory(theProjFolder)
            If cbxUILanguage.Checked = True Then
                Directory.CreateDirectory(theProjFolder & "\中文本地化的音频文件")
                Directory.CreateDirectory(theProjFolder & "\TitleFiles")
            Else
                Directory.CreateDirectory(theProjFolder & "\LocalizedAudio")
                Directory.CreateDirectory(theProjFolder & "\TitleFiles")
            End If


            Dim tt As System.IO.StreamWriter
            '创建工程说明文件
            tt = System.IO.File.CreateText(theProjFolder & theFileName & ".txt")
            ' CreateText followed by Dispose leaves an empty project file, truncating any file
            ' already at that path.
            tt.Dispose()


            If cbxUILanguage.Checked = True Then
                ' The new project's audio subfolder becomes the title folder, and saveProj records
                ' it.
                tbxTitleFolder.Text = theProjFolder & "\中文本地化的音频文件"
            Else
                tbxTitleFolder.Text = theProjFolder & "\LocalizedAudio"
            End If

            tbxProcessing.Text = ""
            theProcessStep = "提交任务"
            saveProj()

        End If
        ' The folder path is returned in every branch, including the incomplete-project branch
        ' that cleared the box.
        Return theProjFolder
    End Function
#End Region

#Region "第三层方案设置"


#Region "方案3:点击生成字幕文本"
    ''' <summary>
    ''' No Handles clause ties this to a control here; the dialog starts at &lt;audio
    ''' path&gt;\Temp_N, and only a non-empty selection replaces the title folder.
    ''' </summary>
    Private Sub btnTitles_Click(sender As Object, e As EventArgs)
        Using fbd As New FolderBrowserDialog
            fbd.Description = "TitleFolder"
            fbd.ShowNewFolderButton = True
            fbd.SelectedPath = Trim(tbxWav.Text) & "\Temp_N"
            fbd.ShowDialog()

            If fbd.SelectedPath <> "" Then
                tbxTitleFolder.Text = fbd.SelectedPath
            End If
        End Using
        tbxProcessing.Text = ""
        theProcessStep = "提交任务"
        saveProj()
    End Sub
#End Region

    ''' <summary>
    ''' Auto mode uses the recognised pieces beside the audio and runs TextToTitle2 on a worker
    ''' thread; hand mode uses the hand-made text and calls TextToTitle directly on the UI thread.
    ''' </summary>
    Private Sub btnCreateTitles_Click(sender As Object, e As EventArgs) Handles btnCreateTitles.Click
        Try

            tbxProcessing.Text = ""
            theProcessStep = "提交任务"
            '判断字幕文件是否存在
            If cbxMode_Auto.Checked = True Then
                Dim theWordFiles() As String
                ' Auto mode needs at least one recognised piece, <wav>_Time<n>_LINK.procestext.
                theWordFiles = Directory.GetFiles(IO.Path.GetDirectoryName(Trim(tbxWav.Text)), IO.Path.GetFileName(Trim(tbxWav.Text)) & "_Time*_LINK.procestext")
                If theWordFiles.Length > 0 Then

                    If File.Exists(Trim(tbxTempleteTitleFile.Text)) = True Then
                        If Directory.Exists(Trim(tbxTitleFolder.Text)) = True Then

                            ' This busy check also includes theTd_TextToTitle0_State, which the
                            ' full-processing button does not test.
                            If Not theTd_SplitAudioToPice_State = 1 And Not theTd_PiceToText_State = 1 And Not theTd_TextToTitle_State = 1 And Not theTd_TextToTitle0_State = 1 And Not theTd_TitleToTrack_State = 1 Then
                                Dim theTd_TextToTitle As New System.Threading.Thread(AddressOf TextToTitle2)
                                theTd_TextToTitle_State = 1
                                Control.CheckForIllegalCrossThreadCalls = False
                                theTd_TextToTitle.Start()

                            Else
                                If cbxUILanguage.Checked = True Then
                                    MsgBox("上一个处理工作尚未完成,您可以取消上一个处理工作!", , "提示")
                                Else
                                    MsgBox("Another correlative process hasn't been finished, pls cancel the other process firstly!", , "提示")
                                End If

                            End If
                        Else
                            If cbxUILanguage.Checked = True Then
                                MsgBox("字幕所在文件夹不存在!", , "提示")
                            Else
                                MsgBox("Title Folder doesn't exist!", , "提示")
                            End If
                        End If
                    Else
                        If cbxUILanguage.Checked = True Then
                            MsgBox("方案二字幕模板文件不存在!", , "提示")
                        Else
                            MsgBox("Title Templete File doesn't exist!", , "提示")
                        End If
                    End If
                Else
                    If cbxUILanguage.Checked = True Then
                        MsgBox("待校准字幕文件不存在!", , "提示")
                    Else
                        MsgBox("Text file to be create doesn't exist!", , "提示")
                    End If
                End If
            Else
                If File.Exists(Trim(tbxTextHand.Text)) = True Then
                    If File.Exists(Trim(tbxTempleteTitleFile.Text)) = True Then
                        If Directory.Exists(Trim(tbxTitleFolder.Text)) = True Then
                            If Not theTd_SplitAudioToPice_State = 1 And Not theTd_PiceToText_State = 1 And Not theTd_TextToTitle_State = 1 And Not theTd_TextToTitle0_State = 1 And Not theTd_TitleToTrack_State = 1 Then
                                ' In hand mode no stage state is set to 1 here, and the handler
                                ' returns only after TextToTitle finishes.
                                TextToTitle()


                            Else
                                If cbxUILanguage.Checked = True Then
                                    MsgBox("上一个处理工作尚未完成,您可以取消上一个处理工作!", , "提示")
                                Else
                                    MsgBox("Another correlative process hasn't been finished, pls cancel the other process firstly!", , "提示")
                                End If

                            End If

                        Else
                            If cbxUILanguage.Checked = True Then
                                MsgBox("字幕所在文件夹不存在!", , "提示")
                            Else
                                MsgBox("Title Folder doesn't exist!", , "提示")
                            End If
                        End If
                    Else
                        If cbxUILanguage.Checked = True Then
                            MsgBox("方案二字幕模板文件不存在!", , "提示")
                        Else
                            MsgBox("Title Templete File doesn't exist!", , "提示")
                        End If
                    End If
                Else
                    If cbxUILanguage.Checked = True Then
                        MsgBox("待校准字幕文件不存在，请点击最开始处""提示:选择字幕文件位置""或者""全自动制作出字幕""!", , "提示")
                    Else
                        MsgBox("Text file to be create doesn't exist，pls click  the hint text ""choose the path of text file"" in beginning， or ""automation finish the text’s writing""!", , "提示")
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions thrown on this thread, including from a synchronous TextToTitle, are
            ' reported here; those inside the worker thread are not.
            If cbxUILanguage.Checked = True Then
                MsgBox("字幕生成失败：" & ex.Message, , "提示")
            Else
                MsgBox("Title creation failed: " & ex.Message, , "提示")
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Unlike transcribe-again, nothing is deleted first; this simply reruns title creation with
    ''' the same guards.
    ''' </summary>
    Private Sub btnCreateTitlesAgin_Click(sender As Object, e As EventArgs) Handles btnCreateAgin.Click
        btnCreateTitles_Click(sender, e)
    End Sub

#End Region

End Class
