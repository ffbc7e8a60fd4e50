''' <summary>
''' The program's parts that no job reaches yet: the picture search, the screen copy and the text
''' splitting and decoding.
''' </summary>
Public Class PartsTests
    <Fact>
    Public Sub ThePictureSearchFindsALargePieceAndSaysWhenNoneMatches()
        ' A fixed seed gives the same noise on each run, and random pixels let a 100×100 piece
        ' match only where it was cut.
        Dim theRandom As New Random(7)
        Using theBig As New Bitmap(120, 110)
            For y As Integer = 0 To theBig.Height - 1
                For x As Integer = 0 To theBig.Width - 1
                    theBig.SetPixel(x, y, Color.FromArgb(theRandom.Next(256), theRandom.Next(256), theRandom.Next(256)))
                Next
            Next
            ' Cut at (13, 6), so the search must return that top-left corner.
            Using thePiece As Bitmap = theBig.Clone(New Rectangle(13, 6, 100, 100), theBig.PixelFormat), theOther As New Bitmap(100, 100)
                Assert.Equal(New Point(13, 6), PopTitleAutoPr3.fl_Image.findImgInImg(theBig, thePiece))
                For y As Integer = 0 To 99
                    theOther.SetPixel(y, y, Color.White)
                Next
                ' A blank picture with one white diagonal matches nowhere, which the search
                ' reports as (−1, −1).
                Assert.Equal(New Point(-1, -1), PopTitleAutoPr3.fl_Image.findImgInImg(theBig, theOther))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AScreenCopyThatHidesTheFormShowsItAgain()
        OnUiThread(Sub()
                       Dim theForm = Started(Nothing)
                       Using theCopy = PopTitleAutoPr3.fl_Image.CopyScreenNoKey(10, 10, theForm)
                           Assert.True(theForm.Visible)
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheTextPartsTakeEmptyFieldsAndCharactersPastTheBasicPlane()
        Assert.Equal({""}, PopTitleAutoPr3.Publics.SplitCnAndEn_into_Sebrat("").Cast(Of String))
        ' Two tabs split into three empty fields: empty fields are kept, and an empty text still
        ' gives one.
        Assert.Equal({"", "", ""}, PopTitleAutoPr3.Publics.SplitCnAndEn_into_Sebrat(vbTab & vbTab).Cast(Of String))
        ' The emoji is a surrogate pair of four UTF-8 bytes and must come back whole.
        Assert.Equal("a😀b", PopTitleAutoPr3.fl_GetFileEncoding.UTFToUnicode(Text.Encoding.UTF8.GetBytes("a😀b")))
    End Sub
End Class
