' Turns a paragraph text file into one numbered subtitle file per entry, each with a matching
' timing file. TextToTitle reads the text, splits it, optionally normalises each entry, and stamps
' each one into a tag-delimited template. It then reads the files back and gives each a start and
' end time that runs on from the previous entry. The form's checkboxes and radio buttons pick the
' encoding, the split character, the separator style and the output extension. At the end it sets
' the step state and saves the project.
Imports System.IO
Imports System.Text
Imports System.Management

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Forces the paragraph file to be read as UTF-8, overriding the detected encoding.
    ''' </summary>
    Friend WithEvents cbxUseUTF8 As System.Windows.Forms.CheckBox

#Region "1、TextToTitle"
    ''' <summary>
    ''' Runs the whole conversion on the UI thread; any exception from reading, writing or the
    ''' helpers is caught at the bottom and shown in a message box, and the step state is not
    ''' updated.
    ''' </summary>
    Private Sub TextToTitle()

        Try
            If cbxUILanguage.Checked = True Then
                tbxProcessing.Text = "--- Step - 1, 開始将##段落关系表转换为##标题文件 ---"
            Else
                tbxProcessing.Text = "--- Step - 1, 开始将##段落关系表转换为##标题文件 ---"
            End If

            pgbProcessing.Value = 2

            ' A missing paragraph file ends the step before any folder is created or any file is
            ' written.
            If File.Exists(Trim(tbxTextHand.Text)) = False Then
                If cbxUILanguage.Checked = True Then
                    MsgBox("## - Altavia,  The corresponding ## text paragraph relationship file is not linked. The operation is interrupted!!", MsgBoxStyle.OkOnly, "Warning !!")
                Else
                    MsgBox("## - Altavia,  对应的##段落关系表文件未链接，操作中断！！", MsgBoxStyle.OkOnly, "Warning !!")
                End If
                Exit Sub
            End If

            ' Markers that the normalisation below turns into the chosen separator, before the
            ' extra markers of the next array are handled.
            Dim SpaceChr() As String = {"(", ")", "**", "##", "【", "】"}
            ' Besides the same marker again, this covers ellipses, curly and single quotes,
            ' doubled tildes and backticks, so none of them appear in the subtitle text.
            Dim SpaceChrForTextHand() As String = {"##", "。。。。。。", "......", ChrW(&H201C), ChrW(&H201D), "‘", "’", "~~", "`"}

            Dim d As Integer
            d = 0

            Dim theTotalFiles() As String
            ' Throws into the outer Catch if the folder does not exist; a folder with no files is
            ' used as it stands.
            theTotalFiles = Directory.GetFiles(tbxTitleFolder.Text)

            ' An existing folder with files is never overwritten: a new sibling folder is made and
            ' becomes the output folder for the rest of the step.
            If theTotalFiles.Length > 0 Then
                Dim theFolder_Title As String

                If cbxUILanguage.Checked = True Then
                    ' Keeps the text before the trailing part the helper returns, then appends a
                    ' suffix that depends on the UI language.
                    theFolder_Title = Strings.Left(tbxTitleFolder.Text, Len(tbxTitleFolder.Text) - Len(Publics.getFileName_From_TotalPath(tbxTitleFolder.Text, "\"))) + "##W"
                Else
                    theFolder_Title = Strings.Left(tbxTitleFolder.Text, Len(tbxTitleFolder.Text) - Len(Publics.getFileName_From_TotalPath(tbxTitleFolder.Text, "\"))) + "##"
                End If

                Dim l As Integer
                l = 1

                Dim theTemp_folder1 As String
                theTemp_folder1 = ""

                ' Probes numbered names from 1 upward; if folders ending in 1 and 2 exist, folder
                ' 3 is created.
                Do
                    theTemp_folder1 = theFolder_Title + CStr(l)

                    If Directory.Exists(theTemp_folder1) = True Then
                        l = l + 1
                    Else
                        Exit Do
                    End If
                Loop

                My.Computer.FileSystem.CreateDirectory(theTemp_folder1)
                tbxTitleFolder.Text = theTemp_folder1
            End If

            Dim readingStream_target_txt_encoding As System.Text.Encoding = fl_GetFileEncoding.GetFileEncoding(tbxTextHand.Text)

            ' The UTF-8 override wins over detection, so a file the detector misreads can still be
            ' decoded.
            If cbxUseUTF8.Checked = True Then
                readingStream_target_txt_encoding = System.Text.Encoding.UTF8
            End If

            Dim readingStream_target_txtFile As New StreamReader(tbxTextHand.Text, readingStream_target_txt_encoding)
            Dim theSrAll As String = readingStream_target_txtFile.ReadToEnd()
            readingStream_target_txtFile.Close()

            Dim ar_Mix As New ArrayList

            ' In space mode the list splits on spaces and any 、 left inside an entry becomes a
            ' marker; in the other mode 、 is the split character. Both modes strip underscores.
            If cbxSplit_Space.Checked = True Then
                ar_Mix = Publics.SplitChineseAndEnglishWithAnyChr(theSrAll, " ", "")
                For d = 0 To ar_Mix.Count - 1
                    ar_Mix(d) = Replace(ar_Mix(d), "、", "##")
                    ar_Mix(d) = Replace(ar_Mix(d), "_", "")
                Next
            Else
                ar_Mix = Publics.SplitChineseAndEnglishWithAnyChr(theSrAll, "、", Nothing)
                For d = 0 To ar_Mix.Count - 1
                    ar_Mix(d) = Replace(ar_Mix(d), "_", "")
                Next
            End If

            ' Entries that are empty or only whitespace are dropped here, so output numbering
            ' counts only real entries.
            Dim ar_Mix_Purify As New ArrayList

            For Each element As String In ar_Mix
                If Trim(element) <> "" Then
                    ar_Mix_Purify.Add(element)
                End If
            Next

            ' When cbxInst_No is checked, entries keep their raw punctuation. Otherwise
            ' cbxInst_Total chooses between joining fragments with spaces or with 、.
            If cbxInst_No.Checked = False Then
                If cbxInst_Total.Checked = True Then
                    For d = 0 To ar_Mix_Purify.Count - 1
                        ' The literal phrase and every marker become a single space, and the
                        ' result is trimmed after each marker is replaced.
                        ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), "paglumang rin tayo niyan", " ")
                        ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), "  ", " ")

                        For k = 0 To SpaceChr.Length - 1
                            ar_Mix_Purify(d) = Trim(Replace(ar_Mix_Purify(d), SpaceChr(k), " "))
                        Next

                        ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), ChrW(&H201C), " ")
                        ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), ChrW(&H201D), " ")

                        For k = 0 To SpaceChrForTextHand.Length - 1
                            ar_Mix_Purify(d) = Trim(Replace(ar_Mix_Purify(d), SpaceChrForTextHand(k), " "))
                        Next

                        ' One Replace pass only halves runs of spaces, so it repeats until the
                        ' length stops changing: four spaces become two, then one, and the third
                        ' pass leaves the length the same and exits.
                        Do
                            Dim theLengthBefore = ar_Mix_Purify(d).ToString.Length
                            ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), "  ", " ")

                            If theLengthBefore = ar_Mix_Purify(d).ToString.Length Then
                                Exit Do
                            End If
                        Loop
                        ar_Mix_Purify(d) = Trim(ar_Mix_Purify(d))
                    Next
                Else
                    ' Same normalisation as above, but the separator is 、 and doubled 、 runs are
                    ' collapsed the same way.
                    For d = 0 To ar_Mix_Purify.Count - 1
                        ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), "paglumang rin tayo niyan", "、")
                        ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), "、、", "、")

                        For k = 0 To SpaceChr.Length - 1
                            ar_Mix_Purify(d) = Trim(Replace(ar_Mix_Purify(d), SpaceChr(k), "、"))
                        Next
                        ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), ChrW(&H201C), "、")
                        ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), ChrW(&H201D), "、")

                        For k = 0 To SpaceChrForTextHand.Length - 1
                            ar_Mix_Purify(d) = Trim(Replace(ar_Mix_Purify(d), SpaceChrForTextHand(k), "、"))
                        Next

                        Do
                            Dim theLengthBefore = ar_Mix_Purify(d).ToString.Length
                            ar_Mix_Purify(d) = Replace(ar_Mix_Purify(d), "、、", "、")
                            Dim theLengthAfter = ar_Mix_Purify(d).ToString.Length

                            Try
                                If theLengthBefore = theLengthAfter Then
                                    Exit Do
                                End If

                            Catch ex As Exception
                                Exit Do
                            End Try

                        Loop

                        ar_Mix_Purify(d) = Trim(ar_Mix_Purify(d))
                    Next
                End If
            End If

            Dim readingStream_templeteTitleFile As StreamReader
            Dim theTempleteTitleAll As String

            ' Only a path ending in .text counts as a template; anything else falls back to
            ' Title.text in the application's startup folder.
            If Microsoft.VisualBasic.Right(tbxTempleteTitleFile.Text, 5) = ".text" Then
                readingStream_templeteTitleFile = New StreamReader(tbxTempleteTitleFile.Text, fl_GetFileEncoding.GetFileEncoding(tbxTempleteTitleFile.Text))
                theTempleteTitleAll = readingStream_templeteTitleFile.ReadToEnd()
                readingStream_templeteTitleFile.Close()
            Else
                readingStream_templeteTitleFile = New StreamReader(Application.StartupPath + "\Title.text", fl_GetFileEncoding.GetFileEncoding(Application.StartupPath + "\Title.text"))
                theTempleteTitleAll = readingStream_templeteTitleFile.ReadToEnd()
                readingStream_templeteTitleFile.Close()
            End If

            Dim replaceSubTitle As String
            Dim replaceTitle As String
            ' The current contents of the two template tags rebuild the exact tagged spans that
            ' the Replace calls below swap out.
            replaceSubTitle = fl_String.GetBetween(theTempleteTitleAll, "<字幕条目>", "</字幕条目>")
            replaceTitle = fl_String.GetBetween(theTempleteTitleAll, "<title展示项>", "</title展示项>")

            Dim instance_Number As Integer = 0

            For d = 0 To ar_Mix_Purify.Count - 1
                If Trim(ar_Mix_Purify(d)) <> "" Then
                    Dim afterFileAll As String
                    ' Every occurrence of the subtitle span gets the entry text, and the display
                    ' tag gets the entry length plus one; a 12-character entry writes 13.
                    afterFileAll = Replace(theTempleteTitleAll, "<字幕条目>" + replaceSubTitle + "</字幕条目>", "<字幕条目>" + ar_Mix_Purify(d).ToString + "</字幕条目>", 1, -1, CompareMethod.Binary)
                    afterFileAll = Replace(afterFileAll, "<title展示项>" + replaceTitle + "</title展示项>", "<title展示项>" + (Len(ar_Mix_Purify(d)) + 1).ToString + "</title展示项>", 1, -1, CompareMethod.Binary)

                    Dim afterFileName As String
                    ' Files are numbered 0, 1, 2 and so on with no gaps, because instance_Number
                    ' only increases for non-blank entries.
                    afterFileName = tbxTitleFolder.Text + "\" + instance_Number.ToString + ".text"

                    Dim writingStream_after As New System.IO.StreamWriter(afterFileName, False, System.Text.Encoding.Unicode)
                    writingStream_after.Write(afterFileAll)
                    writingStream_after.Close()

                    ' With rdbEdSc checked, createTitleFile writes a .txt beside the .text file;
                    ' otherwise it is given the same .text path that was just written.
                    If rdbEdSc.Checked = True Then
                        createTitleFile(Trim(tbxTempleteTitleFile.Text), Trim(ar_Mix_Purify(d)), Trim(tbxTitleFolder.Text) + "\" + instance_Number.ToString + ".txt")
                    Else
                        createTitleFile(Trim(tbxTempleteTitleFile.Text), Trim(ar_Mix_Purify(d)), Trim(tbxTitleFolder.Text) + "\" + instance_Number.ToString + ".text")
                    End If

                    instance_Number = instance_Number + 1
                End If

                tbxProcessing.Text = "--- Step - 1, 正在将##段落关系表转换为##标题文件，请等待... ---"

                ' Maps the loop index onto 0 to 100; with five entries, index 2 gives 50. A single
                ' entry would divide by zero, so it is set to 100 directly.
                If ar_Mix_Purify.Count > 1 Then
                    pgbProcessing.Value = (d / (ar_Mix_Purify.Count - 1)) * 100
                Else
                    pgbProcessing.Value = 100
                End If
            Next

            ' Only the count of listed files is used. Each file is then opened by its index-based
            ' name, which relies on the consecutive numbering written above.
            Dim theTitleStr() As String
            If rdbEdSc.Checked = True Then
                theTitleStr = Directory.GetFiles(Trim(tbxTitleFolder.Text), "*.txt")
            Else
                theTitleStr = Directory.GetFiles(Trim(tbxTitleFolder.Text), "*.text")
            End If

            Dim accumulate_Step1 As Single
            accumulate_Step1 = 0

            For b = 0 To theTitleStr.Length - 1
                Dim theTemp_File_Content As String

                If rdbEdSc.Checked = True Then
                    readingStream_templeteTitleFile = New StreamReader(Trim(tbxTitleFolder.Text) + "\" + b.ToString + ".txt")
                    theTempleteTitleAll = readingStream_templeteTitleFile.ReadToEnd()
                    ' The .txt output is read through a different tag than the .text output, so
                    ' the character count comes from whichever format was produced.
                    theTemp_File_Content = fl_String.GetBetween(theTempleteTitleAll, "<字幕in谷歌视频条目>", "</字幕in谷歌视频条目>")
                    readingStream_templeteTitleFile.Close()
                Else
                    readingStream_templeteTitleFile = New StreamReader(Trim(tbxTitleFolder.Text) + "\" + b.ToString + ".text")
                    theTempleteTitleAll = readingStream_templeteTitleFile.ReadToEnd()
                    theTemp_File_Content = fl_String.GetBetween(theTempleteTitleAll, "<字幕条目>", "</字幕条目>")
                    readingStream_templeteTitleFile.Close()
                End If

                Dim theTempCharCount As Single
                theTempCharCount = theTemp_File_Content.Length

                Dim begime_string As String
                ' Each entry starts 0.1 after the previous one ends and lasts its character count
                ' divided by 3.666. An 11-character first entry runs from 0.1 to about 3.1005, and
                ' the next starts near 3.2005.
                begime_string = CStr(accumulate_Step1 + 0.1)

                Dim end_time_string As String
                end_time_string = CStr(CDbl(begime_string) + (theTempCharCount / 3.666))

                ' The running total is a Single, so small rounding errors can build up across many
                ' entries.
                accumulate_Step1 = accumulate_Step1 + 0.1 + (theTempCharCount / 3.666)
                createTitleTimeFile(begime_string, end_time_string, Trim(tbxTitleFolder.Text) + "\" + b.ToString + ".tdTitle")
            Next

            ' Pauses before the completion message; the units of this helper are not given here.
            fl_Time.Waiting(5)

            pgbProcessing.Value = 100

            If cbxUILanguage.Checked = True Then
                tbxProcessing.Text = "==== 星星之火，深夜台系 Programmed by Sample Author，Global Open Source，Thanks, 麻烦留点信息 ===="
            Else
                tbxProcessing.Text = "^^^^ 星星之火，深夜台系 Programmed by Sample Author，Global Open Source，Thanks, 麻烦留点信息 ^^^^"
            End If

            fl_Time.WaitingSeconds(2)
            pgbProcessing.Value = 0

            ' Records step 1 as finished and saves the project, so that later steps see the new
            ' state.
            theTd_TextToTitle0_State = 2

            theProcessStep = "I have completed Step-1，TextToTitle"
            saveProj()

        Catch ex As Exception
            ' The failure message follows the UI language checkbox and includes the exception
            ' text.
            If cbxUILanguage.Checked = True Then
                MsgBox("字幕生成失败：" & ex.Message, , "提示")
            Else
                MsgBox("Title creation failed: " & ex.Message, , "提示")
            End If
        End Try

    End Sub
#End Region
End Class
