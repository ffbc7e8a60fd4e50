''' <summary>
''' The ffmpeg members the audio steps rest on, on recordings made with ffmpeg.
''' </summary>
Public Class AudioTests
    ''' <summary>
    ''' Shared fields are set up once, so every test here uses the same 8 s recording.
    ''' </summary>
    Private Shared ReadOnly theFolder As String = NewFolder()
    ' A 0.3 s gap at 1 s, a 2 s pause from 3 s, tone to 8 s.
    Private Shared ReadOnly theWav As String = MakeRecording(Path.Combine(theFolder, "pause.wav"), 8, "between(t,1,1.3)+between(t,3,5)")

    <Fact>
    Public Sub TheLengthIsReadBackAndAPieceIsCutToTheAskedLengthOrToTheEnd()
        Dim theForm As New PopTitleAutoPr3.FormMain
        Dim theFfmpeg As String = Application.StartupPath & "\FFMPEG.EXE"
        Assert.Equal(8.0F, CSng(CallMember(theForm, "GetAudioDurationByFfmpegEXEinCMD", theFfmpeg, theWav)), 1)
        Dim thePiece As String = Path.Combine(theFolder, "piece.m4a")
        ' A 2 s cut from 1.5 s, measured with ffprobe instead of ffmpeg.
        CallMember(theForm, "SplitAudioWithFfmpeg", theFfmpeg, theWav, 1.5, 2.0, thePiece, False, True)
        Assert.Equal(2.0F, CSng(CallMember(theForm, "GetAudioDurationByFfmpegEXEinCMD", Application.StartupPath & "\Ffmpeg\ffprobe.exe", thePiece)), 1)
        ' From 5 s with these flags, the test expects 3 s, the rest of the recording, not the 2 s
        ' asked for.
        CallMember(theForm, "SplitAudioWithFfmpeg", theFfmpeg, theWav, 5.0, 2.0, thePiece, True, False)
        Assert.Equal(3.0F, CSng(CallMember(theForm, "GetAudioDurationByFfmpegEXEinCMD", theFfmpeg, thePiece)), 1)
        Assert.Equal(0.0F, CSng(CallMember(theForm, "GetAudioDurationByFfmpegEXEinCMD", theFfmpeg, Path.Combine(theFolder, "none.wav"))))
    End Sub

    <Fact>
    Public Sub TheSplitTimeFallsInTheWidestPauseAndIsZeroWithoutAPicture()
        Dim theForm As New PopTitleAutoPr3.FormMain
        Dim theSplit As Single = CSng(CallMember(theForm, "getMaxSplitTime", theWav, "", Path.Combine(theFolder, "cache")))
        ' The 3–5 s pause is wider than the 0.3 s gap, so the split falls in it, give or take 0.1
        ' s.
        Assert.InRange(theSplit, 2.9F, 5.1F)
        Assert.Equal(0.0F, CSng(CallMember(theForm, "getMaxSplitTime", Path.Combine(theFolder, "none.wav"), "", Path.Combine(theFolder, "empty"))))
    End Sub

    <Fact>
    Public Sub FrameNumbersRoundHalfUp()
        Dim theForm As New PopTitleAutoPr3.FormMain
        Assert.Equal(3, CInt(CallMember(theForm, "SiSheWuRu", 2.5)))
        Assert.Equal(2, CInt(CallMember(theForm, "SiSheWuRu", 2.49)))
        ' −2.5 gives −2: halves go toward positive infinity, neither away from zero nor to even,
        ' which would make 2.5 into 2.
        Assert.Equal(-2, CInt(CallMember(theForm, "SiSheWuRu", -2.5)))
    End Sub
End Class
