' Turns a recording that is already cut into numbered .m4a segments into text through a web
' service, showing progress as it goes. PiceToText2 uploads each segment, polls for its
' transcript, writes a .procestext file of timed words next to the segment, deletes the segment
' audio, and finally joins every word into the output file. showText loops over those same
' .procestext files and shows their text until theTd_PiceToText_State is 2, which PiceToText2 sets
' only at its end. Both use the flag, the progress bar and tbxProcessing, and both retry when the
' other holds a file open. The three string tests at the end check the characters a string
' contains.
Imports System.IO
Imports RestSharp
Imports System.Text.RegularExpressions
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Expects tbxWav to name the source recording and its _Time&lt;i&gt;_LINK segment files to sit
    ''' beside it. The account fields theUserMail, useType, theHardwareID and theManey go to or come
    ''' from the server.
    ''' </summary>
    Private Function PiceToText2()
        ' The pieces that SplitAudioToPice2 cut, <wav>_Time<i>_LINK.m4a, each with its start time in
        ' <wav>_Time<i>_LINK.txt; they are read by index 0, 1, 2, …
        Dim theFileS() As String = IO.Directory.GetFiles(IO.Path.GetDirectoryName(Trim(tbxWav.Text)), IO.Path.GetFileName(Trim(tbxWav.Text)) & "_Time*_LINK.m4a")

        ' ia counts finished segments and feeds the progress bar.
        Dim ia As Integer = 0

        If cbxUILanguage.Checked = True Then
            tbxProcessing.Text = "正在转换文字..."
        Else
            tbxProcessing.Text = "Voice to Text Converting..."
        End If

        ' The thread starts before any segment is sent, so it runs while the loop below writes
        ' .procestext files.
        Dim theShowTextThread As System.Threading.Thread
        theShowTextThread = New System.Threading.Thread(AddressOf InvokeShowText)
        theShowTextThread.Start()

        Dim stw As StreamWriter

        ' The loop count comes from the file search, but names are rebuilt from i, so segment
        ' indexes must run from 0 with no gaps.
        For i As Integer = 0 To theFileS.Length - 1
            ' Segment i uses its _LINK.m4a for audio, _LINK.txt for its start offset and
            ' _LINK.procestext for its word timings.
            Dim theWavfn As String = Trim(tbxWav.Text) & "_Time" & CStr(i) & "_LINK.m4a"

            '这一段向服务器中传送wav音频文件,传的是WAV分段文件
            Dim client As RestClient
            Dim request As IRestRequest
            Dim theConverted As Boolean = False
            Dim theUploads As Integer = 0
            ' theConverted becomes True only after a transcript is parsed; a polling timeout leaves
            ' it False, so the same segment is uploaded again, three times at most; then the run
            ' ends as a failed conversion and the segment's audio stays for the next one.
            While theConverted = False
                theUploads += 1
                If theUploads > 3 Then
                    If cbxUILanguage.Checked = True Then
                        MsgBox("转换失败，请稍后再试!", vbOKOnly, "注意")
                    Else
                        MsgBox("Convert failed, please try again later!", vbOKOnly, "注意")
                    End If
                    ' Exit For leaves the segment loop at once, so the combined output is still
                    ' written from whatever .procestext files already exist.
                    Exit For
                End If
                client = New RestClient
                ' Sends the segment with the account fields. Only the exact reply string checked
                ' below counts as accepted.
                request = New RestRequest(theRootURL & "/php/baidu/baidu_pice_pictocn_3.php", Method.POST)
                request.AddHeader("Content-Type", "audio/wav")
                request.AddParameter("username", Trim(theUserMail))
                request.AddParameter("UseType", Trim(useType))
                request.AddParameter("HardWareID", theHardwareID)
                request.AddParameter("PCVer", "3.0.0")

                ' The timeout is in milliseconds, so this is 150 seconds per request.
                client.Timeout = 150000
                request.AddFile("file", theWavfn)
                Dim res As IRestResponse = client.Execute(request)
                Dim theRtn As String = res.Content
                If theRtn = "通过" Then

                    ' The poll reuses the same client and asks for the text by user and hardware
                    ' ID, not by segment.
                    request = New RestRequest(theRootURL & "/php/baidu/baidu_get_pice_text_3.php", Method.GET)
                    request.AddParameter("username", theUserMail)
                    request.AddParameter("HardWareID", theHardwareID)

                    client.Timeout = 150000
                    Dim atTime As Integer = 0
                    While theConverted = False
                        res = client.Execute(request)
                        theRtn = res.Content
                        ' Any reply other than the "none yet" string is taken as the finished
                        ' transcript for this segment.
                        If theRtn <> "没有" Then
                            Dim theStartReader As New StreamReader(Microsoft.VisualBasic.Left(theWavfn, theWavfn.Length - 4) & ".txt")
                            ' The .txt file holds the segment's start in seconds, and it is added
                            ' to every word time so the times run across the whole recording.
                            Dim thePieceStart As Single = theStartReader.ReadToEnd
                            theStartReader.Close()

                            ' The raw reply is kept in the temp folder as TranWav<i>.txt,
                            ' replacing any earlier file of that name.
                            Dim stw3 As New StreamWriter(IO.Path.Combine(IO.Path.GetTempPath(), "TranWav" & i & ".txt"))
                            stw3.Write(theRtn)
                            stw3.Close()

                            '这一段把时间占位到语音识别后的词句上
                            Dim atWordS As ArrayList
                            ' Each result in the reply follows the success marker. Parts are read
                            ' from index 1, so the text before the first marker is ignored.
                            atWordS = Publics.Split_With_Str(theRtn, """err_msg"":" & Chr(34) & "success." & Chr(34) & ",""sn""")
                            Dim theFileName As String = Microsoft.VisualBasic.Left(theWavfn, theWavfn.Length - 4)

                            Dim theWords(0) As struWord
                            For kp As Integer = 1 To atWordS.Count - 1
                                Dim thePart As String = atWordS.Item(kp)
                                Dim rt4 As New Regex("result.\[" & Chr(34) & ".+")
                                Dim m4 As MatchCollection
                                m4 = rt4.Matches(thePart)

                                ' thePieceEnd is taken from the first match of the result["
                                ' pattern. It uses the same hundredths of a second as the word
                                ' times and closes the last word of this part.
                                Dim thePieceEnd As Integer = Int(fl_String.GetAfter(m4.Item(0).Value, "startl"))

                                Dim rt As New Regex("startl\d+")
                                Dim m As MatchCollection
                                m = rt.Matches(thePart)

                                ' The words are the pieces between a dot and a double quote. Their
                                ' count must not exceed the startl matches minus one, since each
                                ' word reads match ij+1.
                                Dim theWordSt As ArrayList = fl_String.getBetweens(thePart, ".", Chr(34))

                                If theWordSt.Count > 0 Then
                                    Dim theFirstSlot As Integer = theWords.Length
                                    ' The array starts with one empty slot, so the first batch of
                                    ' words overwrites slot 0 instead of following it. For
                                    ' example, 3 words give slots 0–2, and 2 more then give slots
                                    ' 3–4; a first batch of one word fills slot 0.
                                    If theFirstSlot = 1 AndAlso theWords(0).Word Is Nothing Then
                                        theFirstSlot = 0
                                    End If
                                    ReDim Preserve theWords(theFirstSlot + theWordSt.Count - 1)
                                    For ij As Integer = 0 To theWordSt.Count - 1
                                        Dim theWord As struWord
                                        theWord.Word = vbTab & theWordSt.Item(ij)
                                        ' Match 0 (the piece's end) is skipped, so word ij takes its
                                        ' time from match ij+1. For example, 250 with a 12.5 s offset gives
                                        ' 15.0 s.
                                        theWord.StartTime = CSng(Int(fl_String.GetAfter(m.Item(ij + 1).Value, "startl"))) / 100 + thePieceStart

                                        If ij < theWordSt.Count - 1 Then
                                            ' A word ends where the next word starts. For example,
                                            ' a next match of 310 with a 12.5 s offset gives an
                                            ' end of 15.6 s.
                                            theWord.EndTime = CSng(Int(fl_String.GetAfter(m.Item(ij + 2).Value, "startl"))) / 100 + thePieceStart
                                        Else
                                            theWord.EndTime = thePieceEnd / 100.0F + thePieceStart
                                        End If

                                        theWords(theFirstSlot + ij) = theWord
                                    Next ij
                                End If
                            Next kp
                            Dim stw2 As StreamWriter

                            ' showText reads these files on another thread, and while it holds one
                            ' open the writer cannot be created. This loop waits and retries with
                            ' no limit.
                            While 1 = 1
                                Try
                                    stw2 = New StreamWriter(theFileName & ".procestext")
                                Catch ex As Exception
                                    Call fl_Time.Waiting(1)
                                    Continue While
                                End Try
                                Exit While
                            End While


                            ' Times are tidied in order before writing. A start of 0, or one
                            ' before the previous end, moves to the previous end. For example, a
                            ' previous end of 15.0 and a start of 14.8 give 15.0. Word 0 is left
                            ' as it is.
                            For pi As Integer = 0 To theWords.Length - 1
                                If pi > 0 Then
                                    If theWords(pi).StartTime = 0 Then
                                        theWords(pi).StartTime = theWords(pi - 1).EndTime
                                    End If
                                    If theWords(pi).StartTime < theWords(pi - 1).EndTime Then
                                        theWords(pi).StartTime = theWords(pi - 1).EndTime
                                    End If

                                    Dim orPID1 As Integer = InStr(theWords(pi).Word, theProduct)
                                    Dim orPID2 As Integer = InStr(theWords(pi).Word, theProductUrl)
                                    Dim orPID3 As Integer = InStr(theWords(pi).Word, theProductRealUrl)
                                    Dim orPID4 As Integer = InStr(theWords(pi).Word, thePorductUrlsHead)
                                    Dim orPID5 As Integer = InStr(theWords(pi).Word, theWentiUrl)
                                    Dim orPID6 As Integer = InStr(theWords(pi).Word, theAddInfoUrl)

                                    ' Words with none of the product or URL strings get at least
                                    ' 0.2 s. For example, a start and end of 15.0 become 15.0 to
                                    ' 15.2. Words that contain one only have their end raised to
                                    ' their start.
                                    If orPID1 = 0 AndAlso
                                       orPID3 = 0 AndAlso orPID5 = 0 AndAlso
                                       orPID2 = 0 AndAlso orPID4 = 0 AndAlso orPID6 = 0 Then
                                        If theWords(pi).EndTime <= theWords(pi).StartTime Then
                                            theWords(pi).EndTime = theWords(pi).StartTime + 0.2
                                        End If
                                    Else
                                        If theWords(pi).EndTime < theWords(pi).StartTime Then
                                            theWords(pi).EndTime = theWords(pi).StartTime
                                        End If
                                    End If
                                End If

                                ' Each word takes three lines: start, word, end. The leading tab
                                ' on the word line is what the readers in this file use to tell
                                ' words from times.
                                stw2.WriteLine(theWords(pi).StartTime)
                                stw2.WriteLine(theWords(pi).Word)
                                stw2.WriteLine(theWords(pi).EndTime)
                            Next pi
                            stw2.Close()

                            ' Setting this ends both the polling loop and the upload loop for the
                            ' segment.
                            theConverted = True
                        Else
                            ' Each empty poll waits 3 seconds. atTime passes 60 after the 21st
                            ' empty poll, 63 seconds in all, and the outer loop then uploads the
                            ' segment again.
                            fl_Time.WaitingSeconds(3)
                            atTime = atTime + 3
                            If atTime > 60 Then Exit While '线程只在60秒转换不完后再找，三次都不能完成再放到下一次转换
                        End If
                    End While

                    '转换一个图片后，扣费，并把费用提示出来
                    If useType = "必须续费" Then
                        ' The balance drops by 0.225 per accepted upload, the label shows it to
                        ' two decimals, and the server is told of the charge.
                        theManey = theManey - 0.225
                        My.Forms.frmAcount.lblManey.Text = Math.Round(theManey, 2) & " W⁄*㎡"
                        request = New RestRequest(theRootURL & "/php/baidu/baidu_pice_pay_3.php", Method.GET)
                        request.AddParameter("username", theUserMail)
                        request.AddParameter("HardWareID", theHardwareID)
                        client.Timeout = 150000
                        res = client.Execute(request)
                    End If
                Else
                    ' A rejected upload stops all later segments. The message depends on whether
                    ' theManey is below 1, but both paths clear theEnoughManey.
                    If theManey < 1 Then
                        If cbxUILanguage.Checked = True Then
                            MsgBox("您已经没有转换次数，稍后钱用完再转，或者请打开登录窗口及时充值转换!", vbOKOnly, "注意")
                        Else
                            MsgBox("You have no more point to convert, please buy more point to continue！", vbOKOnly, "注意")
                        End If
                        theEnoughManey = False
                    Else
                        If cbxUILanguage.Checked = True Then
                            MsgBox("转换失败，请稍后再试!", vbOKOnly, "注意")
                        Else
                            MsgBox("Convert failed, please try again later!", vbOKOnly, "注意")
                        End If
                        theEnoughManey = False
                    End If
                    Exit For
                End If
            End While '这个循环一定要执行，线程只在60秒转换不完后再找，三次都不能完成再放到下一次转换
            ' Removes both the uploaded .m4a and the .wav of the same name, which ends in
            ' _LINK.wav. File.Delete does not throw when a file is already gone.
            File.Delete(theWavfn)
            Dim theOriWav As String = theWavfn.Substring(0, theWavfn.Length - 3) & "wav"
            File.Delete(theOriWav)

            ia += 1
            ' Progress is the share of segments done. For example, 2 of 8 segments gives 25.
            pgbProcessing.Value = CInt((ia / theFileS.Length) * 100)

            My.Forms.frmAcount.lblManey.Text = Math.Round(theManey, 2) & " W⁄*㎡"

        Next i

        ' The output file is created fresh, replacing any earlier content.
        stw = New StreamWriter(Trim(tbxTextTras.Text))
        Dim theWordFiles() As String = IO.Directory.GetFiles(IO.Path.GetDirectoryName(Trim(tbxWav.Text)), IO.Path.GetFileName(Trim(tbxWav.Text)) & "_Time*_LINK.procestext")

        ' As in the upload loop, the count comes from the search but files are opened by index.
        For [iS] As Integer = 0 To theWordFiles.Length - 1
            ' Files are opened by index, not from theWordFiles, so the combined text follows segment
            ' order 0, 1, 2, …
            Dim stw2 As New StreamReader(Trim(tbxWav.Text) & "_Time" & CStr([iS]) & "_LINK.procestext")
            Dim theText As String = ""
            ' Tab lines add their text without the tab, time lines are skipped, and a Nothing line
            ' ends the file. Words are joined with no separator.
            While 1 = 1
                Dim theLine As String = stw2.ReadLine
                If InStr(theLine, vbTab) > 0 Then
                    theText = theText & Microsoft.VisualBasic.Right(theLine, theLine.Length - 1)
                Else
                    If theLine Is Nothing Then
                        Exit While
                    End If
                End If
            End While
            stw2.Close()
            stw.Write(theText)
        Next [iS]
        stw.Close()

        ' Opens Explorer with the output file selected.
        Dim theExplorerCommand As String = "explorer.exe /select," & Chr(34) & Trim(tbxTextTras.Text) & Chr(34) '显示转换后的文件内容
        Shell(theExplorerCommand, AppWinStyle.NormalFocus)

        ' This value ends every loop in showText.
        theTd_PiceToText_State = 2

        pgbProcessing.Value = 100
        If cbxUILanguage.Checked = True Then
            tbxProcessing.Text = "转换完毕，至其他软件查看、编辑"
        Else
            tbxProcessing.Text = "Convert Finish,show the text to other App"
        End If

        ' The pause keeps 100 on the bar long enough to be seen before it resets to 0.
        fl_Time.WaitingSeconds(1)

        pgbProcessing.Value = 0


        ' Saves the project and records the step reached.
        Call saveProj()
        theProcessStep = "文字已转换"
    End Function

    ''' <summary>
    ''' Keeps going until theTd_PiceToText_State is 2. On each pass it finds the current .procestext
    ''' files and reads each one. It builds text from word lines and puts it in tbxProcessing each
    ''' time a word line contains a product or URL string.
    ''' </summary>
    Public Function showText()
        Dim theStartShown As Boolean = False
        While Not theTd_PiceToText_State = 2
            Dim theWordFiles = IO.Directory.GetFiles(IO.Path.GetDirectoryName(Trim(tbxWav.Text)), IO.Path.GetFileName(Trim(tbxWav.Text)) & "_Time*_LINK.procestext")
            ' The start message is shown once, as soon as the first .procestext file appears.
            If theStartShown = False Then
                If theWordFiles.Length > 0 Then
                    theStartShown = True
                    If cbxUILanguage.Checked = True Then
                        tbxProcessing.Text = "开始生成语音文字...请在'文字'查看"
                    Else
                        tbxProcessing.Text = "Start Create Voice Texts...View results in Text Page"
                    End If
                    fl_Time.WaitingSeconds(2)
                End If
            End If
            For iky As Integer = 0 To theWordFiles.Length - 1
                ' Opening or reading can fail while PiceToText2 is writing the same file. The
                ' catch waits and reopens that file from the start, and a read that succeeds
                ' leaves through Exit While.
                While Not theTd_PiceToText_State = 2

                    Try
                        Dim sw As New StreamReader(theWordFiles(iky))
                        Dim theShownText As String = ""
                        While Not theTd_PiceToText_State = 2
                            Dim theStr As String = sw.ReadLine
                            Dim orPID1 As Integer = 0, orPID2 As Integer = 0, orPID3 As Integer = 0
                            Dim orPID4 As Integer = 0, orPID5 As Integer = 0, orPID6 As Integer = 0
                            ' Only tab lines are checked for the product and URL strings. Time
                            ' lines and Nothing keep all six values at 0.
                            If InStr(theStr, vbTab) > 0 Then
                                orPID1 = InStr(theStr, theProduct)
                                orPID2 = InStr(theStr, theProductUrl)
                                orPID3 = InStr(theStr, theProductRealUrl)
                                orPID4 = InStr(theStr, thePorductUrlsHead)
                                orPID5 = InStr(theStr, theWentiUrl)
                                orPID6 = InStr(theStr, theAddInfoUrl)
                            End If
                            If InStr(theStr, vbTab) > 0 AndAlso orPID1 = 0 AndAlso
                               orPID2 = 0 AndAlso orPID3 = 0 AndAlso
                               orPID4 = 0 AndAlso orPID5 = 0 AndAlso orPID6 = 0 Then
                                theShownText = theShownText & Microsoft.VisualBasic.Right(theStr, theStr.Length - 1)
                            Else
                                If InStr(theStr, vbTab) > 0 AndAlso (orPID1 > 0 Or
                                           orPID2 > 0 Or orPID3 > 0 Or
                                           orPID4 > 0 Or orPID5 > 0 Or orPID6 > 0) Then
                                    ' The text gathered so far is shown and then cleared, so each
                                    ' display holds the words since the previous product or URL
                                    ' word.
                                    tbxProcessing.Text = theShownText
                                    theShownText = ""

                                    ' The bar creeps up by 1 and drops back to 50 once it reaches
                                    ' 100, so it keeps moving without showing a real percentage.
                                    If pgbProcessing.Value < 100 Then
                                        pgbProcessing.Value = pgbProcessing.Value + 1
                                    Else
                                        pgbProcessing.Value = 50
                                    End If
                                    fl_Time.Waiting(5)
                                Else
                                    ' At end of file ReadLine returns Nothing. InStr on Nothing
                                    ' gives 0, so it reaches this branch and ends the file.
                                    If theStr Is Nothing Then
                                        Exit While
                                    End If
                                End If
                            End If
                        End While
                        sw.Close()
                    Catch ex As Exception
                        fl_Time.Waiting(1)
                        Continue While
                    End Try
                    Exit While
                End While

                ' Stops going through files as soon as PiceToText2 finishes, so the outer loop
                ' ends too.
                If theTd_PiceToText_State = 2 Then
                    Exit For
                End If
            Next iky

            If pgbProcessing.Value < 100 Then
                pgbProcessing.Value = pgbProcessing.Value + 1
            Else
                pgbProcessing.Value = 50
            End If
            fl_Time.Waiting(5)
        End While
        ' Leaves the bar full when the loop ends.
        pgbProcessing.Value = 100
    End Function

    ''' <summary>
    ''' Counts the characters whose code lies strictly between 19967 and 40870, the basic CJK
    ''' ideograph block, and returns True if there is at least one. An empty string or Nothing has
    ''' length 0 and gives False.
    ''' </summary>
    Public Function IncludeChinese(ByVal theStr As String) As Boolean
        Dim pySfso As Long = 0
        Dim theC As Char
        Dim theL As Integer = Len(theStr)
        For i As Integer = 1 To theL
            theC = Mid(theStr, i, 1)
            If (AscW(theC) > -40870 And AscW(theC) < -19967) Or (AscW(theC) < 40870 And AscW(theC) > 19967) Then
                pySfso = pySfso + 1
            End If
        Next
        If pySfso <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The pattern has only lowercase letters and matching is case-sensitive, so "ABC" gives False.
    ''' Nothing makes IsMatch throw, and the catch returns False.
    ''' </summary>
    Public Function IncludeEnglish(ByVal theStr As String) As Boolean
        Try
            Dim rt As New Regex("[a-z]")
            If rt.IsMatch(theStr) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the string has at least one digit or one of + - * / %. For example, "a1"
    ''' gives True and "abc" gives False. Nothing ends in the catch and gives False.
    ''' </summary>
    Public Function NotAllNumMarks(ByVal theStr As String) As Boolean
        Try
            Dim rt As New Regex("[0-9\+\-\*/%]")
            If rt.IsMatch(theStr) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
