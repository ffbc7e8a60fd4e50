' Cuts a long audio file into pieces, one window of up to 55 seconds at a time, choosing the cut
' columns from an image rendered for each window. For each window the code cuts the audio out,
' runs an external command that writes an image of it, and scans the top half of that image for
' dips and peaks in the upper edge of the bright pixels. It then thins, filters and scores those
' points, keeps the best-scoring ones and sorts them by column. Columns become seconds through
' TimeScale, and each piece is written as an audio file plus a text file with its start and
' duration. startTime, aCount and the progress controls are shared by all windows, and startTime
' moves on only after a window's pieces are written, because their real times are computed from
' it.
Imports System.Runtime.InteropServices
Imports Baidu.Aip
Imports Newtonsoft.Json.Linq
Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Rectangle = System.Drawing.Rectangle

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the source path from tbxWav each time it is needed and reports progress through
    ''' pgbProcessing and tbxProcessing; it returns only after the final window has been processed.
    ''' </summary>
    Private Sub SplitAudioToPice()
        Dim AudioLong As Long = GetAudioDurationByFfmpegEXEinCMD(Application.StartupPath + ResourceStrings.StringDecoder.KX0HrYNeb(2520), Trim(tbxWav.Text))
        Dim aCount = 0
        Dim splitDuration As Double = 55
        Dim preCheckTime As Integer = 1800
        Dim preCheckHeight As Integer = 240
        ' TimeScale is seconds per image column: 55 / 1800 ≈ 0.0306 s. It is fixed before the
        ' loop, so a shorter last window gets fewer columns rather than wider ones.
        Dim TimeScale As Double = splitDuration / preCheckTime
        Dim startTime As Double = 0
        ' tmThreshold is counted in columns: 6 columns are about 0.18 s of audio.
        Dim tmThreshold = 6
        Dim EORend As Boolean = False
        Dim kWidth As Integer
        Dim kSplit As Integer
        ' Each pass handles one window beginning at startTime. EORend marks the final window, and
        ' the check at the top of the next pass ends the loop.
        While True
            Dim pieceCount As Integer = 0
            If EORend Then
                Exit While
            End If
            ' Example: with AudioLong 137 and startTime 110, only 27 s remain, so this window
            ' shrinks to 27 s and becomes the last.
            If AudioLong - startTime < splitDuration Then
                splitDuration = AudioLong - startTime
                EORend = True
            End If
            ' The window is first cut at full splitDuration. After the cut points are chosen, it
            ' is cut again to the length actually used.
            SplitAudioWithFfmpeg(Application.StartupPath + ResourceStrings.StringDecoder.KX0HrYNeb(2520), Trim(tbxWav.Text), startTime, splitDuration, tbxWav.Text & "_杞\" & aCount & ResourceStrings.StringDecoder.KX0HrYNeb(4486), EORend, False)
            Dim theSplitDuration As Double
            ' The duration is measured from the cut file rather than taken from splitDuration, so
            ' the image width follows the audio that was actually produced.
            theSplitDuration = GetAudioDurationByFfmpegEXEinCMD(Application.StartupPath + ResourceStrings.StringDecoder.KX0HrYNeb(2520), tbxWav.Text & "_杞\" & aCount & ResourceStrings.StringDecoder.KX0HrYNeb(4486))
            ' The image width is the measured duration of the window in TimeScale columns, so each
            ' column stays at TimeScale seconds. Example: a 27.5 s final window gives 900 columns.
            preCheckTime = theSplitDuration / TimeScale
            Dim cmdParameter As String
            Dim thePreCheckImage As Bitmap
            Dim newSize As Rectangle
            Dim thePreCheckImageCloned As System.Drawing.Bitmap
            Dim DaleTopPoints As ArrayList
            Dim DaleBotPoints As ArrayList
            Dim insertDalePoint As struAudioDale
            Dim TopLeftFinished As Boolean
            Dim TopRightFinished As Boolean
            Dim TopLeftNoDale As Boolean
            Dim TopRightNoDale As Boolean
            Dim RightEnd As Boolean
            Dim LeftEnd As Boolean
            ' The command line joins the window file's path, the image size of preCheckTime by
            ' preCheckHeight pixels, and the output image path in the same folder.
            cmdParameter = ResourceStrings.StringDecoder.KX0HrYNeb(5066) & tbxWav.Text & "_杞\" & aCount & ResourceStrings.StringDecoder.KX0HrYNeb(5104) & preCheckTime & ResourceStrings.StringDecoder.KX0HrYNeb(5182) & preCheckHeight & ResourceStrings.StringDecoder.KX0HrYNeb(5188) & Trim(tbxWav.Text) & "_杞\" & aCount & ResourceStrings.StringDecoder.KX0HrYNeb(5220)
            executeCMD_getINFO(ResourceStrings.StringDecoder.KX0HrYNeb(5234), cmdParameter)
            ' The two-second pause comes between starting the command and opening the image file
            ' it writes.
            fl_Time.WaitingSeconds(2)
            thePreCheckImage = New Bitmap(Trim(tbxWav.Text) & "_杞\" & aCount & ResourceStrings.StringDecoder.KX0HrYNeb(5248))
            ' Only the upper half of the image is kept, rows 0 to 119 of the 240. Height / 2 is
            ' converted to an integer for the rectangle.
            newSize = New Rectangle(0, 0, thePreCheckImage.Width, thePreCheckImage.Height / 2)
            ' The clone is a separate bitmap, so the loaded one can be disposed at once, which
            ' releases its file.
            thePreCheckImageCloned = thePreCheckImage.Clone(newSize, PixelFormat.Format32bppArgb)
            thePreCheckImage.Dispose()
            DaleBotPoints = New ArrayList
            DaleTopPoints = New ArrayList
            TopLeftFinished = False
            TopRightFinished = False
            TopLeftNoDale = False
            TopRightNoDale = False
            RightEnd = False
            LeftEnd = False
            ' Pixels are judged by their red channel only: 255 counts as bright and 0 as dark, and
            ' other values pass neither test. A bright row 0 means the column is bright to the top
            ' and becomes a top point. A dark bottom row means no bright pixels reach it and
            ' becomes a bottom point.
            For kWidth = 0 To thePreCheckImageCloned.Width - 1
                For kHeight = 0 To thePreCheckImageCloned.Height - 1
                    If kHeight = 0 AndAlso thePreCheckImageCloned.GetPixel(kWidth, kHeight).R = 255 Then
                        insertDalePoint.theTime = kWidth
                        insertDalePoint.Height = kHeight
                        DaleTopPoints.Add(insertDalePoint)
                    ElseIf kHeight = thePreCheckImageCloned.Height - 1 AndAlso thePreCheckImageCloned.GetPixel(kWidth, kHeight).R = 0 Then
                        insertDalePoint.theTime = kWidth
                        insertDalePoint.Height = kHeight
                        DaleBotPoints.Add(insertDalePoint)
                    ElseIf kHeight > 0 AndAlso (thePreCheckImageCloned.GetPixel(kWidth, kHeight).R = 255 AndAlso thePreCheckImageCloned.GetPixel(kWidth, kHeight - 1).R = 0) Then
                        TopLeftFinished = False
                        TopRightFinished = False
                        TopLeftNoDale = False
                        TopRightNoDale = False
                        RightEnd = False
                        LeftEnd = False
                        ' Walking left, a bright pixel in the row above means the edge rises on
                        ' that side (TopLeftFinished). A dark pixel in this row means it falls
                        ' (TopLeftNoDale). Whichever comes first decides.
                        For lastI = kWidth - 1 To 0 Step -1
                            If thePreCheckImageCloned.GetPixel(lastI, kHeight - 1).R = 255 Then
                                TopLeftFinished = True
                                Exit For
                            ElseIf thePreCheckImageCloned.GetPixel(lastI, kHeight).R = 0 Then
                                TopLeftNoDale = True
                                Exit For
                            End If
                            ' LeftEnd and RightEnd are set only when a scan reaches the image edge
                            ' without deciding. An undecided edge then counts with the other
                            ' side's result.
                            If lastI = 0 Then
                                LeftEnd = True
                            End If
                        Next
                        ' Mirrors the left walk toward the last column, setting the right-side
                        ' flags.
                        For nextI = kWidth + 1 To thePreCheckImageCloned.Width - 1
                            If thePreCheckImageCloned.GetPixel(nextI, kHeight - 1).R = 255 Then
                                TopRightFinished = True
                                Exit For
                            ElseIf thePreCheckImageCloned.GetPixel(nextI, kHeight).R = 0 Then
                                TopRightNoDale = True
                                Exit For
                            End If
                            If nextI = thePreCheckImageCloned.Width - 1 Then
                                RightEnd = True
                            End If
                        Next
                        ' An edge that is higher on both sides makes this column a local low of
                        ' the bright region, kept as a bottom point. Lower on both sides makes it
                        ' a local high, kept as a top point, and mixed slopes are ignored.
                        ' Example: edge at row 50 here and at row 40 on both sides gives a bottom
                        ' point.
                        If (TopLeftFinished AndAlso TopRightFinished) Or (RightEnd AndAlso TopLeftFinished) Or (LeftEnd AndAlso TopRightFinished) Then
                            insertDalePoint.theTime = kWidth
                            insertDalePoint.Height = kHeight
                            DaleBotPoints.Add(insertDalePoint)
                        ElseIf (TopLeftNoDale AndAlso TopRightNoDale) Or (LeftEnd AndAlso TopRightNoDale) Or (RightEnd AndAlso TopLeftNoDale) Then
                            insertDalePoint.theTime = kWidth
                            insertDalePoint.Height = kHeight
                            DaleTopPoints.Add(insertDalePoint)
                        End If
                    End If
                Next
            Next
            ' Column 0 and the last column get their own pass. In the main scan their left or
            ' right walk never runs, so their interior edge points match neither branch there.
            ' Here only the inner side is walked, and reaching the far edge undecided counts as a
            ' rise.
            TopRightFinished = False
            TopRightNoDale = False
            For kHeight = 0 To thePreCheckImageCloned.Height - 1
                ' The row's right-edge check below leaves these set, so each row starts clear.
                TopRightFinished = False
                TopRightNoDale = False
                If kHeight = 0 AndAlso thePreCheckImageCloned.GetPixel(0, kHeight).R = 255 Then
                    insertDalePoint.theTime = 0
                    insertDalePoint.Height = kHeight
                    DaleTopPoints.Add(insertDalePoint)
                ElseIf kHeight = thePreCheckImageCloned.Height - 1 AndAlso thePreCheckImageCloned.GetPixel(0, kHeight).R = 0 Then
                    insertDalePoint.theTime = 0
                    insertDalePoint.Height = kHeight
                    DaleBotPoints.Add(insertDalePoint)
                ElseIf kHeight > 0 AndAlso (thePreCheckImageCloned.GetPixel(0, kHeight).R = 255 And thePreCheckImageCloned.GetPixel(0, kHeight - 1).R = 0) Then
                    ' Only TopRightNoDale leads to a top point; every other outcome of this walk,
                    ' including reaching the last column, adds a bottom point.
                    For nextI = 1 To thePreCheckImageCloned.Width - 1
                        If thePreCheckImageCloned.GetPixel(nextI, kHeight - 1).R = 255 Then
                            TopRightFinished = True
                            Exit For
                        ElseIf thePreCheckImageCloned.GetPixel(nextI, kHeight).R = 0 Then
                            TopRightNoDale = True
                            Exit For
                        End If
                        If nextI = thePreCheckImageCloned.Width - 1 Then
                            TopRightFinished = True
                            Exit For
                        End If
                    Next
                    If TopRightFinished Then
                        insertDalePoint.theTime = 0
                        insertDalePoint.Height = kHeight
                        DaleBotPoints.Add(insertDalePoint)
                    Else
                        insertDalePoint.theTime = 0
                        insertDalePoint.Height = kHeight
                        DaleTopPoints.Add(insertDalePoint)
                    End If
                End If
                TopRightFinished = False
                TopRightNoDale = False
                If kHeight = 0 AndAlso thePreCheckImageCloned.GetPixel(thePreCheckImageCloned.Width - 1, kHeight).R = 255 Then
                    insertDalePoint.theTime = thePreCheckImageCloned.Width - 1
                    insertDalePoint.Height = kHeight
                    DaleTopPoints.Add(insertDalePoint)
                ElseIf kHeight = thePreCheckImageCloned.Height - 1 AndAlso thePreCheckImageCloned.GetPixel(thePreCheckImageCloned.Width - 1, kHeight).R = 0 Then
                    insertDalePoint.theTime = thePreCheckImageCloned.Width - 1
                    insertDalePoint.Height = kHeight
                    DaleBotPoints.Add(insertDalePoint)
                ElseIf kHeight > 0 AndAlso (thePreCheckImageCloned.GetPixel(thePreCheckImageCloned.Width - 1, kHeight).R = 255 And thePreCheckImageCloned.GetPixel(thePreCheckImageCloned.Width - 1, kHeight - 1).R = 0) Then
                    ' Mirrors the column-0 check, walking left from the second-to-last column.
                    For nextI = thePreCheckImageCloned.Width - 2 To 0 Step -1
                        If thePreCheckImageCloned.GetPixel(nextI, kHeight - 1).R = 255 Then
                            TopRightFinished = True
                            Exit For
                        ElseIf thePreCheckImageCloned.GetPixel(nextI, kHeight).R = 0 Then
                            TopRightNoDale = True
                            Exit For
                        End If
                        If nextI = 0 Then
                            TopRightFinished = True
                            Exit For
                        End If
                    Next
                    If TopRightFinished Then
                        insertDalePoint.theTime = thePreCheckImageCloned.Width - 1
                        insertDalePoint.Height = kHeight
                        DaleBotPoints.Add(insertDalePoint)
                    Else
                        insertDalePoint.theTime = thePreCheckImageCloned.Width - 1
                        insertDalePoint.Height = kHeight
                        DaleTopPoints.Add(insertDalePoint)
                    End If
                End If
            Next

            '========================================下面两steping是要去掉密集点===============================================
            Dim DaleBotTemp As New ArrayList
            ' Lists are in scan order: main-scan points by column, then the edge-column points
            ' appended. A point is dropped when both its list neighbours sit in the adjacent
            ' columns, so a run at columns 10, 11 and 12 keeps only 10 and 12. The first and last
            ' entries are always kept, and the list must hold at least one point.
            DaleBotTemp.Add(DaleBotPoints(0))
            For kWidth = 1 To DaleBotPoints.Count - 2
                Dim LeftRemoved As Boolean = False
                Dim RightRemoved As Boolean = False
                If DaleBotPoints(kWidth).theTime = DaleBotPoints(kWidth - 1).theTime + 1 Then
                    LeftRemoved = True
                End If
                If DaleBotPoints(kWidth).theTime = DaleBotPoints(kWidth + 1).theTime - 1 Then
                    RightRemoved = True
                End If
                If Not (LeftRemoved AndAlso RightRemoved) Then
                    DaleBotTemp.Add(DaleBotPoints(kWidth))
                End If
            Next
            DaleBotTemp.Add(DaleBotPoints(DaleBotPoints.Count - 1))
            DaleBotPoints = DaleBotTemp
            Dim DaleTopTemp As New ArrayList
            ' Top points are thinned the same way before they serve as the boundaries for the
            ' bottom points.
            DaleTopTemp.Add(DaleTopPoints(0))
            For kWidth = 1 To DaleTopPoints.Count - 2
                Dim LeftRemoved As Boolean = False
                Dim RightRemoved As Boolean = False
                If DaleTopPoints(kWidth).theTime = DaleTopPoints(kWidth - 1).theTime + 1 Then
                    LeftRemoved = True
                End If
                If DaleTopPoints(kWidth).theTime = DaleTopPoints(kWidth + 1).theTime - 1 Then
                    RightRemoved = True
                End If
                If Not (LeftRemoved AndAlso RightRemoved) Then
                    DaleTopTemp.Add(DaleTopPoints(kWidth))
                End If
            Next
            DaleTopTemp.Add(DaleTopPoints(DaleTopPoints.Count - 1))
            DaleTopPoints = DaleTopTemp
            '把顶部处理为DaleBot,不包括左右边缘和问题点
            Dim DaleBotTempATemp As New ArrayList
            Dim cBotPoint As struAudioDale
            Dim leftTopPoint As struAudioDale
            Dim rightTopPoint As struAudioDale
            ' Each bottom point is measured against the first consecutive pair of top points, in
            ' list order, whose columns enclose it. LeftTime and RightTime are the column
            ' distances to that pair. Example: tops at 30 and 70 with a bottom point at 45 give
            ' LeftTime 15 and RightTime 25.
            For kWidth = 0 To DaleBotPoints.Count - 1
                Dim EdgeCheckResult As Boolean = False
                cBotPoint = DaleBotPoints(kWidth)
                For zI = 0 To DaleTopPoints.Count - 2
                    leftTopPoint = DaleTopPoints(zI)
                    rightTopPoint = DaleTopPoints(zI + 1)
                    If leftTopPoint.theTime < cBotPoint.theTime And rightTopPoint.theTime > cBotPoint.theTime Then
                        cBotPoint.LeftTime = cBotPoint.theTime - leftTopPoint.theTime
                        cBotPoint.RightTime = rightTopPoint.theTime - cBotPoint.theTime
                        DaleBotTempATemp.Add(cBotPoint)
                        EdgeCheckResult = True
                        Exit For
                    End If
                Next
                '下面两个else if是处理最左边和右边不符合条件的点的
                If Not EdgeCheckResult Then
                    leftTopPoint = DaleTopPoints(0)
                    cBotPoint = DaleBotPoints(kWidth)
                    If cBotPoint.theTime < leftTopPoint.theTime Then
                        cBotPoint.LeftTime = 0
                        cBotPoint.RightTime = leftTopPoint.theTime - cBotPoint.theTime
                    End If
                    rightTopPoint = DaleTopPoints(DaleTopPoints.Count - 1)
                    If cBotPoint.theTime > rightTopPoint.theTime Then
                        cBotPoint.LeftTime = cBotPoint.theTime - rightTopPoint.theTime
                        cBotPoint.RightTime = 0
                    End If
                    DaleBotTempATemp.Add(cBotPoint)
                End If
            Next
            DaleBotPoints = DaleBotTempATemp
            '再次把问题点删除掉
            Dim DaleBotTempBTemp As New ArrayList
            For kWidth = 0 To DaleBotPoints.Count - 1
                Dim cDalePoint As struAudioDale = DaleBotPoints(kWidth)
                ' Keeps a dip only if its two top points are at least tmThreshold columns apart,
                ' or if one side is 0. Example: LeftTime 2 and RightTime 3 sum to 5, so the point
                ' is dropped; 4 and 3 sum to 7 and it stays.
                If cDalePoint.LeftTime + cDalePoint.RightTime >= tmThreshold Or cDalePoint.LeftTime = 0 Or cDalePoint.RightTime = 0 Then
                    DaleBotTempBTemp.Add(cDalePoint)
                End If
            Next
            DaleBotPoints.Clear()
            DaleBotPoints = DaleBotTempBTemp
            '把sameleftriget位置点转成一个点
            Dim DaleBotTempC As New ArrayList
            ' Neighbouring bottom points with the same left top column (theTime - LeftTime) and
            ' right top column (theTime + RightTime) lie in one dip and are replaced by their mean
            ' column. Example: 40 (L 5, R 10) and 44 (L 9, R 6) share tops 35 and 50 and become
            ' 42. The comparison uses the unmerged previous entry, so 40, 44 and 48 end as 46.
            DaleBotTempC.Add(DaleBotPoints(0))
            For kWidth = 1 To DaleBotPoints.Count - 1
                Dim prevBotPoint As struAudioDale = DaleBotPoints(kWidth - 1)
                Dim thisBotPoint As struAudioDale = DaleBotPoints(kWidth)
                If prevBotPoint.theTime - prevBotPoint.LeftTime = thisBotPoint.theTime - thisBotPoint.LeftTime AndAlso
                    prevBotPoint.theTime + prevBotPoint.RightTime = thisBotPoint.theTime + thisBotPoint.RightTime Then
                    DaleBotTempC.RemoveAt(DaleBotTempC.Count - 1)
                    thisBotPoint.theTime = (prevBotPoint.theTime + thisBotPoint.theTime) / 2
                End If
                DaleBotTempC.Add(thisBotPoint)
            Next
            DaleBotPoints = DaleBotTempC
            '====================================================================================
            For Each cDaleBotPoints As struAudioDale In DaleBotPoints
                thePreCheckImageCloned.SetPixel(cDaleBotPoints.theTime, cDaleBotPoints.Height, Color.Blue)
            Next
            For Each cDaleTopPoints As struAudioDale In DaleTopPoints
                thePreCheckImageCloned.SetPixel(cDaleTopPoints.theTime, cDaleTopPoints.Height, Color.Black)
            Next
            ' Bottom points are drawn blue and top points black on the half image, which is saved
            ' under a name carrying aCount, so each window's choices can be inspected.
            thePreCheckImageCloned.Save(Trim(tbxWav.Text) & ResourceStrings.StringDecoder.KX0HrYNeb(5278) & aCount & ResourceStrings.StringDecoder.KX0HrYNeb(5248))
            ' The points are copied into arrays because an array element of a structure can have
            ' its fields changed in place, which the loops below rely on, while an ArrayList item
            ' cannot.
            Dim DaleBotPointsA(DaleBotPoints.Count - 1) As struAudioDale
            kWidth = 0
            For Each BotPoint As struAudioDale In DaleBotPoints
                DaleBotPointsA(kWidth) = BotPoint
                kWidth += 1
            Next
            Dim DaleTopPointsA(DaleTopPoints.Count - 1) As struAudioDale
            kWidth = 0
            For Each TopPoint As struAudioDale In DaleTopPoints
                DaleTopPointsA(kWidth) = TopPoint
                kWidth += 1
            Next

            Dim tempPoint As struAudioDale
            '=================切位点算法中属于模仿微信的部分=======================
            '对每一个位点算切位可信度
            For kSplit = 0 To DaleBotPointsA.Length - 1
                ' Each bottom point is scored using the top points and the image, so the image is
                ' disposed only after this loop.
                Call CalDaleSplitAmount(DaleBotPointsA(kSplit), DaleTopPoints, thePreCheckImageCloned)
            Next
            thePreCheckImageCloned.Dispose()
            '切位点可信度排序

            While True

                ' Bubble sort with the highest SplitAmount first: each pass swaps out-of-order
                ' neighbours, and the loop stops after a pass with no swap.
                Dim switchFlag = False
                For jAmount As Integer = 1 To DaleBotPointsA.Length - 1
                    If DaleBotPointsA(jAmount).SplitAmount > DaleBotPointsA(jAmount - 1).SplitAmount Then
                        tempPoint = DaleBotPointsA(jAmount - 1)
                        DaleBotPointsA(jAmount - 1) = DaleBotPointsA(jAmount)
                        DaleBotPointsA(jAmount) = tempPoint
                        switchFlag = True
                    End If
                Next
                If switchFlag = False Then
                    Exit While
                End If
            End While
            Dim maxPiceLong As Single
            Dim minPiceLong As Single
            Dim nearestPiceLong As Integer
            ' Points are switched on as split points one at a time, in score order. After each
            ' addition, every switched-on point gets the distance to its nearest switched-on point
            ' on the left, or 0 if there is none. The longest gap and the shortest non-zero gap
            ' are then stored on the point just added. Example: columns 100, 400 and 900 give gaps
            ' 0, 300 and 500, so theMaxLong is 500 and theMinLong is 300.
            For kSplit = 0 To DaleBotPointsA.Length - 1
                DaleBotPointsA(kSplit).SplitPoint = True
                maxPiceLong = 0
                minPiceLong = preCheckTime
                For kPice = 0 To DaleBotPointsA.Length - 1
                    If DaleBotPointsA(kPice).SplitPoint Then
                        nearestPiceLong = preCheckTime
                        For kNear = 0 To DaleBotPointsA.Length - 1
                            If DaleBotPointsA(kNear).SplitPoint And DaleBotPointsA(kNear).theTime < DaleBotPointsA(kPice).theTime And DaleBotPointsA(kPice).theTime - DaleBotPointsA(kNear).theTime < nearestPiceLong Then
                                nearestPiceLong = DaleBotPointsA(kPice).theTime - DaleBotPointsA(kNear).theTime
                            End If
                        Next
                        ' Keeping the start value means no switched-on point lay to the left, so
                        ' the gap becomes 0 and counts toward neither the longest nor the
                        ' shortest.
                        If nearestPiceLong = preCheckTime Then
                            nearestPiceLong = 0
                        End If
                        DaleBotPointsA(kPice).thePiceLong = nearestPiceLong
                        If DaleBotPointsA(kPice).thePiceLong > maxPiceLong Then
                            maxPiceLong = DaleBotPointsA(kPice).thePiceLong
                        End If
                        If DaleBotPointsA(kPice).thePiceLong > 0 And DaleBotPointsA(kPice).thePiceLong < minPiceLong Then
                            minPiceLong = DaleBotPointsA(kPice).thePiceLong
                        End If
                    End If
                Next
                DaleBotPointsA(kSplit).theMaxLong = maxPiceLong
                DaleBotPointsA(kSplit).theMinLong = minPiceLong
                If minPiceLong > maxPiceLong Then
                    minPiceLong = maxPiceLong
                End If
            Next
            Dim tempMaxPoint As struAudioDale
            ' Reorders the points by theMaxLong, largest first. Only a strict less-than swaps, so
            ' points with equal values keep their score order.
            While True
                Dim switchFlagMax = False
                For kSplit = 0 To DaleBotPointsA.Length - 2
                    If DaleBotPointsA(kSplit).theMaxLong < DaleBotPointsA(kSplit + 1).theMaxLong Then
                        tempMaxPoint = DaleBotPointsA(kSplit)
                        DaleBotPointsA(kSplit) = DaleBotPointsA(kSplit + 1)
                        DaleBotPointsA(kSplit + 1) = tempMaxPoint
                        switchFlagMax = True
                    End If
                Next
                If switchFlagMax = False Then
                    Exit While
                End If
            End While
            Dim lastBotIndex As Single
            Dim DaleBotPointsF As New ArrayList
            lastBotIndex = DaleBotPointsA.Length - 1
            ' The cutoff is the score of the entry one sixth of the way down this list, with Fix
            ' rounding the index down: 13 points give index 12 / 6 = 2. Every point scoring at
            ' least that much is kept, so the number kept depends on the scores as well as the
            ' index.
            tempPoint = DaleBotPointsA(CInt(Fix(lastBotIndex / 6)))
            For kSplit = 0 To DaleBotPointsA.Length - 1
                If DaleBotPointsA(kSplit).SplitAmount >= tempPoint.SplitAmount Then
                    DaleBotPointsA(kSplit).SplitPointReal = True
                    DaleBotPointsA(kSplit).thePiceLongTooShort = False
                    DaleBotPointsF.Add(DaleBotPointsA(kSplit))
                End If
            Next
            Dim DaleBotPointsDESC(DaleBotPointsF.Count - 1) As struAudioDale
            kSplit = 0
            For Each BotPoint2 As struAudioDale In DaleBotPointsF
                DaleBotPointsDESC(kSplit) = BotPoint2
                kSplit += 1
            Next

            '位置从左到右排序

            Dim DaleSuspectedBotTemp As struAudioDale
            Dim switchFlag2 As Boolean
            ' Sorts the kept points by column, left to right, so each pair of consecutive entries
            ' bounds one candidate piece.
            While True
                switchFlag2 = False
                For kSplit = 0 To DaleBotPointsDESC.Length - 2
                    If DaleBotPointsDESC(kSplit).theTime > DaleBotPointsDESC(kSplit + 1).theTime Then
                        DaleSuspectedBotTemp = DaleBotPointsDESC(kSplit)
                        DaleBotPointsDESC(kSplit) = DaleBotPointsDESC(kSplit + 1)
                        DaleBotPointsDESC(kSplit + 1) = DaleSuspectedBotTemp
                        switchFlag2 = True
                    End If
                Next
                If switchFlag2 = False Then
                    Exit While
                End If
            End While
            '==================================================================================
            Dim CanSplit As Boolean = False
            ' thePiceLong on entry splitI becomes the length in columns of the piece that ends
            ' there. If no top point lies strictly between the two cut points, the length is set
            ' to 0 and nothing is written for that pair.
            For splitI As Integer = 1 To DaleBotPointsDESC.Length - 1
                Dim NeedChk As Boolean = False
                For i = 0 To DaleTopPointsA.Length - 1
                    If DaleBotPointsDESC(splitI - 1).theTime < DaleTopPointsA(i).theTime And DaleTopPointsA(i).theTime < DaleBotPointsDESC(splitI).theTime Then
                        NeedChk = True
                    End If
                Next
                If NeedChk Then
                    ' The flagged short piece is searched for up to ten entries back.
                    ' Its length is added to this piece and it is zeroed so that it is not written
                    ' on its own.
                    If CanSplit Then
                        If DaleBotPointsDESC(splitI - 1).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 1).theTime + DaleBotPointsDESC(splitI - 1).thePiceLong
                            DaleBotPointsDESC(splitI - 1).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 2).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 2).theTime + DaleBotPointsDESC(splitI - 2).thePiceLong
                            DaleBotPointsDESC(splitI - 2).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 3).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 3).theTime + DaleBotPointsDESC(splitI - 3).thePiceLong
                            DaleBotPointsDESC(splitI - 3).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 4).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 4).theTime + DaleBotPointsDESC(splitI - 4).thePiceLong
                            DaleBotPointsDESC(splitI - 4).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 5).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 5).theTime + DaleBotPointsDESC(splitI - 5).thePiceLong
                            DaleBotPointsDESC(splitI - 5).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 6).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 6).theTime + DaleBotPointsDESC(splitI - 6).thePiceLong
                            DaleBotPointsDESC(splitI - 6).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 7).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 7).theTime + DaleBotPointsDESC(splitI - 7).thePiceLong
                            DaleBotPointsDESC(splitI - 7).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 8).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 8).theTime + DaleBotPointsDESC(splitI - 8).thePiceLong
                            DaleBotPointsDESC(splitI - 8).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 9).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 9).theTime + DaleBotPointsDESC(splitI - 9).thePiceLong
                            DaleBotPointsDESC(splitI - 9).thePiceLong = 0
                            CanSplit = False
                        ElseIf DaleBotPointsDESC(splitI - 10).thePiceLongTooShort Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 10).theTime + DaleBotPointsDESC(splitI - 10).thePiceLong
                            DaleBotPointsDESC(splitI - 10).thePiceLong = 0
                            CanSplit = False
                        Else
                            ' If none of the ten earlier entries is flagged, the piece is measured
                            ' from entry 1 instead.
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(1).theTime
                            CanSplit = False
                        End If
                    Else
                        ' A piece shorter than baiduMinLong columns is flagged, and CanSplit makes
                        ' the next qualifying piece absorb it. Example: cuts at 100, 120 and 300
                        ' with a top point in each gap, where 20 is below baiduMinLong and 180 is
                        ' not. Entry 1 gets 20 and is flagged, then entry 2 gets 300 - 120 + 20 =
                        ' 200 and entry 1 drops to 0, so one piece from 100 to 300 is written.
                        If DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 1).theTime < baiduMinLong Then
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 1).theTime
                            DaleBotPointsDESC(splitI).thePiceLongTooShort = True
                            CanSplit = True
                        Else
                            DaleBotPointsDESC(splitI).thePiceLong = DaleBotPointsDESC(splitI).theTime - DaleBotPointsDESC(splitI - 1).theTime
                        End If
                    End If
                Else
                    DaleBotPointsDESC(splitI).thePiceLong = 0
                End If
            Next

            '输出真实时间
            For kSplit = 0 To DaleBotPointsDESC.Length - 1
                ' Converts columns to seconds: startTime plus column × TimeScale, multiplied by
                ' 1.002. Example: column 900 in a window starting at 110 s gives 110 + 900 ×
                ' 0.0306 × 1.002 ≈ 137.56 s.
                DaleBotPointsDESC(kSplit).theTimeReal = startTime + DaleBotPointsDESC(kSplit).theTime * TimeScale * 1.002
                DaleBotPointsDESC(kSplit).thePiceLongReal = DaleBotPointsDESC(kSplit).thePiceLong * TimeScale * 1.002
            Next
            Dim DaleBotPointsMAX As Integer

            ' Outside the final window, the last three cut points are not written. The window's
            ' used end is placed at the fourth-from-last point, and the audio after it is picked
            ' up again by the next window.
            If EORend = False Then
                DaleBotPointsMAX = DaleBotPointsDESC.Length - 4
            Else
                DaleBotPointsMAX = DaleBotPointsDESC.Length - 1
            End If

            ' Entry 0 only opens the first piece, so writing starts at 1. With fewer than five
            ' kept points in a non-final window the upper bound is below 1, and no piece is
            ' written.
            For kSplit = 1 To DaleBotPointsMAX
                If DaleBotPointsDESC(kSplit).thePiceLongReal > 0 Then
                    Dim pieceCountStr As String
                    ' The piece number is padded to two digits and follows aCount in the name, so
                    ' window 3, piece 7 is named with 3 then 07. pieceCount restarts at 0 in every
                    ' window.
                    If pieceCount < 10 Then
                        pieceCountStr = "0" + pieceCount.ToString
                    Else
                        pieceCountStr = pieceCount.ToString
                    End If
                    ' The piece starts thePiceLongReal seconds before its end point and lasts
                    ' thePiceLongReal. The text file beside it stores the same start and length,
                    ' separated by a semicolon.
                    SplitAudioWithFfmpeg(Application.StartupPath + ResourceStrings.StringDecoder.KX0HrYNeb(2520), Trim(tbxWav.Text), DaleBotPointsDESC(kSplit).theTimeReal - DaleBotPointsDESC(kSplit).thePiceLongReal, DaleBotPointsDESC(kSplit).thePiceLongReal, Trim(tbxWav.Text) & ResourceStrings.StringDecoder.KX0HrYNeb(5308) & aCount & pieceCountStr & ResourceStrings.StringDecoder.KX0HrYNeb(4486), EORend, False)
                    Dim strTimeDuration As String = (DaleBotPointsDESC(kSplit).theTimeReal - DaleBotPointsDESC(kSplit).thePiceLongReal).ToString + ";" + DaleBotPointsDESC(kSplit).thePiceLongReal.ToString
                    File.WriteAllText(Trim(tbxWav.Text) & ResourceStrings.StringDecoder.KX0HrYNeb(5308) & aCount & pieceCountStr & ".txt", strTimeDuration)
                    ' The bar reaches only 50 at the end of the audio: a piece ending at 300 s of
                    ' a 600 s file sets it to 25.
                    pgbProcessing.Value = DaleBotPointsDESC(kSplit).theTimeReal / AudioLong * 50
                    tbxProcessing.Text = "正在处理：pice_" & aCount & pieceCountStr
                    pieceCount += 1

                End If
            Next
            Try
                Dim endOfPrecheckAuidoTime As Single
                ' The used end of the window becomes the next startTime, and the window file is
                ' cut again to run from startTime to that end. If anything in this block throws,
                ' startTime and aCount keep their values and the next pass takes the same window
                ' again.
                If EORend Then
                    endOfPrecheckAuidoTime = DaleBotPointsDESC(DaleBotPointsDESC.Length - 1).theTimeReal
                Else
                    ' With fewer than four cut points kept, no piece ends in this window, and the
                    ' whole window is taken.
                    If DaleBotPointsDESC.Length < 4 Then
                        endOfPrecheckAuidoTime = startTime + theSplitDuration
                    Else
                        endOfPrecheckAuidoTime = DaleBotPointsDESC(DaleBotPointsDESC.Length - 4).theTimeReal
                    End If
                End If
                SplitAudioWithFfmpeg(Application.StartupPath + ResourceStrings.StringDecoder.KX0HrYNeb(2520), Trim(tbxWav.Text), startTime, endOfPrecheckAuidoTime - startTime, Trim(tbxWav.Text) & "_杞\" & aCount & ResourceStrings.StringDecoder.KX0HrYNeb(4486), False, False)
                startTime = endOfPrecheckAuidoTime
                aCount += 1
            Catch ex As Exception
            End Try
        End While
        tbxProcessing.Text = "完成所有切位"
    End Sub
End Class
