' Builds a second subtitle track from a folder of per-title files, as either a template-based
' .prSc script or an SRT file. For each index from 0 up to the count of .tdTitle files, it reads
' that title's start and end seconds and its text, turns them into one block, and appends the
' blocks in index order. The script path takes one dialogue line from a bundled template once,
' then rewrites a fresh copy of it for each title by replacing text between fixed markers. The SRT
' path formats the seconds as hh:mm:ss,fff. Both write beside the WAV path or the hand-text path,
' depending on auto mode, then open the result and save the project state; when the radio choice
' and the template extension disagree, only a message is shown.
Imports System.IO

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Private Sub TitleToTrack2()

        If cbxUILanguage.Checked = True Then
            tbxProcessing.Text = "字幕轨 2 生成 中. . ."
        Else
            tbxProcessing.Text = "Subtitle Track 2 Generating. . ."
        End If
        ' A small nonzero value shows that work has started before the per-title loop overwrites
        ' it with its own percentage.
        pgbProcessing.Value = 2


        'Here is PopCaption
        If (rdbPrSc.Checked AndAlso IO.File.Exists(Trim(tbxTempleteTitleFile.Text)) AndAlso Strings.Right(Trim(tbxTempleteTitleFile.Text), 5) = ".prSc") Or (rdbEdSc.Checked AndAlso IO.File.Exists(Trim(tbxTempleteTitleFile.Text)) AndAlso Strings.Right(Trim(tbxTempleteTitleFile.Text), 4) = ".edSc") Then
            ' The template path must exist, and its extension must match the selected radio,
            ' before this branch runs; the script itself is still loaded from the bundled
            ' PopCaption.prSc under the application's Templetes folder, not from the chosen
            ' template path.
            Dim objStreamReaderTempleteSc As New StreamReader(Application.StartupPath & "\Templetes\PopCaption.prSc")
            Dim theTempleteSc_All As String = objStreamReaderTempleteSc.ReadToEnd()
            objStreamReaderTempleteSc.Close()

            ' Inserts a "Video File: <rate>" line right after the events Format line; the rate is
            ' read back from exactly this line later, so the literal Format strings used in both
            ' places must stay identical.
            theTempleteSc_All = Replace(theTempleteSc_All, "Format: Start, End, Style, Actor, MarginL, MarginR, MarginV, Effect, Text", "Format: Start, End, Style, Actor, MarginL, MarginR, MarginV, Effect, Text" & vbCr & "Video File: " & Trim(tbxRate.Text) & vbCr, 1, -1, vbBinaryCompare)

            'theDialogue:3,Segment
            Dim theTempleteSc_All_Dialogue3 As String
            ' The first "Dialogue: 3," line, up to the next carriage return, becomes the per-title
            ' block template; at the end this whole segment is swapped for all the generated
            ' blocks.
            theTempleteSc_All_Dialogue3 = "Dialogue: 3," & fl_String.GetBetween(theTempleteSc_All, "Dialogue: 3,", vbCr) & vbCr

            ' Pieces
            Dim theTd_Track_All_Result As String
            theTd_Track_All_Result = ""
            Dim theTd_Track_All_Result_Part As String
            theTd_Track_All_Result_Part = ""


            ' Key here.
            Dim theTd_Track_Files As String()
            ' Only the count of .tdTitle files is used; the files are then opened by index, so
            ' they must be named 0.tdTitle through (n-1).tdTitle.
            theTd_Track_Files = Directory.GetFiles(tbxTitleFolder.Text, "*.tdTitle")

            For x As Integer = 0 To theTd_Track_Files.Length - 1

                ' The division is floating-point, so with 4 files the bar shows 0, 25, 50 and 75;
                ' it reaches 100 only after the loop.
                pgbProcessing.Value = CInt((x / theTd_Track_Files.Length) * 100.0)

                Dim theTimeReader As New StreamReader(Trim(tbxTitleFolder.Text) & "\" & x & ".tdTitle")
                ' The first two lines hold the start and end times in seconds and are converted
                ' implicitly to Single, so a missing or non-numeric line throws here.
                Dim theTitleStart As Single = theTimeReader.ReadLine()

                Dim theTitleEnd As Single = theTimeReader.ReadLine()
                theTimeReader.Close()

                Dim theTitleTextFile As String

                ' Exactly one of these two assignments runs, because the branch's entry condition
                ' already requires the same radio and extension pair.
                If rdbPrSc.Checked = True And Strings.Right(Trim(tbxTempleteTitleFile.Text), 5) = ".prSc" Then
                    theTitleTextFile = Trim(tbxTitleFolder.Text) & "\" & x & ".text"
                End If

                If rdbEdSc.Checked = True And Strings.Right(Trim(tbxTempleteTitleFile.Text), 4) = ".edSc" Then
                    theTitleTextFile = Trim(tbxTitleFolder.Text) & "\" & x & ".txt"
                End If


                ' The New Part to replace
                Dim thePart_To_Replace As String

                thePart_To_Replace = "Dialogue: 3," & fl_String.GetBetween(theTempleteSc_All_Dialogue3, "Dialogue: 3,", ",Default,") & ",Default,"
                ' Each title starts again from the unchanged template segment, so one title's
                ' edits never carry into the next; the leading field is tagged with 10000 + x, for
                ' example 10003 when x = 3.
                theTd_Track_All_Result_Part = Replace(theTempleteSc_All_Dialogue3, thePart_To_Replace, _
                                              "Format: Start, End, Style, Actor, MarginL, MarginR, MarginV, Effect, Text" & vbCr & (10000 + x) & ",,,,,,,,", 1, -1, vbBinaryCompare)

                ' Style
                thePart_To_Replace = "Style: 6," & fl_String.GetBetween(theTd_Track_All_Result_Part, "Style: 6,", ",Arial,140,0,") & ",Arial,140,0,"
                theTd_Track_All_Result_Part = Replace(theTd_Track_All_Result_Part, thePart_To_Replace, _
                                          "Style: 6," & (10000 + x) & ",Arial,140,0,", 1, -1, vbBinaryCompare)

                ' Actor with NTP,,0000,0000,0000,,
                thePart_To_Replace = "NTP,,0000,0000,0000,," & fl_String.GetBetween(theTd_Track_All_Result_Part, "NTP,,0000,0000,0000,,", ",Default,") & ",Default,"
                theTd_Track_All_Result_Part = Replace(theTd_Track_All_Result_Part, thePart_To_Replace, _
                                          ",,,," & (10000 + x) & ",,,,,,,,", 1, -1, vbBinaryCompare)


                ' Make the Texts: it should be different, some have the others don't, need to search and change with judging.
                Dim theTitleName As String


                If rdbPrSc.Checked = True And Strings.Right(Trim(tbxTempleteTitleFile.Text), 5) = ".prSc" Then
                    ' Drop the extension. For example, "D:\T\3.text" becomes "D:\T\3".
                    theTitleName = Strings.Left(theTitleTextFile, theTitleTextFile.Length - 5)
                ElseIf rdbEdSc.Checked = True And Strings.Right(Trim(tbxTempleteTitleFile.Text), 4) = ".edSc" Then
                    theTitleName = Strings.Left(theTitleTextFile, theTitleTextFile.Length - 4)
                End If

                theTitleName = fl_String.GetAfter(theTitleName, "\")

                thePart_To_Replace = "[Script Info]" & fl_String.GetBetween(theTempleteSc_All_Dialogue3, "[Script Info]", "Format: Start, End, Style,") & "Format: Start, End, Style,"
                theTd_Track_All_Result_Part = Replace(theTd_Track_All_Result_Part, thePart_To_Replace, _
                                         "[Script Info]" & theTitleName & "Format: Start, End, Style,", 1, -1, vbBinaryCompare)


                thePart_To_Replace = "[V4+ Styles]" & fl_String.GetBetween(theTd_Track_All_Result_Part, "[V4+ Styles]", "[Events]") & "[Events]"
                ' Replaces everything from the styles section through [Events] with the
                ' "<=Segment=>" marker followed by the title's text file path; the .edSc step
                ' after the loop searches for that same marker.
                theTd_Track_All_Result_Part = Replace(theTd_Track_All_Result_Part, thePart_To_Replace, _
                                         "Dialogue: 3,<=Segment=>" & theTitleTextFile & "[Events]", 1, -1, vbBinaryCompare)

                ' this part from Start.
                Dim theRate As Single = CSng(fl_String.GetBetween(theTempleteSc_All, "Format: Start, End, Style, Actor, MarginL, MarginR, MarginV, Effect, Text" & vbCr & "Video File: ", vbCr))
                'Through functions
                Dim theFrame As Integer = SiSheWuRu(theTitleStart * theRate)
                ' theFrame is the start time in frames: the start seconds times the rate read back
                ' from the inserted Video File line, passed through SiSheWuRu (2.5 s at rate 24
                ' gives 60 before that call). It replaces the field between "Dialogue: 6," and
                ' ",Arial,140,0,".
                thePart_To_Replace = "Dialogue: 6," & fl_String.GetBetween(theTd_Track_All_Result_Part, "Dialogue: 6,", ",Arial,140,0,") & ",Arial,140,0,"
                theTd_Track_All_Result_Part = Replace(theTd_Track_All_Result_Part, thePart_To_Replace, _
                                          "Dialogue: 6," & theFrame & ",Arial,140,0,", 1, -1, vbBinaryCompare)

                'Through functions
                theFrame = SiSheWuRu(theTitleEnd * theRate)
                ' The end frame is computed the same way from the end seconds and goes between
                ' ",Arial,140,0," and ",0000,,".
                thePart_To_Replace = ",Arial,140,0," & fl_String.GetBetween(theTd_Track_All_Result_Part, ",Arial,140,0,", ",0000,,") & ",0000,,"
                theTd_Track_All_Result_Part = Replace(theTd_Track_All_Result_Part, thePart_To_Replace, _
                                          ",Arial,140,0," & theFrame & ",0000,,", 1, -1, vbBinaryCompare)


                ' Blocks are appended in index order, which is the order they take in the output
                ' script.
                theTd_Track_All_Result += theTd_Track_All_Result_Part

            Next


            ' For .edSc templates, a "[[[Title Start.]]]" line is placed before every block,
            ' located through the "<=Segment=>" marker each block carries.
            If Strings.Right(Trim(tbxTempleteTitleFile.Text), 4) = ".edSc" Then
                theTd_Track_All_Result = Replace(theTd_Track_All_Result, "Dialogue: 3,<=Segment=>", vbCr & "[[[Title Start.]]]" & vbCr & "Dialogue: 3,<=Segment=>", 1, -1, vbBinaryCompare)

            End If

            ' Finally, Put them together.
            theTempleteSc_All = Replace(theTempleteSc_All, theTempleteSc_All_Dialogue3, theTd_Track_All_Result, 1, -1, vbBinaryCompare)

            ' Write ScFile
            ' Import Wav:
            If File.Exists(Trim(tbxWav.Text)) AndAlso Strings.Right(Trim(tbxTempleteTitleFile.Text), 5) = ".prSc" Then

                ' Audio data is filled in only for a .prSc template with an existing WAV; the
                ' placeholder audio line, the 555 duration and the 24000/1001 video-file line are
                ' literal strings that must appear in the bundled template exactly as written.
                theTempleteSc_All = Replace(theTempleteSc_All, "Audio File: 当前文件夹/voc.wav", Trim(tbxWav.Text), 1, -1, vbBinaryCompare)

                ' The duration in frames is the length reported through ffprobe times the rate,
                ' truncated by Int; for example, 10.5 s at rate 24 gives 252.
                Dim theDurationFrames As Integer = Int(GetAudioDurationByFfmpegEXEinCMD(Application.StartupPath & "\Ffmpeg\ffprobe.exe", Trim(tbxWav.Text)) * CSng(Trim(tbxRate.Text)))
                theTempleteSc_All = Replace(theTempleteSc_All, "Video Duration: 555", theDurationFrames, 1, -1, vbBinaryCompare)

                ' Make the main VideoFile / rate.
                theTempleteSc_All = Replace(theTempleteSc_All, "Video File: 24000/1001", getFileName_From_TotalPath((Trim(tbxWav.Text)), "\"), 1, -1, vbBinaryCompare)

            Else
                ' Otherwise the whole Audio File line, up to and including its carriage return, is
                ' removed.
                Dim thePart_To_Delete = "Audio File: " & fl_String.GetBetween(theTempleteSc_All, "Audio File: ", Chr(13)) & vbCr
                theTempleteSc_All = Replace(theTempleteSc_All, thePart_To_Delete, "", 1, -1, vbBinaryCompare)
            End If

            ' The script name always ends in .prSc, even for an .edSc template, which matches the
            ' name opened after the branches.
            If cbxMode_Auto.Checked = True Then
                ' Auto mode writes beside tbxWav and manual mode beside tbxTextHand.
                Dim objStreamWriter As New StreamWriter(Trim(tbxWav.Text) & ".Subtitles From Titles.prSc", False, System.Text.Encoding.UTF8)
                objStreamWriter.Write(theTempleteSc_All)
                objStreamWriter.Close()
            Else
                Dim objStreamWriter As New StreamWriter(Trim(tbxTextHand.Text) & ".Subtitles From Titles.prSc", False, System.Text.Encoding.UTF8)
                objStreamWriter.Write(theTempleteSc_All)
                objStreamWriter.Close()
            End If


            '---------------------

            ' [Here is Srt Part]
        ElseIf rdbPrSrt.Checked = True Or VgSrtRadio.Checked = True Or HhSrtRadio.Checked = True Or FcSrtRadio.Checked = True Then


            ' Shared by all four SRT choices; no template is read, only the title folder, and
            ' files are opened as <index>.tdTitle just as in the script path.
            Dim theTextPerTitle As String = ""
            Dim theSrtContent As String = ""

            ' Key here.
            Dim theTd_Track_Files As String()
            theTd_Track_Files = Directory.GetFiles(Trim(tbxTitleFolder.Text), "*.tdTitle")

            For x As Integer = 0 To theTd_Track_Files.Length - 1

                pgbProcessing.Value = CInt((x / theTd_Track_Files.Length) * 100.0)

                Dim theTimeReader As New StreamReader(Trim(tbxTitleFolder.Text) & "\" & x & ".tdTitle")

                Dim theTitleStart As Single = theTimeReader.ReadLine()

                Dim theTitleEnd As Single = theTimeReader.ReadLine()
                theTimeReader.Close()

                'Anyway, just read it one by one.
                Dim theTitleTextFile As String
                ' The SRT formats read each title's text from the per-title title file
                ' "<index>.text" in the title folder, so that file must exist for every index.
                theTitleTextFile = Trim(tbxTitleFolder.Text) & "\" & x & ".text"
                Dim theTextReader As New StreamReader(theTitleTextFile)
                Dim theTitleText As String = theTextReader.ReadToEnd
                theTextReader.Close()

                ' Keeps only the text between "[Events]" and the fixed first-dialogue prefix, and
                ' that text becomes the subtitle body.
                theTitleText = fl_String.GetBetween(theTitleText, "[Events]", "Dialogue: 6,0000:00:00.01,")

                'Time Fun.
                Dim theHour As Integer = Int(theTitleStart / 3600.0F)
                ' Worked example for 3725.5 s: the hour is 1, giving "01"; the minute is Int(125.5
                ' / 60) = 2, giving "02"; the seconds are 5.5, which becomes "5.500", then
                ' "05.500", then "05,500", for 01:02:05,500.
                Dim theHourStr As String = CStr(theHour)
                ' Check theHourStr,
                If theHour < 10 Then theHourStr = "0" & theHourStr
                Dim theMinute As Integer = Int((theTitleStart - theHour * 3600) / 60.0F)
                Dim theMinuteStr As String = CStr(theMinute)
                ' Check theMinuteStr,
                If theMinute < 10 Then theMinuteStr = "0" & theMinuteStr
                Dim theSec As Single = theTitleStart - theHour * 3600 - theMinute * 60
                Dim theSecStr As String = Format(theSec, "0.000")
                If theSec < 10.0 Then theSecStr = "0" & theSecStr
                ' Left 6 keeps at most the "ss.fff" form after padding.
                theSecStr = Strings.Left(theSecStr, 6)

                ' Now
                theSecStr = Replace(theSecStr, ".", ",")
                ' SRT needs a comma before the milliseconds, which is why the period is swapped
                ' just above.
                Dim theSrtContentHead As String = theHourStr & ":" & theMinuteStr & ":" & theSecStr

                ' Time Fun.
                theHour = Int(theTitleEnd / 3600.0F)
                ' The end time goes through the same steps, so any change to the start formatting
                ' must be mirrored here.
                theHourStr = CStr(theHour)
                ' Check theHourStr,
                If theHour < 10 Then theHourStr = "0" & theHourStr
                theMinute = Int((theTitleEnd - theHour * 3600) / 60.0F)
                theMinuteStr = CStr(theMinute)
                ' Check theMinuteStr,
                If theMinute < 10 Then theMinuteStr = "0" & theMinuteStr
                theSec = theTitleEnd - theHour * 3600 - theMinute * 60
                theSecStr = Format(theSec, "0.000")
                If theSec < 10.0 Then theSecStr = "0" & theSecStr
                theSecStr = Strings.Left(theSecStr, 6)

                ' Now
                theSecStr = Replace(theSecStr, ".", ",")
                Dim theSrtContentTail As String = theHourStr & ":" & theMinuteStr & ":" & theSecStr

                ' SRT cue numbers start at 1 while file indices start at 0, and each cue ends with
                ' a blank line.
                theTextPerTitle = CStr(x + 1) & Environment.NewLine & theSrtContentHead & " --> " & theSrtContentTail & Environment.NewLine & theTitleText & Environment.NewLine & Environment.NewLine
                theSrtContent = theSrtContent & theTextPerTitle

            Next


            ' Write SrtFile
            If cbxMode_Auto.Checked = True Then
                ' Follows the same naming rule as the script path, but with the "(Srt).srt"
                ' suffix.
                Dim objStreamWriter As New StreamWriter(Trim(tbxWav.Text) & ".Subtitles From Titles(Srt).srt", False, System.Text.Encoding.UTF8)
                objStreamWriter.Write(theSrtContent)
                objStreamWriter.Close()
            Else
                Dim objStreamWriter As New StreamWriter(Trim(tbxTextHand.Text) & ".Subtitles From Titles(Srt).srt", False, System.Text.Encoding.UTF8)
                objStreamWriter.Write(theSrtContent)
                objStreamWriter.Close()
            End If
        Else
            ' Sc needs Templete
            If (rdbPrSc.Checked = True Or rdbEdSc.Checked = True) And File.Exists(Trim(tbxTempleteTitleFile.Text)) = False Then
                ' A missing template is checked first, so the extension-mismatch messages below
                ' appear only for a file that exists; if no condition holds, nothing is shown and
                ' nothing is written.
                If cbxUILanguage.Checked = True Then
                    MsgBox("模板文件不存在：", MsgBoxStyle.OkOnly, "confirm you want to Open Clone Setting Form")
                Else
                    MsgBox("The Templates File is not FOUND: ", MsgBoxStyle.OkOnly, "confirm you want to Open Clone Setting Form")
                End If
            ElseIf rdbPrSc.Checked = True AndAlso (Strings.Right(Trim(tbxTempleteTitleFile.Text), 4) = ".edSc") Then
                If cbxUILanguage.Checked = True Then
                    MsgBox("只支持标题轨生成 prSc" & vbCr & "但是模板文件为.edSc" & vbCrLf & "请到设置里 Set 克隆模板." & vbCrLf & "只克隆 .prSc 文件，不要克隆edSc文件" & vbCr & "Click Yes to open the Clone Setting.", MsgBoxStyle.OkOnly, "confirm you want to Open Clone Setting Form")
                Else
                    MsgBox("Only Support Popcaption Generate .prSc When Titles Generating." & vbCrLf & "The Templates is .edsc" & vbCr & "Please Clone Your Templates to THE ONE WITH .prSc" & vbCr & "Click Yes to open the Clone Setting Form", MsgBoxStyle.OkOnly, "confirm you want to Open Clone Setting Form")
                End If
            ElseIf rdbEdSc.Checked = True AndAlso (Strings.Right(Trim(tbxTempleteTitleFile.Text), 5) = ".prSc") Then
                If cbxUILanguage.Checked = True Then
                    MsgBox("只支持生成 edSc" & vbCr & "但是模板文件为.prSc" & vbCr & "请到设置里 Set 克隆模板." & vbCrLf & "只克隆 .edSc 文件，不要克隆prSc文件" & vbCr & "Click Yes to open the Clone Setting.", MsgBoxStyle.OkOnly, "confirm you want to Open Clone Setting Form")
                Else
                    MsgBox("Only Support Popcaption Generate .edSc" & vbCrLf & "The Templates is .prsc" & vbCr & "Please Clone Your Templates to THE ONE WITH .edSc" & vbCr & "Click Yes to open Clone Setting Form", MsgBoxStyle.OkOnly, "confirm you want to Open Clone Setting Form")
                End If
            End If

            '[Here ends]
        End If

        '--------------

        If cbxMode_Auto.Checked = True Then
            ' This runs after every branch, including the one that only shows a message, and the
            ' suffix is chosen from the radios alone, so it must match the names written above.
            System.Diagnostics.Process.Start(Trim(tbxWav.Text) & If(rdbPrSc.Checked Or rdbEdSc.Checked, ".Subtitles From Titles.prSc", ".Subtitles From Titles(Srt).srt"))
        Else
            System.Diagnostics.Process.Start(Trim(tbxTextHand.Text) & If(rdbPrSc.Checked Or rdbEdSc.Checked, ".Subtitles From Titles.prSc", ".Subtitles From Titles(Srt).srt"))
        End If


        ' These pauses keep the finished state visible before the bar resets to 0.
        Call fl_Time.Waiting(5.0)
        pgbProcessing.Value = 100


        If cbxUILanguage.Checked = True Then
            tbxProcessing.Text = "Congratulations !"
        Else
            tbxProcessing.Text = "Congratulations ! "
        End If

        Call fl_Time.WaitingSeconds(2)
        pgbProcessing.Value = 0
        ' Finally, Save Project
        theTd_TitleToTrack_State = 2
        ' The project is saved with step "TitleToTrack" and state 2; only afterwards does the
        ' in-memory step become "TitleToTrack2", so the saved file keeps the earlier value.
        theProcessStep = "TitleToTrack"
        Call saveProj()

        theProcessStep = "TitleToTrack2"

    End Sub


End Class
