' Estimates a split time in a WAV file from a picture of its waveform. ffmpeg draws the waveform
' into a PNG sized so each pixel covers 55/1800 s. The top half of that picture is scanned column
' by column for top-edge dips (daleList) and crests (dowList), and runs of adjacent columns are
' thinned out. Each dip is then passed to GetDaleWidth with the crest list and scored, the dips
' are ordered by score, and the best one is turned back into seconds. The PNG goes through a fixed
' name in the cache folder and is deleted before scanning.
Imports System.Data.OleDb
Imports System.IO
Imports Newtonsoft.Json
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Runtime.InteropServices
Partial Public Class FormMain
    Inherits Form

#Region "获取最长分割时间"
    ''' <summary>
    ''' Returns 0 when the PNG cannot be loaded, otherwise a time in seconds. The duration comes
    ''' from FFMPEG.EXE in the startup folder, and the waveform comes from the ffmpeg command run in
    ''' that folder.
    ''' </summary>
    Private Function getMaxSplitTime(ByVal theWavFile As String, ByVal theFfmpegFile As String, ByVal theImgCacheFolder As String) As Single
        Dim theWindowSeconds As Double = 55.0
        Dim thePicWidth As Integer = 30 * 60
        Dim thePicHeight As Integer = 240
        ' 55 s over 1800 pixels is about 0.0306 s per pixel. The return value uses this fixed
        ' ratio to turn a pixel column back into seconds.
        Dim theSecondsPerPixel As Double = theWindowSeconds / thePicWidth
        Dim theDur As Single = GetAudioDurationByFfmpegEXEinCMD(Application.StartupPath & "\FFMPEG.EXE", theWavFile)
        ' Width is sized so each pixel covers 55/1800 s, the same ratio as theSecondsPerPixel. A
        ' 110 s file gives 3600 pixels. theSecondsPerPixel is computed before this line, so it still
        ' uses 1800.
        thePicWidth = theDur / 55 * 1800
        Directory.CreateDirectory(theImgCacheFolder)
        ' split_channels=1 stacks the channels vertically, and only the top half is used later. -y
        ' overwrites any earlier ImgCache.png.
        executeCMD_getINFO(Application.StartupPath, "ffmpeg -i """ & theWavFile & """ -filter_complex showwavespic=s=" & thePicWidth & "x" & thePicHeight & ":colors=white:split_channels=1 -frames:v 1 -y """ & theImgCacheFolder & "\ImgCache.png""")
        ' The bitmap is loaded only after this pause. If the PNG cannot be opened, the Catch below
        ' returns 0.
        fl_Time.WaitingSeconds(1)
        Dim theImg As Bitmap
        Try
            theImg = New Bitmap(theImgCacheFolder & "\ImgCache.png")
        Catch ex As Exception
            Return 0
        End Try

        ' Keeps the upper half of the picture (120 of 240 rows) as a 32-bit copy.
        Dim rect As New Rectangle(0, 0, theImg.Width, theImg.Height / 2)
        Dim img As System.Drawing.Bitmap = theImg.Clone(rect, Drawing.Imaging.PixelFormat.Format32bppArgb)
        ' A Bitmap opened from a file keeps the file locked until it is disposed, so the original
        ' must be released before the delete below can succeed.
        theImg.Dispose()
        Dim canDel As Boolean = False
        ' Retries every 0.1 s until the delete succeeds; the loop has no other exit.
        While canDel = False
            Try
                File.Delete(theImgCacheFolder & "\ImgCache.png")
                canDel = True
            Catch ex As Exception
                fl_Time.Waiting(1)
            End Try

        End While

        ' daleList gathers top edges that sit lower than the edges on both sides, and dowList
        ' gathers edges that sit higher. Height is the row index, so a larger Height means a lower
        ' edge.
        Dim daleList As New ArrayList, dowList As New ArrayList
        Dim daleStru As struAudioDale
        Dim widthInt As Integer
        Dim heightInt As Integer
        For widthInt = 0 To img.Width - 1
            For heightInt = 0 To img.Height - 1
                ' On the last row, a black pixel just above marks a column with almost no
                ' waveform. It is recorded as a dip at the bottom row.
                If heightInt = img.Height - 1 Then
                    If img.GetPixel(widthInt, heightInt - 1).R = 0 Then

                        daleStru.theTime = widthInt
                        daleStru.Height = heightInt
                        daleList.Add(daleStru)
                    End If
                    Continue For
                Else
                    ' A white pixel in row 0 means the waveform reaches the top, so it is recorded
                    ' as a crest with Height 0.
                    If heightInt = 0 And img.GetPixel(widthInt, heightInt).R = 255 Then
                        daleStru.theTime = widthInt
                        daleStru.Height = heightInt
                        dowList.Add(daleStru)
                        Continue For
                    End If
                    If heightInt > 0 Then
                        ' A white pixel under a black one is a top edge. Walking left, then right,
                        ' finds the first column whose edge differs: white in row y-1 means that
                        ' side is higher, and black in row y means it is lower. Running into the
                        ' border sets firLeft or isFirRight.
                        If img.GetPixel(widthInt, heightInt).R = 255 And img.GetPixel(widthInt, heightInt - 1).R = 0 Then
                            Dim blackNeedUp As Boolean = False
                            Dim whiteNeedUp As Boolean = False
                            Dim blackNeedDown As Boolean = False
                            Dim whiteNeedDown As Boolean = False
                            Dim firLeft As Boolean = False
                            Dim leftInt As Integer
                            For leftInt = widthInt - 1 To 0 Step -1
                                If img.GetPixel(leftInt, heightInt - 1).R = 255 Then
                                    blackNeedUp = True
                                    Exit For
                                End If
                                If img.GetPixel(leftInt, heightInt).R = 0 Then
                                    whiteNeedUp = True
                                    Exit For
                                End If
                                If leftInt = 0 Then
                                    firLeft = True
                                End If
                            Next


                            Dim isFirRight As Boolean = False
                            For rightInt = widthInt + 1 To img.Width - 1
                                If img.GetPixel(rightInt, heightInt - 1).R = 255 And (rightInt < img.Width And heightInt > 0) Then
                                    blackNeedDown = True
                                    Exit For
                                End If
                                If img.GetPixel(rightInt, heightInt).R = 0 And (rightInt < img.Width And heightInt >= 0) Then
                                    whiteNeedDown = True
                                    Exit For
                                End If
                                If rightInt = img.Width - 1 Then
                                    isFirRight = True
                                End If
                            Next
                            ' A dip needs higher edges on both sides, or one higher side and the
                            ' border. For example, edges at rows 40, 50 and 42 make the middle
                            ' column a dip.
                            If (blackNeedUp And blackNeedDown) Or (firLeft And blackNeedDown) Or (blackNeedUp And isFirRight) Then
                                daleStru.theTime = widthInt
                                daleStru.Height = heightInt
                                daleList.Add(daleStru)
                            Else
                                If (whiteNeedUp And whiteNeedDown) Or (firLeft And whiteNeedDown) Or (whiteNeedUp And isFirRight) Then
                                    daleStru.theTime = widthInt
                                    daleStru.Height = heightInt
                                    dowList.Add(daleStru)
                                End If

                            End If
                        End If
                        ' This resumes the row loop, so one column can yield several edges.
                        Continue For
                    End If
                End If

            Next
        Next
        '去除三点之内的峰
        For CountInt = 1 To daleList.Count - 2
            Dim LeftBool As Boolean = False
            Dim rightBool As Boolean = False
            ' An entry whose list neighbours sit one column before and one after is dropped, so a
            ' run 4,5,6 keeps only 4 and 6. The entry is copied, flagged and stored back because
            ' the list holds structure values.
            If daleList(CountInt).theTime = daleList(CountInt - 1).theTime + 1 Then
                LeftBool = True
            End If
            If daleList(CountInt).theTime = daleList(CountInt + 1).theTime - 1 Then
                rightBool = True
            End If
            If LeftBool And rightBool Then
                Dim dale As struAudioDale = daleList(CountInt)
                dale.RemoveMe = True
                daleList(CountInt) = dale
            End If
        Next
        Dim daleListNoNeed As New ArrayList
        ' Removal happens only after every flag is set, so each neighbour test saw the unthinned
        ' list.
        For CountInt = 0 To daleList.Count - 1
            If Not daleList(CountInt).RemoveMe Then daleListNoNeed.Add(daleList(CountInt))
        Next
        daleList = daleListNoNeed
        '去除三点之内的谷
        For CountInt = 1 To dowList.Count - 2
            Dim LeftBool As Boolean = False
            Dim rightBool As Boolean = False

            ' Crests are thinned the same way, so a run of three or more adjacent columns keeps
            ' only its ends.
            If dowList(CountInt).theTime = dowList(CountInt - 1).theTime + 1 Then
                LeftBool = True
            End If
            If dowList(CountInt).theTime = dowList(CountInt + 1).theTime - 1 Then
                rightBool = True
            End If


            If LeftBool And rightBool Then
                Dim dale As struAudioDale = dowList(CountInt)
                dale.RemoveMe = True
                dowList(CountInt) = dale
            End If
        Next
        Dim daleListNoNeed1 As New ArrayList
        For CountInt = 0 To dowList.Count - 1
            If Not dowList(CountInt).RemoveMe Then daleListNoNeed1.Add(dowList(CountInt))
        Next
        dowList = daleListNoNeed1

        Dim infoInt As Integer
        Dim infoStru As struAudioDale()
        ' Copies the thinned dips into an array so their fields can be set in place.
        ReDim infoStru(daleList.Count - 1)
        infoInt = 0
        For Each Info In daleList
            infoStru(infoInt) = Info
            infoInt += 1
        Next


        For i = 0 To infoStru.Length - 1
            ' Each dip is passed to GetDaleWidth with the crest list, and its Width and Height are
            ' read afterwards.
            GetDaleWidth(infoStru(i), dowList)
            ' A zero Width, or a dip in row 0, scores 0. Otherwise both a larger Width and a lower
            ' edge raise the score.
            If infoStru(i).Width <> 0 And infoStru(i).Height <> 0 Then
                infoStru(i).SplitAmount = infoStru(i).Width + infoStru(i).Height
            Else
                infoStru(i).SplitAmount = 0
            End If

        Next

        Dim bSort As Boolean = False

        ' Bubble sort into descending SplitAmount. Only strictly greater entries swap, so ties
        ' keep left-to-right order and infoStru(0) is the earliest highest-scoring dip.
        Do
            bSort = False
            For i = 1 To infoStru.Length - 1
                If infoStru(i).SplitAmount > infoStru(i - 1).SplitAmount Then
                    Dim tmp As struAudioDale = infoStru(i - 1)
                    infoStru(i - 1) = infoStru(i)
                    infoStru(i) = tmp
                    bSort = True
                End If
            Next
        Loop While bSort

        img.Dispose()
        ' Shifts the dip column by half its RightTime-LeftTime span, converts to seconds and
        ' scales by 1.002. For example, theTime 900 with a span of 20 gives 910 × 0.030556 × 1.002
        ' ≈ 27.86 s.
        Return (infoStru(0).theTime + (infoStru(0).RightTime - infoStru(0).LeftTime) / 2) * theSecondsPerPixel * 1.002


    End Function
#End Region

End Class
