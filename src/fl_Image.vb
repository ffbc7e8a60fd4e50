' Finds where a small template image sits inside a larger image, grabs screen regions to search
' in, and includes thumbnail and watermark helpers. Each search slides a window over every allowed
' placement in the big image and scores it. The scores are an exact position-weighted gray sum,
' agreement of masks thresholded at the mean gray, or agreement of edge outlines. Most searches
' first shrink both images by one shared scale, report progress through FormMain.ImgFindingPercent
' and FormMain.ImgFindingDone, and return (-1,-1) when no placement passes. The screen and window
' helpers capture a region with CopyScreen or read a window rectangle, run FindIMG_In_IMG3, and
' shift the match back into screen or window coordinates.
Imports System.IO

Module fl_Image
    '从大图里寻找小图块，最附近的一个,返回查找到的小图块坐标xy，以左上角为起点的小图左上角顶点的相对大图的坐标。（已完成，成功率好，速度快。）
    Function findImgInImg(ByVal theBigImg As Bitmap, ByVal theLittleImg As Bitmap, Optional ByVal theCorrecRate_100 As Integer = 77) As Point
        ' VB declares these bounds inclusively, so each array has one spare column and row; only
        ' indices 0..W-1 and 0..H-1 are used.
        Dim PixelGes(theLittleImg.Width, theLittleImg.Height) As Integer 'Gray con at position xy.'
        ' Weights run 1, 2, 3 ... in row-major order, so a 3x2 image gets 1,2,3 on row 0 and 4,5,6
        ' on row 1. Tying each gray value to its position means two windows with the same pixels
        ' in a different arrangement get different sums.
        Dim PixelWei(theLittleImg.Width, theLittleImg.Height) As Integer 'Gray Weigth at position xy,as the before 1.2.3...'
        Dim xb, yb, xs, ys As Integer
        ' aPixel_BigImg_Get_EX holds the current window's weighted sum, and aFoundPoint holds the
        ' last placement that matched.
        Dim aPixel_BigImg_Get_EX As Long, aFoundPoint As Point
        '小图灰度化.'
        Dim PixelWei_Summ As Integer = 1
        For ys = 0 To theLittleImg.Height - 1
            For xs = 0 To theLittleImg.Width - 1
                PixelWei(xs, ys) = PixelWei_Summ : PixelWei_Summ += 1
            Next
        Next
        ' Weighted sum of the little image's gray values, the target every window's sum is
        ' compared against.
        Dim PixelGes_Multi_Ex_Summ As Long = 0
        For ys = 0 To theLittleImg.Height - 1
            For xs = 0 To theLittleImg.Width - 1
                ' Standard luma weights. The Double result is rounded when stored in the Integer
                ' array, so pure red 255 gives 76.245 and stores 76.
                PixelGes(xs, ys) = theLittleImg.GetPixel(xs, ys).R * 0.299 + theLittleImg.GetPixel(xs, ys).G * 0.587 + theLittleImg.GetPixel(xs, ys).B * 0.114
                ' This sum grows roughly as 255*(W*H)^2/2, past Integer range for a 100x100
                ' picture, so it is a Long.
                PixelGes_Multi_Ex_Summ = PixelGes_Multi_Ex_Summ + PixelGes(xs, ys) * PixelWei(xs, ys)  '对小图进行灰度化.'
            Next
        Next
        '大图灰度化.'
        Dim aBigBMGray(theBigImg.Width, theBigImg.Height) As Integer 'Bigimg gray.'
        ' Gray values for the whole big image are computed once, so the search loop below reads
        ' the array instead of calling GetPixel for every window.
        For ys = 0 To theBigImg.Height - 1
            For xs = 0 To theBigImg.Width - 1
                aBigBMGray(xs, ys) = theBigImg.GetPixel(xs, ys).R * 0.299 + theBigImg.GetPixel(xs, ys).G * 0.587 + theBigImg.GetPixel(xs, ys).B * 0.114 '对大图进行灰度化.'
            Next
        Next
        '以上准备数据.'
        aFoundPoint = New Point(-1, -1)
        ' Placements run inclusively up to BigHeight - LittleHeight, so a 100-high big image and a
        ' 20-high little image give 81 rows. If the little image is larger, the loop body never
        ' runs.
        For yb = 0 To theBigImg.Height - theLittleImg.Height
            For xb = 0 To theBigImg.Width - theLittleImg.Width
                aPixel_BigImg_Get_EX = 0
                For ys = 0 To theLittleImg.Height - 1
                    For xs = 0 To theLittleImg.Width - 1
                        ' Each big-image gray value is multiplied by the little image's weight for
                        ' the same relative position, so the two sums line up term by term.
                        aPixel_BigImg_Get_EX = aPixel_BigImg_Get_EX + aBigBMGray(xb + xs, yb + ys) * PixelWei(xs, ys) '计算大图的灰度值总和数.'
                    Next
                Next
                ' A window counts as found only when its position-weighted gray sum equals the
                ' little image's sum exactly. Each later hit overwrites the last, so the
                ' bottom-most, then right-most, hit wins. With no hit the result stays (-1,-1).
                If aPixel_BigImg_Get_EX = PixelGes_Multi_Ex_Summ Then
                    aFoundPoint.X = xb
                    aFoundPoint.Y = yb
                End If
            Next
        Next
        ' Result is in the big image's own pixel coordinates.
        Return aFoundPoint
    End Function
    '从大图里寻找小图块，最附近的一个,返回查找到的小图块坐标xy，以左上角为起点的小图左上角顶点的相对大图的坐标。
    '（未完成直线寻找，速度慢，成功率比findimgInimg2好一点，但更慢。）
    Function FindIMG_In_IMG(ByVal theBigIMGSource As Bitmap, ByVal theLittleIMGSource As Bitmap, Optional ByVal theLittleImgMaxEdgeLong As Integer = 15, Optional ByVal theCorrecRate_100 As Integer = 77) As Point
        Dim aResult As Point = New Point()
        aResult.X = -1
        aResult.Y = -1

        ' Or evaluates both sides. Either dimension being larger aborts with a message box and
        ' returns (-1,-1).
        If theLittleIMGSource.Width > theBigIMGSource.Width Or theLittleIMGSource.Height > theBigIMGSource.Height Then
            MsgBox(ResourceStrings.StringDecoder.Decode(2134)) : Return aResult
        End If

        ' The longer side of the little image decides the scale.
        Dim theLittleImgMaxEdge As Integer
        If theLittleIMGSource.Width < theLittleIMGSource.Height Then
            theLittleImgMaxEdge = theLittleIMGSource.Height
        Else
            theLittleImgMaxEdge = theLittleIMGSource.Width
        End If
        Dim theScale As Single
        If theLittleImgMaxEdge <= theLittleImgMaxEdgeLong Then '如果长度小于等于要求长度.'
            theScale = 1
        Else
            ' Example: a 30x20 little image with limit 15 gives scale 0.5, so a 400x300 big image
            ' becomes 200x150 and the little one 15x10.
            theScale = theLittleImgMaxEdgeLong / theLittleImgMaxEdge
        End If
        ' The Bitmap(Image, width, height) constructor resamples to the new size; the Single
        ' products are rounded to whole pixels.
        Dim aBigIMG As New Bitmap(theBigIMGSource, theBigIMGSource.Width * theScale, theBigIMGSource.Height * theScale)
        Dim aLittleIMG As New Bitmap(theLittleIMGSource, theLittleIMGSource.Width * theScale, theLittleIMGSource.Height * theScale)
        Dim aBigImgGray(aBigIMG.Width, aBigIMG.Height) As Integer
        For yb = 0 To aBigIMG.Height - 1
            For xb = 0 To aBigIMG.Width - 1
                ' Gray is kept multiplied by 100 (the weights 30, 59 and 11 sum to 100), so values
                ' range 0..25500 without any division.
                aBigImgGray(xb, yb) = (aBigIMG.GetPixel(xb, yb).R * 30 + aBigIMG.GetPixel(xb, yb).G * 59 + aBigIMG.GetPixel(xb, yb).B * 11)
            Next
        Next
        Dim aLittleImgGray(aLittleIMG.Width, aLittleIMG.Height) As Integer
        Dim aLittleImgGraySum As Long = 0
        For ys = 0 To aLittleIMG.Height - 1
            For xs = 0 To aLittleIMG.Width - 1
                aLittleImgGray(xs, ys) = (aLittleIMG.GetPixel(xs, ys).R * 30 + aLittleIMG.GetPixel(xs, ys).G * 59 + aLittleIMG.GetPixel(xs, ys).B * 11)
                aLittleImgGraySum = aLittleImgGraySum + aLittleImgGray(xs, ys)
            Next
        Next
        ' Long divided by Integer yields a Double, which is rounded on assignment. A uniform image
        ' makes every pixel equal the mean, so the whole mask becomes True.
        Dim aLittleIMSum_Ave As Integer = aLittleImgGraySum / aLittleIMG.Height / aLittleIMG.Width '计算小图平均灰度值.'
        Dim aLittleImgOutLine(aLittleIMG.Width, aLittleIMG.Height) As Boolean '判断小图色块是否为前景.'
        Dim aPrimitiveNum As Integer = 0 '原前景色的个数.'
        For ys = 0 To aLittleIMG.Height - 1 '判断小图色块是否为前景.'
            For xs = 0 To aLittleIMG.Width - 1 '判断小图色块是否为前景.'
                ' Pixels at or above the mean form the foreground. aPrimitiveNum counts them for
                ' the foreground-count pre-check in the search.
                If aLittleImgGray(xs, ys) >= aLittleIMSum_Ave Then
                    aLittleImgOutLine(xs, ys) = True : aPrimitiveNum += 1
                Else : aLittleImgOutLine(xs, ys) = False
                End If
            Next
        Next
        ' Shared flag on FormMain, cleared before the search and set again after it, so other code
        ' can tell when a search is running.
        FormMain.ImgFindingDone = False

        ' Collects a CorrectPoint for every placement that reaches the required rate.
        Dim aAllPoints_IMG_like As New ArrayList
        '以下开始查找大图.'
        For ybb = 0 To aBigIMG.Height - aLittleIMG.Height
            For xbb = 0 To aBigIMG.Width - aLittleIMG.Width
                ' The sum variable is reused for the window's own total. The little image's sum is
                ' no longer needed once its mask exists.
                aLittleImgGraySum = 0
                For ys = 0 To aLittleIMG.Height - 1 '循环抓取每图取小图的灰度值.'
                    For xs = 0 To aLittleIMG.Width - 1 '循环抓取每图取小图的灰度值.'
                        aLittleImgGraySum = aLittleImgGraySum + aBigImgGray(xbb + xs, ybb + ys)
                    Next
                Next
                ' Each window is thresholded at its own mean. Shifting every pixel by the same
                ' brightness shifts the mean equally and leaves the mask unchanged.
                aLittleIMSum_Ave = aLittleImgGraySum / aLittleIMG.Height / aLittleIMG.Width  '计算小图平均灰度值.'
                ' A fresh array per window, so no value from the previous placement carries over.
                Dim aWindowOutLine(aLittleIMG.Width - 1, aLittleIMG.Height - 1) As Boolean '判断小图色块是否为前景.'
                Dim aWindowForeNum As Integer = 0 '原前景色的个数.'
                '以下开始测试. 开始点:(xbb, ybb) 终止点: (xbb + aLittleIMG.Width, ybb + aLittleIMG.Height).
                For ys = 0 To aLittleIMG.Height - 1
                    For xs = 0 To aLittleIMG.Width - 1 '判断小图色块是否为前景.'
                        If aBigImgGray(xbb + xs, ybb + ys) >= aLittleIMSum_Ave Then
                            aWindowOutLine(xs, ys) = True : aWindowForeNum += 1 '判断小图色块是否为前景.'
                        Else : aWindowOutLine(xs, ys) = False
                        End If
                    Next
                Next

                '计算如当前位图的图形轮廓与要求的图型轮廓的相似率.'
                Dim aForeNumDiff As Integer = Math.Abs(aPrimitiveNum - aWindowForeNum) '先计算前景色数量的差.'

                Dim aMatchNum As Integer = 0
                ' Pre-check: the foreground counts may differ by less than 100 - theCorrecRate_100
                ' percent of the area. A 15x12 window (180 px) at rate 77 passes with a difference
                ' of 41 (22.8%) but not 42 (23.3%). A window that fails keeps aMatchNum at 0 and
                ' is rejected below.
                If aForeNumDiff / aLittleIMG.Width / aLittleIMG.Height * 100 < 100 - theCorrecRate_100 Then '前景色数量差在允许范围内时开始计算两图的对准色块的相似率.'
                    For ys = 0 To aLittleIMG.Height - 1
                        For xs = 0 To aLittleIMG.Width - 1
                            If aLittleImgOutLine(xs, ys) = aWindowOutLine(xs, ys) Then aMatchNum = aMatchNum + 1
                        Next
                    Next
                End If
                ' The rate is the percentage of positions where the masks agree, counting both
                ' foreground and background. Example: in a 15x12 window, 150 agreeing pixels give
                ' 83.3, which passes the default 77.
                If aMatchNum / aLittleIMG.Width / aLittleIMG.Height * 100 >= theCorrecRate_100 Then '纳入相似色块轮廓点到相似点集合.'
                    Dim aXY_Correct As myLib_Data_Structure.CorrectPoint
                    ' x and y stay in scaled coordinates here; they are mapped back only after the
                    ' best candidate is chosen.
                    aXY_Correct.x = xbb : aXY_Correct.y = ybb : aXY_Correct.CRate = aMatchNum / aLittleIMG.Width / aLittleIMG.Height * 100
                    aAllPoints_IMG_like.Add(aXY_Correct)
                End If
                ' Progress follows the row index against the last row, and uses the column only
                ' when there is a single row. Example: 50 placement rows give 0 at the first row
                ' and 100 at the last.
                If aBigIMG.Height - aLittleIMG.Height > 0 Then '如果最后要计算纵向值,用纵向值作为百分数基数.'
                    FormMain.ImgFindingPercent = ybb / (aBigIMG.Height - aLittleIMG.Height) * 100
                ElseIf aBigIMG.Width - aLittleIMG.Width > 0 Then '如果最后计算横向值,那么用横向值作为百分数基数.'
                    FormMain.ImgFindingPercent = xbb / (aBigIMG.Width - aLittleIMG.Width) * 100
                Else
                    FormMain.ImgFindingPercent = 100
                End If
            Next
        Next

        ' Set before the best candidate is chosen, so the flag means the scan is done rather than
        ' that a result is ready.
        FormMain.ImgFindingDone = True
        If aAllPoints_IMG_like.Count > 0 Then '如果存在最大百分率集合.
            Dim aMaxCorrectPoint As myLib_Data_Structure.CorrectPoint
            aMaxCorrectPoint.x = -1
            aMaxCorrectPoint.y = -1
            aMaxCorrectPoint.CRate = 0
            For Each aEleY As myLib_Data_Structure.CorrectPoint In aAllPoints_IMG_like
                ' The strict > keeps the first of equal rates. Candidates were added row by row,
                ' so ties go to the topmost, then leftmost, placement.
                If aEleY.CRate > aMaxCorrectPoint.CRate Then aMaxCorrectPoint = aEleY '记录最大百分率
            Next
            ' Dividing by the scale maps back to source pixels, e.g. scaled x 40 at scale 0.5
            ' becomes 80. A result of (-1,-1) means nothing passed.
            aResult.X = aMaxCorrectPoint.x / theScale : aResult.Y = aMaxCorrectPoint.y / theScale
        End If
        Return aResult

    End Function

    '从大图里寻找小图块，最附近的一个,返回查找到的小图块坐标xy，以左上角为起点的小图左上角顶点的相对大图的坐标。
    '（未完成直线寻找，速度慢，成功率比findimgInimg2差一点。）
    Function FindIMG_In_IMG_FilePath(ByVal theBigIMGName As String, ByVal theLittleIMGName As String, Optional ByVal theLittleImgMaxEdgeLong As Integer = 15, Optional ByVal theCorrecRate_100 As Integer = 77) As Point
        ' Image.FromFile keeps each file open while its image is alive, so both are disposed.
        Using aBigIMGSource As Bitmap = CType(Image.FromFile(theBigIMGName), Bitmap), aLittleIMGSource As Bitmap = CType(Image.FromFile(theLittleIMGName), Bitmap)
            ' Return inside Using still disposes both loaded bitmaps after the search finishes.
            Return FindIMG_In_IMG(aBigIMGSource, aLittleIMGSource, theLittleImgMaxEdgeLong, theCorrecRate_100)
        End Using
    End Function

    '从大图里寻找小图块，最附近的一个,返回查找到的小图块坐标xy，以左上角为起点的小图左上角顶点的相对大图的坐标。
    '（最慢，成功率最好，没完全实现的直线摸索方案。）
    Function FindIMG_In_IMG2(ByVal theBigIMGSource As Bitmap, ByVal theLittleIMGSource As Bitmap, Optional ByVal theLittleScaleTo_EdgeLongLimit As Integer = 15, Optional ByVal theOutlineThreshold_255 As Integer = 15, Optional ByVal theCorrecRate_100 As Integer = 55, Optional ByVal theSpeed As Single = 1) As Point
        ' Here the shorter edge decides the scale, and theScale is a divisor rather than a
        ' multiplier.
        Dim aLittleImgMinEdge As Integer
        If theLittleIMGSource.Width > theLittleIMGSource.Height Then
            aLittleImgMinEdge = theLittleIMGSource.Height
        Else
            aLittleImgMinEdge = theLittleIMGSource.Width
        End If
        Dim theScale As Single
        If aLittleImgMinEdge <= theLittleScaleTo_EdgeLongLimit Then '如果长度小于等于要求长度.'
            theScale = 1
        Else
            ' Example: a 40x30 little image with limit 15 gives scale 2, so it becomes 20x15 and
            ' the big image is halved too.
            theScale = aLittleImgMinEdge / theLittleScaleTo_EdgeLongLimit
        End If
        Dim aBigIMG As New Bitmap(theBigIMGSource, theBigIMGSource.Width / theScale, theBigIMGSource.Height / theScale)

        Dim aLittleIMG As New Bitmap(theLittleIMGSource, theLittleIMGSource.Width / theScale, theLittleIMGSource.Height / theScale)
        ' The spare column and row from VB's inclusive bounds keep the xs+1 and ys+1 reads below
        ' in range. Those spare cells hold the default Color, whose ToArgb is 0, so they read as
        ' gray 0.
        Dim aBigImgToPoint(aBigIMG.Width, aBigIMG.Height) As Color
        Dim aImgToPointGray_X As Integer, aImgToPointGray_Y As Integer, aImgToPointGray_MinusX As Integer '色翳压制值.

        For ys = 0 To aBigIMG.Height - 1
            For xs = 0 To aBigIMG.Width - 1
                aBigImgToPoint(xs, ys) = aBigIMG.GetPixel(xs, ys)
            Next
        Next

        Dim aBigImgOutLine(aBigIMG.Width, aBigIMG.Height) As Color
        For ys = 0 To aBigIMG.Height - 1
            For xs = 0 To aBigIMG.Width - 1
                ' On each edge the darker side is marked. If this pixel is brighter than its right
                ' neighbour by the threshold or more, the neighbour is marked; if it is darker by
                ' that much, this pixel is marked. Example with threshold 15: gray 100 beside 80
                ' differs by 20, so the right pixel turns black.
                aImgToPointGray_X = RGBtoGray(aBigImgToPoint(xs, ys).ToArgb) '把色翳按灰度值计算
                aImgToPointGray_Y = RGBtoGray(aBigImgToPoint(xs + 1, ys).ToArgb)
                aImgToPointGray_MinusX = RGBtoGray(aBigImgToPoint(xs, ys + 1).ToArgb)
                If aImgToPointGray_X - aImgToPointGray_Y >= theOutlineThreshold_255 Then '如果色翳值相减大于或等于设定轮廓值,' 
                    ' Opaque black marks an outline pixel. Cells never marked keep the default
                    ' Color.
                    aBigImgOutLine(xs + 1, ys) = Color.FromArgb(255, 00, 0, 0)
                Else
                    If aImgToPointGray_X - aImgToPointGray_Y <= 0 - theOutlineThreshold_255 Then '如果色翳值相减大于或等于设定轮廓值,' 
                        aBigImgOutLine(xs, ys) = Color.FromArgb(255, 00, 0, 0)
                    End If
                End If
                ' Same test against the pixel below, marking whichever of the two is darker.
                If aImgToPointGray_X - aImgToPointGray_MinusX >= theOutlineThreshold_255 Then '如果色翳值相减大于或等于设定轮廓值,' 
                    aBigImgOutLine(xs, ys + 1) = Color.FromArgb(255, 00, 0, 0)
                Else
                    If aImgToPointGray_X - aImgToPointGray_MinusX <= 0 - theOutlineThreshold_255 Then '如果色翳值相减大于或等于设定轮廓值,' 
                        aBigImgOutLine(xs, ys) = Color.FromArgb(255, 00, 0, 0)
                    End If
                End If

            Next
        Next

        Dim aBigTurnColorIMG As New Bitmap(aBigIMG)
        For ys = 0 To aBigIMG.Height - 1
            For xs = 0 To aBigIMG.Width - 1
                ' Comparing a Color with Nothing tests for the default Color, so every unmarked
                ' cell becomes opaque white.
                If aBigImgOutLine(xs, ys) = Nothing Then
                    aBigImgOutLine(xs, ys) = Color.FromArgb(255, 255, 255, 255)
                End If
                aBigTurnColorIMG.SetPixel(xs, ys, aBigImgOutLine(xs, ys))
            Next
        Next

        ' Cached copy of the little image's pixels, so the outline pass reads from the array.
        Dim aLittleImgIMG(aLittleIMG.Width, aLittleIMG.Height) As Color
        For ys = 0 To aLittleIMG.Height - 1
            For xs = 0 To aLittleIMG.Width - 1
                aLittleImgIMG(xs, ys) = aLittleIMG.GetPixel(xs, ys)
            Next
        Next

        Dim aLittleImgOutLine(aLittleIMG.Width, aLittleIMG.Height) As Color
        For ys = 0 To aLittleIMG.Height - 1
            For xs = 0 To aLittleIMG.Width - 1
                ' Same outline rule as for the big image, so the two outline images are directly
                ' comparable.
                aImgToPointGray_X = RGBtoGray(aLittleImgIMG(xs, ys).ToArgb) '把色翳按灰度值计算
                aImgToPointGray_Y = RGBtoGray(aLittleImgIMG(xs + 1, ys).ToArgb)
                aImgToPointGray_MinusX = RGBtoGray(aLittleImgIMG(xs, ys + 1).ToArgb)
                If aImgToPointGray_X - aImgToPointGray_Y >= theOutlineThreshold_255 Then '如果色翳值相减大于或等于设定轮廓值,' 
                    aLittleImgOutLine(xs + 1, ys) = Color.FromArgb(255, 00, 0, 0)
                Else
                    If aImgToPointGray_X - aImgToPointGray_Y <= 0 - theOutlineThreshold_255 Then '如果色翳值相减大于或等于设定轮廓值,' 
                        aLittleImgOutLine(xs, ys) = Color.FromArgb(255, 00, 0, 0)
                    End If
                End If
                If aImgToPointGray_X - aImgToPointGray_MinusX >= theOutlineThreshold_255 Then '如果色翳值相减大于或等于设定轮廓值,' 
                    aLittleImgOutLine(xs, ys + 1) = Color.FromArgb(255, 00, 0, 0)
                Else
                    If aImgToPointGray_X - aImgToPointGray_MinusX <= 0 - theOutlineThreshold_255 Then '如果色翳值相减大于或等于设定轮廓值,' 
                        aLittleImgOutLine(xs, ys) = Color.FromArgb(255, 00, 0, 0)
                    End If
                End If
            Next
        Next

        Dim aLittleTurnColorIMG As New Bitmap(aLittleIMG)
        For ys = 0 To aLittleIMG.Height - 1
            For xs = 0 To aLittleIMG.Width - 1
                If aLittleImgOutLine(xs, ys) = Nothing Then
                    aLittleImgOutLine(xs, ys) = Color.FromArgb(255, 255, 255, 255)
                End If
                aLittleTurnColorIMG.SetPixel(xs, ys, aLittleImgOutLine(xs, ys))
            Next
        Next

        Dim aAllPoints_IMG_like As New ArrayList
        ' The match loop compares cells with this colour, so only the marked black cells count.
        Dim cOutline As Color = Color.FromArgb(255, 00, 0, 0)

        ' The -1 leaves out the placement touching the bottom or right edge.
        Dim bHeight As Integer = aBigIMG.Height - aLittleIMG.Height - 1
        Dim bWidth As Integer = aBigIMG.Width - aLittleIMG.Width - 1
        FormMain.ImgFindingDone = False
        '直线测试轮
        For ybb = 0 To bHeight
            For xbb = 0 To bWidth
                Dim aLittleOutlineNum As Integer = 0, aMatchNum As Integer = 0
                ' Window bounds in big-image coordinates, inclusive at both ends.
                Dim cy1 As Integer = ybb, cy_2 As Integer = ybb + aLittleIMG.Height - 1
                Dim cx1 As Integer = xbb, cx_2 As Integer = xbb + aLittleIMG.Width - 1
                ' Skips the window's outer border. Only black pixels of the little outline are
                ' counted (aLittleOutlineNum), and aMatchNum counts those also black in the big
                ' outline.
                For cy = cy1 To cy_2 - 1
                    ' The row loop keeps the window's top row and drops only its bottom row, while
                    ' this column loop drops both the left and right columns.
                    For cx = cx1 + 1 To cx_2 - 1
                        If aLittleImgOutLine(cx - xbb, cy - ybb) = cOutline Then
                            If aBigImgOutLine(cx, cy) = cOutline Then
                                aMatchNum += 1
                            End If
                            aLittleOutlineNum += 1
                        End If
                    Next
                Next
                ' If the little image has no outline pixels inside the scanned area, 0/0 yields
                ' NaN, the comparison is False, and the placement is rejected. Example: 40 of 50
                ' outline pixels matched gives 0.8, which passes the default 0.55.
                If aMatchNum / aLittleOutlineNum >= theCorrecRate_100 / 100 Then '纳入相似色块轮廓点到相似点集合.'
                    Dim aXY_Correct As New myLib_Data_Structure.truXYZInt
                    ' Multiplying by the scale maps back to source coordinates, because the images
                    ' were divided by it. z holds the match percentage.
                    aXY_Correct.x = xbb * theScale : aXY_Correct.y = ybb * theScale : aXY_Correct.z = aMatchNum / aLittleOutlineNum * 100
                    aAllPoints_IMG_like.Add(aXY_Correct)
                End If
                ' Progress goes by row and stays under 100 inside the loop. With bHeight 98, the
                ' last row reports 99/100*100 = 99.
                FormMain.ImgFindingPercent = (ybb + 1) / (bHeight + 2) * 100
            Next
        Next

        FormMain.ImgFindingDone = True
        ' The bitmaps passed in are disposed here, so a caller must not use them after this call.
        theBigIMGSource.Dispose() : theLittleIMGSource.Dispose()
        Dim aIMGMax As New myLib_Data_Structure.truXYZInt : aIMGMax.z = 0
        If aAllPoints_IMG_like.Count > 0 Then
            For Each aPoint As myLib_Data_Structure.truXYZInt In aAllPoints_IMG_like
                ' The strict > keeps the first candidate with the top percentage, in row-by-row
                ' scan order.
                If aPoint.z > aIMGMax.z Then
                    aIMGMax.x = aPoint.x : aIMGMax.y = aPoint.y : aIMGMax.z = aPoint.z
                End If
            Next
            Dim aResult As New Point
            aResult.X = aIMGMax.x : aResult.Y = aIMGMax.y : Return aResult
        Else : aIMGMax.x = -1 : aIMGMax.y = -1
            Dim aResult As New Point : aResult.X = aIMGMax.x : aResult.Y = aIMGMax.y : Return aResult
        End If

    End Function

    ''' <summary>
    ''' Loads both files, delegates to FindIMG_In_IMG2, and disposes the loaded images through Using
    ''' when it returns.
    ''' </summary>
    Function FindIMG_In_IMG2_FilePath(ByVal theBigIMGName As String, ByVal theLittleIMGName As String, Optional ByVal theLittleScaleTo_EdgeLongLimit As Integer = 15, Optional ByVal theOutlineThreshold_255 As Integer = 15, Optional ByVal theCorrecRate_100 As Integer = 55, Optional ByVal theSpeed As Single = 1) As Point
        Using aBigIMGSource As Bitmap = CType(Image.FromFile(theBigIMGName), Bitmap), aLittleIMGSource As Bitmap = CType(Image.FromFile(theLittleIMGName), Bitmap)
            Return FindIMG_In_IMG2(aBigIMGSource, aLittleIMGSource, theLittleScaleTo_EdgeLongLimit, theOutlineThreshold_255, theCorrecRate_100, theSpeed)
        End Using
    End Function

    '从大图里寻找小图块，最附近的一个,返回查找到的小图块坐标xy，以左上角为起点的小图左上角顶点的相对大图的坐标。（未完成直线寻找，速度慢，成功率比findimgInimg2好一点，但更慢。）
    Function FindIMG_In_IMG3(ByVal theBigIMGSource As Bitmap, ByVal theLittleIMGSource As Bitmap, Optional ByVal theLittleImgMaxEdgeLong As Integer = 15, Optional ByVal theOutlineThreshold_255 As Integer = 15, Optional ByVal theCorrecRate_100 As Integer = 77) As Point
        Dim aResult As Point = New Point()
        aResult.X = -1
        aResult.Y = -1
        ' Same guard as in FindIMG_In_IMG: a little image larger than the big one shows a message
        ' and returns (-1,-1).
        If theLittleIMGSource.Width > theBigIMGSource.Width Or theLittleIMGSource.Height > theBigIMGSource.Height Then
            MsgBox(ResourceStrings.StringDecoder.Decode(2134)) : Return aResult
        End If
        Dim theLittleImgMaxEdge As Integer
        If theLittleIMGSource.Width < theLittleIMGSource.Height Then
            theLittleImgMaxEdge = theLittleIMGSource.Height
        Else
            theLittleImgMaxEdge = theLittleIMGSource.Width
        End If
        Dim theScale As Single
        If theLittleImgMaxEdge <= theLittleImgMaxEdgeLong Then '如果长度小于等于要求长度.'
            theScale = 1
        Else
            theScale = theLittleImgMaxEdgeLong / theLittleImgMaxEdge
        End If
        ' Resampled copies at the shared scale; theScale is a multiplier here, at most 1.
        Dim aBigIMG As New Bitmap(theBigIMGSource, theBigIMGSource.Width * theScale, theBigIMGSource.Height * theScale)
        Dim aLittleIMG As New Bitmap(theLittleIMGSource, theLittleIMGSource.Width * theScale, theLittleIMGSource.Height * theScale)
        Dim aBigImgGray(aBigIMG.Width, aBigIMG.Height) As Integer '轮廓数组
        Dim aBigImgOutline(aBigIMG.Width, aBigIMG.Height) As Boolean
        For yb = 0 To aBigIMG.Height - 1
            For xb = 0 To aBigIMG.Width - 1
                ' RGBtoGray yields 0..255, so theOutlineThreshold_255 is compared on that range.
                aBigImgGray(xb, yb) = RGBtoGray(aBigIMG.GetPixel(xb, yb).ToArgb()) '对大图进行灰度化.'
                aBigImgOutline(xb, yb) = False '初始化轮廓搜寻.'
            Next
        Next
        ' The image loaded here only gives the starting content of aBigColor and aLittleColor,
        ' which receive a black and white copy of each outline. The search itself reads only the
        ' Boolean arrays.
        Dim aBackgroundIMG As Image = Image.FromFile(Application.StartupPath & ResourceStrings.StringDecoder.Decode(2158))
        Dim aBigColor As New Bitmap(aBackgroundIMG, aBigIMG.Width, aBigIMG.Height)
        ' Starting at 1 and stopping at size-2 keeps the four neighbour indices inside the image.
        ' Border pixels stay non-outline.
        For yb = 1 To aBigIMG.Height - 2
            For xb = 1 To aBigIMG.Width - 2
                aBigColor.SetPixel(xb, yb, Color.FromArgb(0, 0, 0))
                ' Or evaluates all four tests. Example with threshold 15: a pixel of gray 120
                ' whose left neighbour is 100 differs by 20 and becomes outline.
                If Math.Abs(aBigImgGray(xb, yb) - aBigImgGray(xb - 1, yb)) >= theOutlineThreshold_255 Or
                    Math.Abs(aBigImgGray(xb, yb) - aBigImgGray(xb, yb - 1)) >= theOutlineThreshold_255 Or
                        Math.Abs(aBigImgGray(xb, yb) - aBigImgGray(xb + 1, yb)) >= theOutlineThreshold_255 Or
                            Math.Abs(aBigImgGray(xb, yb) - aBigImgGray(xb, yb + 1)) >= theOutlineThreshold_255 Then
                    aBigImgOutline(xb, yb) = True : aBigColor.SetPixel(xb, yb, Color.FromArgb(255, 255, 255))
                End If
            Next
        Next

        Dim aLittleImgGray(aLittleIMG.Width, aLittleIMG.Height) As Integer
        ' Sized by the big image's dimensions, but only the little image's area is written and
        ' read.
        Dim aLittleImgOutline(aBigIMG.Width, aBigIMG.Height) As Boolean
        ' Counts the little image's interior outline pixels; this is the base of the pre-check
        ' percentage below.
        Dim aLittleImgSum_Outline_Qty As Single = 0
        Dim aLittleImgSum_Outline_ClearQty As Single = 0
        For ys = 0 To aLittleIMG.Height - 1
            For xs = 0 To aLittleIMG.Width - 1
                aLittleImgGray(xs, ys) = RGBtoGray(aLittleIMG.GetPixel(xs, ys).ToArgb()) '对小图进行灰度化.'
                aLittleImgOutline(xs, ys) = False '初始化轮廓搜寻.'
            Next
        Next
        Dim aLittleColor As New Bitmap(aBackgroundIMG, aLittleIMG.Width, aLittleIMG.Height)
        For ys = 1 To aLittleIMG.Height - 2
            For xs = 1 To aLittleIMG.Width - 2
                aLittleColor.SetPixel(xs, ys, Color.FromArgb(0, 0, 0))
                If Math.Abs(aLittleImgGray(xs, ys) - aLittleImgGray(xs - 1, ys)) >= theOutlineThreshold_255 Or
                    Math.Abs(aLittleImgGray(xs, ys) - aLittleImgGray(xs, ys - 1)) >= theOutlineThreshold_255 Or
                        Math.Abs(aLittleImgGray(xs, ys) - aLittleImgGray(xs + 1, ys)) >= theOutlineThreshold_255 Or
                            Math.Abs(aLittleImgGray(xs, ys) - aLittleImgGray(xs, ys + 1)) >= theOutlineThreshold_255 Then
                    aLittleImgOutline(xs, ys) = True : aLittleImgSum_Outline_Qty += 1 : aLittleColor.SetPixel(xs, ys, Color.FromArgb(255, 255, 255))
                End If
            Next
        Next
        '以上完成图形轮廓数组建立.
        FormMain.ImgFindingDone = False

        Dim aAllPoints_IMG_like As New ArrayList
        ' Last valid top-left offsets, inclusive, so the window may touch the right and bottom
        ' edges.
        Dim bWidth As Integer = aBigIMG.Width - aLittleIMG.Width
        Dim bHeight As Integer = aBigIMG.Height - aLittleIMG.Height
        ' Columns are the outer loop here, so candidates are collected column by column, and ties
        ' in the final pick go to the leftmost, then topmost, placement.
        For xbb = 0 To bWidth
            For ybb = 0 To bHeight
                ' Counts the big image's outline pixels inside the window interior, for the
                ' pre-check.
                Dim aLittleImgSum_Outline_TestQty As Integer = 0
                For xs = 1 To aLittleIMG.Width - 2
                    For ys = 1 To aLittleIMG.Height - 2
                        If aBigImgOutline(xbb + xs, ybb + ys) = True Then aLittleImgSum_Outline_TestQty += 1
                    Next
                Next
                Dim aLittleImgSum_Outline_TestClearQty As Integer = 0
                ' Pre-check on counts, relative to the little image's outline total. Example: 50
                ' little outline pixels and 60 in the window differ by 20 percent, which is under
                ' 23 at rate 77, so the full comparison runs. With no little outline pixels the
                ' division gives NaN or Infinity and the comparison is False.
                If (Math.Abs(aLittleImgSum_Outline_TestQty - aLittleImgSum_Outline_Qty) * 100 / aLittleImgSum_Outline_Qty) < 100 - theCorrecRate_100 Then
                    '如果小图的测试图形与母图的要求图形色量差大于相似率要求，则放弃该图相似率计算
                    '测试完成轮廓数组是否满意.
                    For xs = 1 To aLittleIMG.Width - 2
                        For ys = 1 To aLittleIMG.Height - 2
                            ' Agreement counts both outline and non-outline positions, so large
                            ' plain areas raise the score as well.
                            If aBigImgOutline(xbb + xs, ybb + ys) = aLittleImgOutline(xs, ys) Then
                                aLittleImgSum_Outline_TestClearQty += 1 '整理轮廓允许误差范围内轮廓像素集.
                            End If
                        Next
                    Next
                End If
                ' Percentage over the (W-2)*(H-2) interior, rounded to Integer. Example: a 15x12
                ' little image has a 13x10 interior of 130; 110 agreeing gives 84.6, stored as 85.
                ' A window that failed the pre-check has a count of 0, so c is 0.
                Dim c As Integer = aLittleImgSum_Outline_TestClearQty * 100 / (aLittleIMG.Width - 2) / (aLittleIMG.Height - 2)
                If c >= theCorrecRate_100 Then
                    Dim aXY_Correct As myLib_Data_Structure.CorrectPoint
                    aXY_Correct.x = xbb : aXY_Correct.y = ybb : aXY_Correct.CRate = c
                    aAllPoints_IMG_like.Add(aXY_Correct)
                End If
            Next
        Next

        FormMain.ImgFindingDone = True
        If aAllPoints_IMG_like.Count > 0 Then '如果存在最大百分率集合.
            Dim aMaxCorrectPoint As myLib_Data_Structure.CorrectPoint
            aMaxCorrectPoint.x = -1
            aMaxCorrectPoint.y = -1
            aMaxCorrectPoint.CRate = 0
            For Each aEleY As myLib_Data_Structure.CorrectPoint In aAllPoints_IMG_like
                If aEleY.CRate > aMaxCorrectPoint.CRate Then aMaxCorrectPoint = aEleY '记录最大百分率
            Next
            ' Dividing by the scale of at most 1 converts the best scaled offset back to source
            ' pixels.
            aResult.X = aMaxCorrectPoint.x / theScale : aResult.Y = aMaxCorrectPoint.y / theScale
        End If
        Return aResult

    End Function

    '从大图里寻找小图块，最附近的一个,返回查找到的小图块坐标xy，以左上角为起点的小图左上角顶点的相对大图的坐标。（未完成直线寻找，速度慢，成功率比findimgInimg2好一点，但更慢。）
    Function FindIMG_In_IMG3_FilePath(ByVal theBigIMGName As String, ByVal theLittleIMGName As String, Optional ByVal theLittleScaleTo_EdgeLongLimit As Integer = 15, Optional ByVal theOutlineThreshold_255 As Integer = 15, Optional ByVal theCorrecRate_100 As Integer = 55, Optional ByVal theSpeed As Single = 1) As Point
        ' When called through this wrapper the rate defaults to 55, not the 77 default of
        ' FindIMG_In_IMG3; the value given is passed on as its rate.
        Using aBigIMGSource As Bitmap = CType(Image.FromFile(theBigIMGName), Bitmap), aLittleIMGSource As Bitmap = CType(Image.FromFile(theLittleIMGName), Bitmap)
            Return FindIMG_In_IMG3(aBigIMGSource, aLittleIMGSource, theLittleScaleTo_EdgeLongLimit, theOutlineThreshold_255, theCorrecRate_100)
        End Using
    End Function

    '按附近点查找指定的小图
    Function FindIcon_NearPoint(ByRef theControlForm As Form, ByVal theBasePoint As Point, ByVal theImgPathName As String, Optional ByVal theRangeType As Integer = 1, Optional theRange As Integer = 200, Optional ByVal theLittleImgMaxEdgeLong As Integer = 25, Optional ByVal theCorrectRate_100 As Integer = 77) As Point
        '返回绝对坐标
        If theRangeType = 1 Then '按给.
            ' Only theRangeType 1 is handled. Any other value skips the block and the function
            ' returns an empty Point (0,0), not (-1,-1).
            ' Captures a theRange-sized square whose bottom-left corner is the base point, so it
            ' covers the area up and to the right of it.
            Dim aBigIMGSource As Bitmap = CopyScreen(theControlForm, True, theBasePoint.X, theBasePoint.Y - theRange, theRange, theRange)
            ' The little image is loaded from file at full size before scaling.
            Dim aLittleIMGSource As Bitmap = CType(Image.FromFile(theImgPathName), Bitmap)
            Dim aResult As New Point : aResult.X = -1 : aResult.Y = -1
            If aLittleIMGSource.Width > aBigIMGSource.Width Or aLittleIMGSource.Height > aBigIMGSource.Height Then
                MsgBox(ResourceStrings.StringDecoder.Decode(2134)) : Return aResult
            End If
            Dim theLittleImgMaxEdge As Integer
            If aLittleIMGSource.Width < aLittleIMGSource.Height Then
                theLittleImgMaxEdge = aLittleIMGSource.Height
            Else
                theLittleImgMaxEdge = aLittleIMGSource.Width
            End If
            Dim theScale As Single
            If theLittleImgMaxEdge <= theLittleImgMaxEdgeLong Then '如果长度小于等于要求长度.'
                theScale = 1
            Else
                theScale = theLittleImgMaxEdgeLong / theLittleImgMaxEdge
            End If
            ' theRange is rescaled to the reduced capture, so it still marks the capture's bottom
            ' edge, where the base point lies, in the distance test below.
            theRange = theRange * theScale
            Dim aBigIMG As New Bitmap(aBigIMGSource, aBigIMGSource.Width * theScale, aBigIMGSource.Height * theScale)
            Dim aLittleIMG As New Bitmap(aLittleIMGSource, aLittleIMGSource.Width * theScale, aLittleIMGSource.Height * theScale)
            Dim aBigImgGray(aBigIMG.Width, aBigIMG.Height) As Integer
            For yb = 0 To aBigIMG.Height - 1
                For xb = 0 To aBigIMG.Width - 1
                    ' Gray again kept multiplied by 100, as in FindIMG_In_IMG.
                    aBigImgGray(xb, yb) = (aBigIMG.GetPixel(xb, yb).R * 30 + aBigIMG.GetPixel(xb, yb).G * 59 + aBigIMG.GetPixel(xb, yb).B * 11)
                Next
            Next
            Dim aLittleImgGray(aLittleIMG.Width, aLittleIMG.Height) As Integer
            Dim aLittleImgGraySum As Long = 0
            For ys = 0 To aLittleIMG.Height - 1
                For xs = 0 To aLittleIMG.Width - 1
                    aLittleImgGray(xs, ys) = (aLittleIMG.GetPixel(xs, ys).R * 30 + aLittleIMG.GetPixel(xs, ys).G * 59 + aLittleIMG.GetPixel(xs, ys).B * 11)
                    aLittleImgGraySum = aLittleImgGraySum + aLittleImgGray(xs, ys)
                Next
            Next
            Dim aLittleIMSum_Ave As Integer = aLittleImgGraySum / aLittleIMG.Height / aLittleIMG.Width '计算小图平均灰度值.'
            Dim aLittleImgOutLine(aLittleIMG.Width, aLittleIMG.Height) As Boolean '判断小图色块是否为前景.'
            For ys = 0 To aLittleIMG.Height - 1 '判断小图色块是否为前景.'
                For xs = 0 To aLittleIMG.Width - 1 '判断小图色块是否为前景.'
                    If aLittleImgGray(xs, ys) >= aLittleIMSum_Ave Then
                        aLittleImgOutLine(xs, ys) = True
                    Else : aLittleImgOutLine(xs, ys) = False
                    End If
                Next
            Next
            FormMain.ImgFindingDone = False
            Dim aAllPoints_IMG_like As New ArrayList
            '以下开始查找大图.
            For ybb = 0 To aBigIMG.Height - aLittleIMG.Height - 1
                For xbb = 0 To aBigIMG.Width - aLittleIMG.Width - 1
                    aLittleImgGraySum = 0
                    For ys = 0 To aLittleIMG.Height - 1 '循环抓取每图取小图的灰度值.'
                        For xs = 0 To aLittleIMG.Width - 1 '循环抓取每图取小图的灰度值.'
                            aLittleImgGraySum = aLittleImgGraySum + aBigImgGray(xbb + xs, ybb + ys)
                        Next
                    Next
                    ' Each window is thresholded at its own mean, as in FindIMG_In_IMG. There is
                    ' no foreground-count pre-check here, so every placement is fully compared.
                    aLittleIMSum_Ave = aLittleImgGraySum / aLittleIMG.Height / aLittleIMG.Width  '计算小图平均灰度值.'
                    Dim aWindowOutLine(aLittleIMG.Width - 1, aLittleIMG.Height - 1) As Boolean '判断小图色块是否为前景.'
                    '以下开始测试. 开始点:(xbb, ybb) 终止点: (xbb + aLittleIMG.Width, ybb + aLittleIMG.Height).
                    For ys = 0 To aLittleIMG.Height - 1
                        For xs = 0 To aLittleIMG.Width - 1 '判断小图色块是否为前景.'
                            If aBigImgGray(xbb + xs, ybb + ys) >= aLittleIMSum_Ave Then
                                aWindowOutLine(xs, ys) = True '判断小图色块是否为前景.'
                            Else : aWindowOutLine(xs, ys) = False
                            End If
                        Next
                    Next
                    '计算如当前位图的图形轮廓与要求的图型轮廓的相似率.'
                    Dim aMatchNum As Integer = 0
                    For ys = 0 To aLittleIMG.Height - 1
                        For xs = 0 To aLittleIMG.Width - 1
                            If aLittleImgOutLine(xs, ys) = aWindowOutLine(xs, ys) Then aMatchNum = aMatchNum + 1
                        Next
                    Next
                    ' Same agreement percentage as FindIMG_In_IMG; every passing placement is kept
                    ' as a candidate.
                    If aMatchNum / aLittleIMG.Width / aLittleIMG.Height * 100 >= theCorrectRate_100 Then '纳入相似色块轮廓点到相似点集合.'
                        Dim aXY_Correct As myLib_Data_Structure.CorrectPoint
                        aXY_Correct.x = xbb : aXY_Correct.y = ybb : aXY_Correct.CRate = aMatchNum / aLittleIMG.Width / aLittleIMG.Height * 100
                        aAllPoints_IMG_like.Add(aXY_Correct)
                    End If
                    If aBigIMG.Height - aLittleIMG.Height > 0 Then '如果最后要计算纵向值,用纵向值作为百分数基数.'
                        FormMain.ImgFindingPercent = ybb / (aBigIMG.Height - aLittleIMG.Height) * 100
                    ElseIf aBigIMG.Width - aLittleIMG.Width > 0 Then '如果最后计算横向值,那么用横向值作为百分数基数.'
                        FormMain.ImgFindingPercent = xbb / (aBigIMG.Width - aLittleIMG.Width) * 100
                    Else
                        FormMain.ImgFindingPercent = 100
                    End If
                Next
            Next
            FormMain.ImgFindingDone = True
            If aAllPoints_IMG_like.Count > 0 Then '如果存在相似点集合.
                Dim aMaxCorrectPoint As myLib_Data_Structure.CorrectPoint
                ' A starting point far away, so any real candidate is nearer to the base point.
                aMaxCorrectPoint.x = 10000
                aMaxCorrectPoint.y = 10000
                aMaxCorrectPoint.CRate = 0
                For Each aEleY As myLib_Data_Structure.CorrectPoint In aAllPoints_IMG_like
                    ' Candidates are ranked by squared distance from (0, theRange), the capture's
                    ' bottom-left corner where the base point lies, not by match rate. Example
                    ' with theRange 100: a candidate at (10,80) scores 100 + 400 = 500.
                    If Math.Pow(aEleY.x, 2) + Math.Pow(theRange - aEleY.y, 2) < Math.Pow(aMaxCorrectPoint.x, 2) + Math.Pow(theRange - aMaxCorrectPoint.y, 2) Then
                        aMaxCorrectPoint = aEleY '记录离基点最近的点
                    End If
                Next
                ' The capture's top edge is theBasePoint.Y - theRange. Example at scale 1 with
                ' range 200 and base (500,400): a candidate at scaled y 150 gives (150-200)+400 =
                ' 350, which is 150 below the capture top at 200.
                aResult.X = aMaxCorrectPoint.x / theScale + theBasePoint.X : aResult.Y = (aMaxCorrectPoint.y - theRange) / theScale + theBasePoint.Y
            End If
            Return aResult
        End If
    End Function

    Function FindIcon_XYOnScreen(ByRef theControlForm As Form, ByVal theLittleIMGFile As String, Optional ByVal theLittleImgMaxEdgeLong As Integer = 15, Optional ByVal theOffsetX As Integer = 0, Optional ByVal theOffsetY As Integer = 0, Optional ByVal theWidth As Integer = 0, Optional ByVal theHeight As Integer = 0, Optional ByVal FindIMG_theCorrecRate_100 As Integer = 77) As Point
        ' Width or height 0 make CopyScreen use the full primary-screen size, and the form is
        ' hidden during the capture.
        Dim aBigIMG As New Bitmap(CopyScreen(theControlForm, True, theOffsetX, theOffsetY, theWidth, theHeight))
        ' Writes the capture as a PNG to a fixed file name taken from the resource strings.
        aBigIMG.Save(ResourceStrings.StringDecoder.Decode(2216), System.Drawing.Imaging.ImageFormat.Png)
        Dim aLittleIMG As Bitmap = CType(Image.FromFile(theLittleIMGFile), Bitmap)
        '按Icon颜色轮廓图找图.
        Dim a As Point = FindIMG_In_IMG3(aBigIMG, aLittleIMG, theLittleImgMaxEdgeLong, theCorrecRate_100:=FindIMG_theCorrecRate_100)
        ' The capture origin is added only when something was found, so (-1,-1) is returned
        ' unchanged.
        If a.X > -1 Then
            a.X = theOffsetX + a.X : a.Y = theOffsetY + a.Y
        End If
        Return a
    End Function

    '查找指定窗口中的小图，借助结果坐标参数.
    Function FindFormIcon_XYOnScreen(ByRef theControlForm As Form, ByVal theHandle As Integer, ByVal theLittleIMG As String, Optional ByVal theOffsetX As Integer = 0, Optional ByVal theOffsetY As Integer = 0, Optional ByVal theWidth As Integer = 0, Optional ByVal theHeight As Integer = 0, Optional ByVal FormMove As Boolean = False, Optional ByVal FormX As Integer = 0, Optional ByVal FormY As Integer = 0, Optional ByVal FormResize As Boolean = False, Optional ByVal FormWidth As Integer = 0, Optional ByVal FormHeight As Integer = 0, Optional ByVal FindIMG_theLittleImgMaxEdgeLongLimit As Integer = 20, Optional ByVal FindIMG_theCorrecRate_100 As Integer = 55) As Point
        WindowHelper.SendMessage_Restore(theHandle, 1)
        If FormMove Then
            WindowHelper.SetWinPos(CStr(theHandle), FormX, FormY, 1)
        End If
        If FormResize Then
            WindowHelper.SetWinSize(CStr(theHandle), FormWidth, FormHeight, 1)
        End If
        WindowHelper.SetWindowForeground(CStr(theHandle), 1)
        ' The rectangle is read only after the optional move and resize, so the region is computed
        ' from the window's placement after those calls.
        Dim aFormRec As Rectangle = WindowHelper.GetWinRec(theHandle)
        '定窗口显示采样区实际位置.
        Dim aXOnForm As Integer = aFormRec.Left + theOffsetX
        Dim aYOnForm As Integer = aFormRec.Top + theOffsetY
        Dim aWidthOnForm As Integer, aHeightOnForm As Integer
        ' A width or height of 0 or less means the whole window width or height.
        If theWidth > 0 Then
            aWidthOnForm = theWidth
        Else
            aWidthOnForm = aFormRec.Width
        End If
        If theHeight > 0 Then
            aHeightOnForm = theHeight
        Else
            aHeightOnForm = aFormRec.Height
        End If
        '拷屏,
        Dim aBigIMG As New Bitmap(CopyScreen(theControlForm, True, aXOnForm, aYOnForm, aWidthOnForm, aHeightOnForm))
        ' Loads the little image straight from the path given in theLittleIMG.
        Dim alittleIMG As New Bitmap(theLittleIMG)
        ' FindIMG_theLittleImgMaxEdgeLongLimit becomes FindIMG_In_IMG3's edge limit; the outline
        ' threshold keeps its default.
        Dim a As Point = FindIMG_In_IMG3(aBigIMG, alittleIMG, FindIMG_theLittleImgMaxEdgeLongLimit, theCorrecRate_100:=FindIMG_theCorrecRate_100)
        If a.X > -1 Then
            a.X = aXOnForm + a.X : a.Y = aYOnForm + a.Y
        End If
        Return a
    End Function

    '查找指定窗口中的小图，借助结果坐标参数.
    Function FindFormIcon_XYOffsetForm(ByRef theControlForm As Form, ByVal theHandle As Integer, ByVal theLittleIMG As String, Optional ByVal theOffsetX As Integer = 0, Optional ByVal theOffsetY As Integer = 0, Optional ByVal theWidth As Integer = 0, Optional ByVal theHeight As Integer = 0, Optional ByVal FormMove As Boolean = False, Optional ByVal theFormX As Integer = 0, Optional ByVal theFormY As Integer = 0, Optional ByVal FormResize As Boolean = False, Optional ByVal theFormWidth As Integer = 0, Optional ByVal theFormHeight As Integer = 0, Optional ByVal FindIMG_theLittleImgMaxEdgeLongLimit As Integer = 15, Optional ByVal FindIMG_theCorrecRate_100 As Integer = 55) As Point
        ' Gets the match in screen coordinates, then subtracts the point read from GetWinPos to
        ' express it relative to that position.
        Dim a As Point = FindFormIcon_XYOnScreen(theControlForm, theHandle, theLittleIMG, theOffsetX, theOffsetY, theWidth, theHeight, FormMove, theFormX, theFormY, FormResize, theFormWidth, theFormHeight, FindIMG_theLittleImgMaxEdgeLongLimit, FindIMG_theCorrecRate_100)
        '获得窗口的左上角坐标xy并计算.以下是函数内区别的开始.'
        Dim thePointFrm As Point = GetWinPos(theHandle)
        ' And evaluates both sides. Both the match and the position must be non-negative,
        ' otherwise the result is (-1,-1).
        If a.X > -1 And thePointFrm.X > -1 Then
            a.X = a.X - thePointFrm.X : a.Y = a.Y - thePointFrm.Y
        Else
            a.X = -1 : a.Y = -1
        End If
        Return a
    End Function

    '获取缩小照片
    Function getLittleJpg_from_BigIMG(theSourceIMGPath As String, ByVal theNailWidth As Integer, ByVal theNailHeight As Integer, ByVal theThumbNailPath_toSave As String) As Boolean
        Dim img As System.Drawing.Image
        Try
            img = System.Drawing.Image.FromFile(theSourceIMGPath)
        Catch ex As Exception
            Return False
        End Try

        ' af records the copy's pixel format so Clone produces the crop in the same format.
        Dim bmp As New System.Drawing.Bitmap(img, img.Width, img.Height)
        Dim af As System.Drawing.Imaging.PixelFormat = bmp.PixelFormat

        Dim w, h, x, y As Integer
        Dim r As System.Drawing.Rectangle

        ' A source that is relatively wider than the target is trimmed equally on left and right;
        ' otherwise top and bottom are trimmed. Example: 800x600 to 100x100 gives 8 > 6, so w =
        ' 600, x = 100 and the crop is 600x600 at (100,0).
        If (img.Width / theNailWidth > img.Height / theNailHeight) Then
            w = img.Height / theNailHeight * theNailWidth
            x = (img.Width - w) / 2
            h = img.Height
            y = 0
        Else
            w = img.Width
            x = 0
            h = img.Width / theNailWidth * theNailHeight
            y = (img.Height - h) / 2
        End If

        r = New System.Drawing.Rectangle(x, y, w, h)
        Dim bmpCut As System.Drawing.Bitmap = bmp.Clone(r, af)
        Dim tt As Double
        ' The ratio of crop width to target width; dividing both crop sides by it keeps the
        ' aspect. In the example, tt is 6 and the result is 100x100.
        tt = bmpCut.Width / theNailWidth '等比

        Dim bmpSmall As Bitmap
        bmpSmall = New Bitmap(bmpCut, bmpCut.Width / tt, bmpCut.Height / tt)

        Try
            bmpSmall.Save(theThumbNailPath_toSave, System.Drawing.Imaging.ImageFormat.Jpeg)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '抓一分辨率的图无key的.
    Function CopyScreenNoKey(ByVal theWidth As Integer, ByVal theHeight As Integer, ByRef theControlForm As Form, Optional ByVal MeHide As Boolean = True, Optional ByVal theX As Integer = 0, Optional ByVal theY As Integer = 0) As Bitmap
        ' Hiding the form and waiting 500 ms keeps it out of the capture.
        If MeHide Then
            theControlForm.Hide() : WaitingMilliSeconds(500)
        End If
        Dim sp As New Point(0, 0)
        ' The captured size and origin come only from the primary screen's bounds, starting at
        ' (0,0).
        Dim size As New Size(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
        Dim theImg As New Bitmap(size.Width, size.Height) '传图：Bitmap
        Dim theGraphics As Graphics = Graphics.FromImage(theImg) 'Bitmap 转为 Graphics.
        theGraphics.CopyFromScreen(sp, sp, size)
        If MeHide Then theControlForm.Show()
        Return theImg
    End Function

    ''' <summary>
    ''' Backing field for GetWinPos. It starts as the default Point (0,0).
    ''' </summary>
    Private _getWindowPosition As Point
    ''' <summary>
    ''' Indexed by a window handle, but both accessors read and write only the single module field.
    ''' </summary>
    Private Property GetWinPos(ByVal theHandle As Integer) As Point
        Get
            Return _getWindowPosition
        End Get
        Set(value As Point)
            _getWindowPosition = value
        End Set
    End Property


    '抓一分辨率的完整的图.
    Function CopyScreen(ByRef theControlForm As Form, Optional ByVal MeHide As Boolean = False, Optional ByVal theX As Integer = 0, Optional ByVal theY As Integer = 0, Optional ByVal theWidth As Integer = -1, Optional ByVal theHeight As Integer = -1, Optional ByVal theSpeed As Single = 1) As Bitmap
        If MeHide Then
            theControlForm.Hide() : Waiting(theSpeed * 6)
        End If
        Dim aResultImg As Bitmap
        ' Tries up to 10 captures. If the clipboard holds no image, GetImage returns Nothing, the
        ' Width access throws, and the Catch waits and tries again; after the last the result is
        ' Nothing.
        Dim aTries As Integer = 0
        Do While aTries < 10
            Try
                ' A value of -1 or 0 takes the full primary-screen width or height.
                If theWidth <= 0 Then
                    Dim screenBound As Rectangle = Screen.PrimaryScreen.Bounds
                    theWidth = screenBound.Width
                End If
                If theHeight <= 0 Then
                    Dim screenBound As Rectangle = Screen.PrimaryScreen.Bounds
                    theHeight = screenBound.Height
                End If
                SendKey(ResourceStrings.StringDecoder.Decode(2266), "", ResourceStrings.StringDecoder.Decode(2278), True, 1)
                Waiting(theSpeed * 3)
                Dim aCheckImg As Bitmap = CType(Clipboard.GetImage, Bitmap)
                ' Width and height are resolved before this, so the result is exactly the
                ' requested size even if the clipboard image is smaller.
                aResultImg = New Bitmap(theWidth, theHeight)
                For xs = 1 To aCheckImg.Width - 1
                    ' The strict < on both sides means a pixel is copied only when theX < xs <
                    ' theX + theWidth. With theX = 10 and width 100, xs 11..109 fill result
                    ' columns 1..99, so result column 0 is never written; rows work the same way.
                    If theX < xs And xs < theX + theWidth Then
                        For ys = 1 To aCheckImg.Height - 1
                            If theY < ys And ys < theY + theHeight Then
                                aResultImg.SetPixel(xs - theX, ys - theY, aCheckImg.GetPixel(xs, ys))
                            End If
                        Next
                    End If
                Next
                ' Leaves the retry loop after the first capture that did not throw.
                Exit Do
            Catch ex As Exception
                aTries += 1
                Waiting(theSpeed * 3)
            End Try
        Loop
        ' The form is shown again whether or not a capture succeeded.
        If MeHide Then theControlForm.Show()
        Return aResultImg
    End Function

    'ARGB值XYZ平分数值,绿+红连续出现，青绿色，绿+蓝 同时出现，靛蓝色，蓝+红连续出现，紫色，有绿，有红，无蓝，黄色，有绿，无红，无蓝，绿色，有绿，无红，有蓝，青色，有绿，无红，无蓝，黄色，无绿，有红，有蓝，紫色.
    Private Function ARGBtoR_G_B(theRGBValue As Long) As truXYZInt
        Dim aResult As truXYZInt
        aResult.x = (theRGBValue >> 16) And 255 : aResult.y = (theRGBValue >> 8) And 255 : aResult.z = theRGBValue And 255 : Return aResult
    End Function

    '将RGB颜色值转置为灰度值
    Private Function RGBtoGray(theRGBValue As Long) As Integer
        Dim a As truXYZInt = ARGBtoR_G_B(theRGBValue) : Return CInt((a.x * 30 + a.y * 59 + a.z * 11) / 100)
    End Function

    '颜色值的色彩方向判定
    Private Function getColorLook(theRGBColorNum As Long) As String
        Dim aColor_R As Integer = (theRGBColorNum >> 16) And 255
        Dim aColor_G As Integer = (theRGBColorNum >> 8) And 255
        Dim aColor_B As Integer = theRGBColorNum And 255
        '判断颜色色系：绿+红连续出现，青绿色，绿+蓝 同时出现，靛蓝色，蓝+红连续出现，紫色，有绿，有红，无蓝，黄色，有绿，无红，无蓝，绿色，
        '               有绿，无红，有蓝，青色，有绿，无红，无蓝，黄色，无绿，有红，有蓝，紫色.
        If aColor_B > aColor_G > aColor_R Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2292)
        ElseIf aColor_B > aColor_R > aColor_G Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2306)
        ElseIf aColor_G > aColor_B > aColor_R Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2320)
        ElseIf aColor_G > aColor_R > aColor_B Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2334)
        ElseIf aColor_R > aColor_B > aColor_G Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2348)
        ElseIf aColor_R > aColor_G > aColor_B Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2362)
        ElseIf aColor_B = aColor_G > aColor_R Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2376)
            '若所有形状色块，已经处理为黑白,则一下排除.
        ElseIf aColor_B = aColor_R > aColor_G Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2398)
        ElseIf aColor_G = aColor_R > aColor_B Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2420)
        ElseIf aColor_B = aColor_G < aColor_R Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2442)
        ElseIf aColor_B = aColor_R < aColor_G Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2464)
        ElseIf aColor_G = aColor_R < aColor_B Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2486)
        ElseIf aColor_B = aColor_G = aColor_R Then
            getColorLook = ResourceStrings.StringDecoder.Decode(2508)
        End If
    End Function

    'RGB色彩矩阵(小图)
    Private Function GetPixelsRGB(ByVal theBitmap As Bitmap, Optional ByVal theX As Integer = 0, Optional ByVal theY As Integer = 0, Optional ByVal theWidth As Integer = 0, Optional ByVal theHeight As Integer = 0) As Color(,)
        If theWidth = 0 Then theWidth = theBitmap.Width
        If theHeight = 0 Then theHeight = theBitmap.Height
        Dim theFullTrueBuffer(theWidth - 1, theHeight - 1) As Color
        For ys = theY To theY + theHeight - 1
            For xs = theX To theX + theWidth - 1
                theFullTrueBuffer(xs - theX, ys - theY) = theBitmap.GetPixel(xs, ys)
            Next
        Next
        Return theFullTrueBuffer
    End Function
    '把指令文件夹的所有图片焊制水印到文件中
    Function WaterMarkIMG_in_File(ByVal theIntroFilePath As String) As Boolean
        Dim sr As New System.IO.StreamReader(theIntroFilePath, False)
        Dim theFullTxt As String = sr.ReadToEnd() : sr.Close()
        ' The folder is found by removing the part of the path after a separator taken from the
        ' resource strings and appending a fixed suffix.
        Dim aFilesPath As String = Replace(theIntroFilePath, fl_String.GetAfter(theIntroFilePath, ResourceStrings.StringDecoder.Decode(2520)), "") & ResourceStrings.StringDecoder.Decode(2526)
        Dim aPaths() As String = IO.Directory.GetFiles(aFilesPath)
        For Each JpgPath In aPaths
            ' Opened only to read its size for placing the watermark; CreateIMGWater loads the
            ' file again itself.
            Dim Img As System.Drawing.Image = System.Drawing.Image.FromFile(JpgPath)
            Dim aIMGWaterName As String = Replace(JpgPath, ResourceStrings.StringDecoder.Decode(2538) & fl_String.GetAfter(JpgPath, ResourceStrings.StringDecoder.Decode(2538)), ResourceStrings.StringDecoder.Decode(2544))
            ' The watermark goes in a 141x30 rectangle ending 10 px from the right edge and 18 px
            ' from the bottom. Example: on an 800x600 image it spans (649,552) to (790,582).
            CreateIMGWater(JpgPath, ResourceStrings.StringDecoder.Decode(2560), Img.Width - 151, Img.Height - 48, 141, 30, aIMGWaterName)
            Img.Dispose()
            ' Replaces every occurrence of the old path in the text, not just the first.
            theFullTxt = Replace(theFullTxt, JpgPath, aIMGWaterName)
        Next
        ' False overwrites the original file instead of appending.
        Dim sw As New IO.StreamWriter(theIntroFilePath, False)
        sw.Write(theFullTxt)
        sw.Close()
        Return True
    End Function

    '创建水印IMG
    Function CreateIMGWater(ByVal IMGName As String, ByVal WaterIMGName As String, ByVal PRectLeft As Integer, ByVal PRectTop As Integer, ByVal PRectWidth As Integer, ByVal PRectHeight As Integer, ByVal ResultIMGName_jpg As String) As Boolean
        Dim imgWorking As System.Drawing.Image = Image.FromFile(IMGName)
        Dim gGraphicsPainter As Graphics = System.Drawing.Graphics.FromImage(imgWorking)
        'Create image and Graphics .    
        Dim imgMarkWater As System.Drawing.Image = System.Drawing.Image.FromFile(WaterIMGName)
        ' Size is checked with the watermark's own dimensions, strictly smaller on both axes, even
        ' though it is then drawn stretched to the given rectangle.
        If imgMarkWater.Width < imgWorking.Width And imgMarkWater.Height < imgWorking.Height Then
            '决定对位.'从底向上，从右向左摆上水印图.
            Dim theRect As New System.Drawing.Rectangle(PRectLeft, PRectTop, PRectWidth, PRectHeight)
            gGraphicsPainter.DrawImage(imgMarkWater, theRect)
            'Draw watermark.
            Try
                imgWorking.Save(ResultIMGName_jpg, System.Drawing.Imaging.ImageFormat.Jpeg)
            Catch ex As Exception
                MsgBox(ResourceStrings.StringDecoder.Decode(2674) & ResultIMGName_jpg)
            End Try
            ' The Graphics is disposed before the images it was drawing on.
            gGraphicsPainter.Dispose() : imgMarkWater.Dispose() : imgWorking.Dispose()
            Return True
        Else
            '未产生水印的情况下. 
            Try
                ' The image is still saved unchanged under the result name, so the text file's new
                ' reference points to an existing file.
                imgWorking.Save(ResultIMGName_jpg, System.Drawing.Imaging.ImageFormat.Jpeg)
            Catch ex As Exception
                MsgBox(ResourceStrings.StringDecoder.Decode(2674) & ResultIMGName_jpg)
            End Try
            gGraphicsPainter.Dispose() : imgMarkWater.Dispose() : imgWorking.Dispose()
            Return False
        End If
    End Function
End Module
