' Turns recorded speech into timed subtitle files. PiceToText sends the .pcm files in the wav and
' voicetxt subfolders of the folder named in tbxWav to the Asr speech client and writes each
' result as a .txt beside its audio. The second pass also appends results to one combined file
' under text, drives the progress bar from 50 to 100, and then passes 2 to setPtTState on the
' form's thread. TextToTitle2 reads the word-timing files named after that folder and packs words
' into lines no longer than tbxMaxTitleLeng, with joinWords merging each line's words. It then
' shifts end times by tbxTitleExLong and writes a text file and a .tdTitle file per line before
' saving the project.
Imports RestSharp
Imports System.Runtime.InteropServices
Imports System.IO
Imports Baidu
Imports Newtonsoft.Json

Imports Newtonsoft.Json.Linq
Imports System.Threading
Imports System.Security.Cryptography

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the title file extension in TextToTitle2: checked writes &lt;n&gt;.txt, unchecked
    ''' writes &lt;n&gt;.text.
    ''' </summary>
    Friend WithEvents rdbEdSc As System.Windows.Forms.RadioButton

    Private Function PiceToText()

        Dim e_speak_word As String

        Dim APP_ID As String = "YOUR_APP_ID"
        Dim API_KEY As String = "YOUR_API_KEY"
        Dim SECRET_KEY As String = "YOUR_SECRET_KEY"

        ' One client serves both loops; the 6000 ms timeout is replaced by 120000 ms before each
        ' request.
        Dim client As Baidu.Aip.Speech.Asr = New Baidu.Aip.Speech.Asr(APP_ID, API_KEY, SECRET_KEY)
        client.Timeout = 6000


        ' Lists all files in the wav subfolder; the extension test below skips every name not
        ' ending in .pcm.
        Dim asrFiles As String() = Directory.GetFiles(Trim(tbxWav.Text) & "\wav\")

        For Each asrFile As String In asrFiles
            If Microsoft.VisualBasic.Right(asrFile, 4) = ".pcm" Then
                Dim data As Byte() = System.IO.File.ReadAllBytes(asrFile)
                Dim options As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                ' Audio is sent as raw PCM at 16000 Hz, with dev_pid 1536 passed as the request
                ' option.
                options.Add("dev_pid", 1536)
                client.Timeout = 120000 ' 若语音较长，建议设置更大的超时时间. ms
                Dim re As JObject

                Try
                    re = client.Recognize(data, "pcm", 16000, options)
                Catch ex As Exception
                    If cbxUILanguage.Checked = True Then
                        MsgBox("语音识别时发生错误，已暂停处理，如果修改了语音文本，请重新将文件夹语音文件里面的““.pcm””声文件复制到处理文件夹““*\wav\””内，将““.txt””语音识别文本文件复制到““*\text\””文件夹内，然后单击““开始””处理", , "提示")
                    Else
                        MsgBox("An error occurs during speech recognition, processing has been paused. If the voice text has been modified, please re-copy the ““.pcm”” sound file in the folder voice file to the processing folder ““*\ wav””, put the ““.txt”” speech recognition text file Copy to the ““*\ text"" folder, and then click ""start"" to process", , "提示")
                    End If
                    ' A failed request stops the whole run: .txt files already written for earlier
                    ' .pcm files stay, and the voicetxt pass and the state hand-off are skipped.
                    Exit Function
                End Try

                Dim speak_word As String

                Try
                    ' A reply without a result key makes GetValue return Nothing, so ToString
                    ' throws and the same pause message is shown.
                    speak_word = re.GetValue("result").ToString()
                Catch ex As Exception
                    If cbxUILanguage.Checked = True Then
                        MsgBox("语音识别时发生错误，已暂停处理，如果修改了语音文本，请重新将文件夹语音文件里面的““.pcm””声文件复制到处理文件夹““*\wav\””内，将““.txt””语音识别文本文件复制到““*\text\””文件夹内，然后单击““开始””处理", , "提示")
                    Else
                        MsgBox("An error occurs during speech recognition, processing has been paused. If the voice text has been modified, please re-copy the ““.pcm”” sound file in the folder voice file to the processing folder ““*\ wav””, put the ““.txt”” speech recognition text file Copy to the ““*\ text"" folder, and then click ""start"" to process", , "提示")
                    End If
                    Exit Function
                End Try

                ' Mid is 1-based, so starting at 2 with Length - 2 characters keeps everything but
                ' the first and last character.
                speak_word = Mid(speak_word, 2, speak_word.Length - 2) '去掉[""]引号
                ' Cuts the four-character .pcm extension so the text lands beside the audio, e.g.
                ' a\wav\01.pcm gives a\wav\01.txt.
                asrFile = Mid(asrFile, 1, asrFile.Length - 4)
                File.WriteAllText(asrFile & ".txt", speak_word)
            End If
        Next


        'OK-对已经有语音识别txt文本的项目利用文本进行语音识别（此功能是为了保持与旧制作的项目的兼容性，未来可移除）

        asrFiles = Directory.GetFiles(Trim(tbxWav.Text) & "\voicetxt\")
        ' The combined file is <folder>\text\<name>.txt, with <name> taken from the folder path by
        ' getFileName_From_TotalPath. It stays open through the whole second loop and is closed on
        ' both exits.
        Dim swr As System.IO.StreamWriter = New System.IO.StreamWriter(Trim(tbxWav.Text) & "\text\" & Publics.getFileName_From_TotalPath(Trim(tbxWav.Text), "\") & ".txt") ' 文件合并了放起来用以处理那些由语音处理合成字幕的项目（来自安卓的TTP，投放语音合成功能的TTP，以及安卓后期生成的文字和图片的部分）

        ' _fileIndex counts recognized .pcm files from 1 and drives the progress value below.
        _fileIndex = 1
        For Each asrFile As String In asrFiles
            If Microsoft.VisualBasic.Right(asrFile, 4) = ".pcm" Then
                Dim data As Byte() = System.IO.File.ReadAllBytes(asrFile)
                Dim options As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                options.Add("dev_pid", 1536)
                client.Timeout = 120000 ' 若语音较长，建议设置更大的超时时间. ms
                Dim re As JObject = client.Recognize(data, "pcm", 16000, options)


                ' As in the first loop, a missing result shows the message and pauses processing;
                ' the combined file is closed first.
                Try
                    e_speak_word = re.GetValue("result").ToString()
                Catch ex As Exception
                    If cbxUILanguage.Checked = True Then
                        MsgBox("语音识别时发生错误，已暂停处理，如果修改了语音文本，请重新将文件夹语音文件里面的““.pcm””声文件复制到处理文件夹““*\wav\””内，将““.txt””语音识别文本文件复制到““*\text\””文件夹内，然后单击““开始””处理", , "提示")
                    Else
                        MsgBox("An error occurs during speech recognition, processing has been paused. If the voice text has been modified, please re-copy the ““.pcm”” sound file in the folder voice file to the processing folder ““*\ wav””, put the ““.txt”” speech recognition text file Copy to the ““*\ text"" folder, and then click ""start"" to process", , "提示")
                    End If
                    swr.Close()
                    Exit Function
                End Try

                e_speak_word = Mid(e_speak_word, 2, e_speak_word.Length - 2) '去掉[""]引号

                ' Both the per-file .txt and the combined line get the text returned by
                ' GetBetween, not the raw result.
                e_speak_word = fl_String.GetBetween(e_speak_word, "。", "。")

                asrFile = Mid(asrFile, 1, asrFile.Length - 4)
                File.WriteAllText(asrFile & ".txt", e_speak_word)

                ' One line per .pcm file, in the order Directory.GetFiles returned them.
                swr.WriteLine(e_speak_word)


                ' Maps this pass onto 50 to 100 using a third of the folder's file count, counting
                ' all files and not only .pcm. With 6 files, _fileIndex 1 gives 50 + 1 / 2 * 50 =
                ' 75 and _fileIndex 2 gives 100, so later files would go past 100, hence the
                ' clamp.
                Dim speechProc As Integer = 50 + _fileIndex / (asrFiles.Length / 3) * 50

                If speechProc > 100 Then
                    speechProc = 100
                End If
                pgbProcessing.Value = speechProc
                tbxProcessing.Text = e_speak_word

                _fileIndex += 1

            End If
        Next

        swr.Close()

        tbxProcessing.Text = "语音识别完成!"
        Dim theSetState As New DelegatePiceToTextState(AddressOf Me.setPtTState)

        ' Me.Invoke runs setPtTState on the thread that owns the form, passing 2.
        Me.Invoke(theSetState, New Object() {2})
    End Function

    ''' <summary>
    ''' In auto mode this builds subtitles from the word-timing files; otherwise it hands over to
    ''' TextToTitle.
    ''' </summary>
    Private Sub TextToTitle2()

        ' Any exception here ends processing with a message and state 0, which frees the busy
        ' check.
        Try

            If cbxMode_Auto.Checked = True Then
                If cbxUILanguage.Checked = True Then
                    tbxProcessing.Text = "开始处理字幕时间轴..."
                Else
                    tbxProcessing.Text = "Start to process the subtitle timeline..."
                End If

                pgbProcessing.Value = 2

                ' Searches the parent of the tbxWav folder for siblings named
                ' <folder>_Time*_LINK.procestext. Their count only sets how many numbered files
                ' are opened below.
                Dim wordFiles() As String = Directory.GetFiles(IO.Path.GetDirectoryName(Trim(tbxWav.Text)), IO.Path.GetFileName(Trim(tbxWav.Text)) & "_Time*_LINK.procestext")

                If wordFiles.Length = 0 Then
                    If cbxUILanguage.Checked = True Then
                        MsgBox("““*\text\””文件夹内没有语音识别txt文本文件，重新开始制作，请不要删除““*\text\””文件夹内的txt文本文件！", , "提示")
                    Else
                        MsgBox("*There is no voice recognized txt text file in the ""* \ text \"" folder. If you want to start the production again, please do not delete the txt text file in the ""* \ text \"" folder!", , "提示")
                    End If
                    Exit Sub
                End If

                ' orderInt numbers title files from 0 across all timing files, so the file names
                ' follow line order.
                Dim orderInt As Integer = 0

                ' Collects finished lines from all timing files, in file order and then line
                ' order.
                Dim wordLineList As New ArrayList

                For m = 0 To wordFiles.Length - 1

                    If wordFiles.Length = 1 Then
                        pgbProcessing.Value = 2
                    Else
                        ' With N files, file m starts at m / N * 100, e.g. file 1 of 4 starts at
                        ' 25.
                        pgbProcessing.Value = m / wordFiles.Length * 100
                    End If

                    ' Files are opened as <wav>_Time0_LINK.procestext to <wav>_Time<N-1>_LINK.procestext,
                    ' where N is the number of those files, so the numbers must have no gaps.
                    Dim sr As StreamReader = New StreamReader(Trim(tbxWav.Text) & "_Time" & CStr(m) & "_LINK.procestext")

                    Dim wordLineListTemp As New ArrayList

                    Dim wordLenght As Integer = 0

                    Dim theProgress As Single

                    Do While True
                        If wordFiles.Length = 1 Then
                            theProgress = 2
                        Else
                            theProgress = m / wordFiles.Length * 100 + 0.1
                        End If

                        If theProgress > 100 Then
                            theProgress = 100
                        End If

                        pgbProcessing.Value = theProgress

                        ' Each word takes three lines: its start time, a line whose first
                        ' character is dropped to give the text, and its end time. A blank or
                        ' missing start line ends the file.
                        Dim line As String = sr.ReadLine

                        If Trim(line) <> "" And line IsNot Nothing Then
                            Dim theWord As struWord
                            theWord.StartTime = line
                            Dim theWordLine As String = sr.ReadLine
                            theWord.Word = Microsoft.VisualBasic.Right(theWordLine, theWordLine.Length - 1)
                            theWord.EndTime = sr.ReadLine()


                            ' A word joins the current line while the running length stays within
                            ' tbxMaxTitleLeng and the word is not one of the six listed
                            ' punctuation marks. With a limit of 10 and 8 characters buffered, a
                            ' 3-character word (11) closes the line and starts the next one.
                            If wordLenght + theWord.Word.Length <= CInt(Trim(tbxMaxTitleLeng.Text)) And Trim(theWord.Word) <> "，" And Trim(theWord.Word) <> "," And Trim(theWord.Word) <> "！" And Trim(theWord.Word) <> "？" And Trim(theWord.Word) <> "?" And Trim(theWord.Word) <> "：" Then
                                wordLenght += theWord.Word.Length
                                wordLineListTemp.Add(theWord)
                            Else
                                If wordLenght > 0 Then

                                    wordLineList.Add(joinWords(wordLineListTemp))

                                    wordLineListTemp.Clear()
                                    wordLenght = 0

                                    ' Punctuation ends the line but is not carried into the next
                                    ' one.
                                    If Trim(theWord.Word) <> "，" And Trim(theWord.Word) <> "," And Trim(theWord.Word) <> "！" And Trim(theWord.Word) <> "？" And Trim(theWord.Word) <> "?" And Trim(theWord.Word) <> "：" Then
                                        wordLineListTemp.Add(theWord)
                                        wordLenght = theWord.Word.Length
                                    End If

                                End If
                            End If
                        Else
                            ' The end of the piece writes the line still buffered, as an
                            ' overflow does.
                            If wordLenght > 0 Then wordLineList.Add(joinWords(wordLineListTemp))
                            Exit Do
                        End If

                    Loop
                    sr.Close()
                Next

                ' This pass adjusts each line's end time; a tbxTitleExLong value of exactly 0.2
                ' leaves the times unchanged.
                For y = 0 To wordLineList.Count - 1
                    Dim wordLine As struWord = wordLineList.Item(y)

                    Dim nextWordLine As struWord

                    If y < wordLineList.Count - 1 Then
                        nextWordLine = wordLineList.Item(y + 1)
                    End If

                    If CSng(tbxTitleExLong.Text) > 0.2 Then

                        If y < wordLineList.Count - 1 Then
                            ' Extends by the amount over 0.2 but never past the next line's start.
                            ' With 0.5, a line ending at 4.0 before one starting at 4.2 ends at
                            ' 4.2, not 4.3.
                            If nextWordLine.StartTime > wordLine.EndTime + (CSng(tbxTitleExLong.Text) - 0.2) Then
                                wordLine.EndTime = wordLine.EndTime + (CSng(tbxTitleExLong.Text) - 0.2)
                            Else
                                wordLine.EndTime = nextWordLine.StartTime
                            End If
                        Else
                            ' The last line has no next line and always gets the full extension.
                            wordLine.EndTime = wordLine.EndTime + (CSng(tbxTitleExLong.Text) - 0.2)
                        End If
                    ElseIf CSng(tbxTitleExLong.Text) < 0.2 Then
                        ' Negative values are reset to 0 in the box, so the shrink is at most 0.2.
                        If CSng(tbxTitleExLong.Text) < 0 Then
                            tbxTitleExLong.Text = "0"
                        End If
                        ' Shrinks by 0.2 minus the setting while the end stays after the start;
                        ' otherwise the line keeps 0.1. With setting 0, start 1.0 and end 1.15,
                        ' the new end 0.95 is not after 1.0, so the end becomes 1.1.
                        If wordLine.StartTime < wordLine.EndTime - (0.2 - CSng(tbxTitleExLong.Text)) Then
                            wordLine.EndTime = wordLine.EndTime - (0.2 - CSng(tbxTitleExLong.Text))
                        Else
                            wordLine.EndTime = wordLine.StartTime + (0.1)
                        End If
                    End If

                    If rdbEdSc.Checked = True Then
                        createTitleFile(Trim(tbxTempleteTitleFile.Text), wordLine.Word, Trim(tbxTitleFolder.Text) & "\" & CStr(orderInt) & ".txt")
                    Else
                        createTitleFile(Trim(tbxTempleteTitleFile.Text), wordLine.Word, Trim(tbxTitleFolder.Text) & "\" & CStr(orderInt) & ".text")
                    End If
                    ' Each line yields a pair named by orderInt: the text file built from the
                    ' template, and a .tdTitle file given the line's start and end.
                    createTitleTimeFile(wordLine.StartTime, wordLine.EndTime, Trim(tbxTitleFolder.Text) & "\" & CStr(orderInt) & ".tdTitle")
                    orderInt = orderInt + 1

                Next


                fl_Time.Waiting(5)

                theTd_TextToTitle_State = 2

                If cbxUILanguage.Checked = True Then
                    tbxProcessing.Text = "字幕时间轴处理完成!"
                Else
                    tbxProcessing.Text = "The subtitle timeline has been processed!"
                End If

                pgbProcessing.Value = 100
                fl_Time.WaitingSeconds(1)
                pgbProcessing.Value = 0
                ' theProcessStep records this step before saveProj writes the project.
                theProcessStep = "TextToTitle2"

                saveProj()


            Else
                TextToTitle()
            End If


        Catch ex As Exception
            theTd_TextToTitle_State = 0
            If cbxUILanguage.Checked = True Then
                MsgBox("字幕时间轴处理失败：" & ex.Message, , "提示")
            Else
                MsgBox("The subtitle timeline processing failed: " & ex.Message, , "提示")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' One title line from the buffered words: the first one's start, their text, the last one's end.
    ''' </summary>
    Private Function joinWords(ByVal wordLineListTemp As ArrayList) As struWord
        Dim theWord As String = ""
        ' Nothing gives the default structure, which is returned unchanged for an empty list; the
        ' caller only passes lists holding at least one word.
        Dim theLine As struWord = Nothing

        For n = 0 To wordLineListTemp.Count - 1
            Dim wordLine As struWord = wordLineListTemp.Item(n)

            If n = 0 Then
                theLine.StartTime = wordLine.StartTime
            End If

            theWord = theWord & wordLine.Word


            ' The start comes from the first word and the end from the last, so for a single word
            ' both come from that word.
            If n = wordLineListTemp.Count - 1 Then
                theLine.EndTime = wordLine.EndTime
                theLine.Word = theWord
            End If
        Next

        Return theLine
    End Function

End Class
