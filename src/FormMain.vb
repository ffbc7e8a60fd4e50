Imports System.Threading
Imports System.Drawing
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports System.Runtime.Serialization.Formatters.Binary
Imports RestSharp
Imports Microsoft.VisualBasic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the audio-splitting step keeps its Thread object here; the other steps are tracked by
    ''' their state strings alone.
    ''' </summary>
    Private theTd_SplitAudioToPice As System.Threading.Thread

    Private theRecs As Integer
    Private theFS() As frmPickWinRecShow
    Private thePrItemNewFrmHandle As Integer
    Private theBitMap As Bitmap
    ''' <summary>
    ''' All four names start as Nothing; Len() on them gives 0, while .Length throws.
    ''' </summary>
    Private theFilePath As String, theFileName As String, theFileNameNoEx As String, theTotalName As String
    Private thePoint As Point
    Private theRec As Rectangle
    Private theStr As String
    Private theHandle As Integer
    ''' <summary>
    ''' ArrayList holds Object, so each item must be cast back when read and a wrong type fails only
    ''' at run time.
    ''' </summary>
    Private theHandles As ArrayList
    Private _fileIndex As Integer

    Private components As System.ComponentModel.IContainer

    Friend WithEvents PrSrtRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FcSrtRadio As System.Windows.Forms.RadioButton
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents rdbLangu_En As System.Windows.Forms.RadioButton
    Friend WithEvents rdbLangu_Pu As System.Windows.Forms.RadioButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents rbtCenter As System.Windows.Forms.RadioButton
    Friend WithEvents rbtLeft As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents VgSrtRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents cbxUILanguage As System.Windows.Forms.CheckBox
    Friend WithEvents BbsWebBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents btnFeedback As System.Windows.Forms.Button

    ''' <summary>
    ''' Win32 GetKeyState: a negative result (high bit set) means the key is down at the time of the
    ''' call; bit 0 set means a toggle key such as Caps Lock is on.
    ''' </summary>
    Public Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short


    ''' <summary>
    ''' The step the settings handlers return to: the step's start value, as resetProj sets it.
    ''' </summary>
    Private theDefStep As String = "空"
    Private theTipInfo As String = "提示"
    Private theTempleteFileTypes As String = "*.temp|*.temp|*.txt|*.txt"
    Private theDefaultTitle As String = Application.StartupPath & "\Title.text"

    ''' <summary>
    ''' A recognised word that holds one of these is a display break, not text (PiceToText2, showText).
    ''' </summary>
    Private theProduct As String = "PopTitleAutoPr3"
    Private theProductUrl As String = "wx.veldelin.com"
    Private theProductRealUrl As String = "http://wx.veldelin.com/jtlic"
    Private thePorductUrlsHead As String = "http://"
    Private theWentiUrl As String = "http://wx.veldelin.com/jtlic?wenti"
    Private theAddInfoUrl As String = "http://wx.veldelin.com/jtlic?addinfo"

    Public Declare Function WindowFromPoint Lib "user32" (ByVal thePoint As Point) As Integer
    Public Declare Function GetAncestor Lib "user32" (ByVal hwnd As Integer, ByVal gaFlags As Integer) As Integer
    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer

    ''' <summary>
    ''' The start: the service address from the settings, and the remembered account and free-use
    ''' count back into the fields and the account form's boxes, so tmrLogin can sign in.
    ''' </summary>
    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        theRootURL = My.Settings.RootURL
        theUserMail = My.Settings.UserMail
        thePassWord = My.Settings.PassWord
        theRemAcc = My.Settings.RemAcc
        theAutoLogin = My.Settings.AutoLogin
        theReferMail = My.Settings.ReferMail
        useTimeFree = My.Settings.UseTimeFree
        lastUseTime = My.Settings.LastUseTime
        useType = My.Settings.UseType
        frmAcount.tbxUserMail.Text = theUserMail
        frmAcount.tbxPassWord.Text = thePassWord
        frmAcount.cbxRemAcc.Checked = theRemAcc
        frmAcount.cbxAutoLogin.Checked = theAutoLogin
    End Sub

    ''' <summary>
    ''' Stores the account (the password only when it is remembered) and the free-use count.
    ''' </summary>
    Public Sub saveCount()
        My.Settings.UserMail = theUserMail
        My.Settings.PassWord = If(theRemAcc, thePassWord, "")
        My.Settings.RemAcc = theRemAcc
        My.Settings.AutoLogin = theAutoLogin
        My.Settings.ReferMail = theReferMail
        My.Settings.UseTimeFree = useTimeFree
        My.Settings.LastUseTime = lastUseTime
        My.Settings.UseType = useType
        My.Settings.Save()
    End Sub

#Region "工程文件"
    ''' <summary>
    ''' The project file: beside the audio when one is loaded, else beside the hand text; "" with
    ''' neither. btnOpenProjFolder opens the same file.
    ''' </summary>
    Private Function getProjFile() As String
        If Trim(tbxWav.Text) <> "" Then Return Trim(tbxWav.Text) & ".txt"
        If Trim(tbxTextHand.Text) <> "" Then Return Trim(tbxTextHand.Text) & ".txt"
        Return ""
    End Function

    Private Function getProjControls() As Control()
        Return New Control() {tbxWav, tbxTextTras, tbxTextHand, tbxTempleteTitleFile, tbxTitleFolder,
            cbxMode_Auto, cbxMode_Hand, cbxSplit_newLine, cbxSplit_Space, cbxInst_Half, cbxInst_Total, cbxInst_No,
            tbxMaxTitleLeng, tbxTitleExLong, tbxRate, rdbPrSc, rdbEdSc, rdbPrSrt, VgSrtRadio, HhSrtRadio, FcSrtRadio,
            rbtLeft, rbtCenter, rdbLangu_Pu, rdbLangu_En, rdbLangu_Ao, rdbLangu_Ch, rdbLangu_Do, rdbLangu_He, rdbLangu_Ta}
    End Function

    Public Sub saveProj()
        Dim theProjFile As String = getProjFile()
        If theProjFile = "" Then Exit Sub
        Dim theProj As New Dictionary(Of String, String)
        For Each theControl As Control In getProjControls()
            If TypeOf theControl Is RadioButton Then
                theProj(theControl.Name) = CType(theControl, RadioButton).Checked.ToString
            Else
                theProj(theControl.Name) = theControl.Text
            End If
        Next
        theProj("theProcessStep") = theProcessStep
        System.IO.File.WriteAllText(theProjFile, JsonConvert.SerializeObject(theProj, Formatting.Indented))
    End Sub

    ''' <summary>
    ''' Reads the project file back into the controls. Setting a radio button raises its handler,
    ''' which saves mid-way, so the file is written once more with everything restored.
    ''' </summary>
    Public Sub openProj()
        Dim theProjFile As String = getProjFile()
        If Not System.IO.File.Exists(theProjFile) Then Exit Sub
        Dim theProj As Dictionary(Of String, String) = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(System.IO.File.ReadAllText(theProjFile))
        If theProj Is Nothing Then Exit Sub
        For Each theControl As Control In getProjControls()
            If Not theProj.ContainsKey(theControl.Name) Then Continue For
            If TypeOf theControl Is RadioButton Then
                CType(theControl, RadioButton).Checked = CBool(theProj(theControl.Name))
            Else
                theControl.Text = theProj(theControl.Name)
            End If
        Next
        If theProj.ContainsKey("theProcessStep") Then theProcessStep = theProj("theProcessStep")
        saveProj()
    End Sub
#End Region

#Region "按钮"
    Private Sub btnWav_Click(sender As Object, e As EventArgs) Handles BtnWav.Click
        Dim openFile_User As New OpenFileDialog
        openFile_User.Filter = "*.wav;*.mp3;*.m4a|*.wav;*.mp3;*.m4a|*.*|*.*"
        openFile_User.ShowDialog()
        Try
            If openFile_User.FileName <> "" Then
                resetProj()
                cbxMode_Auto.Checked = True
                tbxWav.Text = openFile_User.FileName
                Dim theProjFolder As String = openOrNewProj(openFile_User.FileName, tbxWav)
                ' The text file that the transcription writes, in the project folder, made empty
                ' when missing so that btnTrans finds it.
                If tbxWav.Text <> "" Then
                    If tbxTextTras.Text = "" Then tbxTextTras.Text = theProjFolder & "\" & theFileNameNoEx & ".txt"
                    If Not IO.File.Exists(tbxTextTras.Text) Then IO.File.WriteAllText(tbxTextTras.Text, "")
                End If
            End If
            tbxProcessing.Text = ""
            theProcessStep = "提交任务"
            saveProj()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnAccount_Click(sender As Object, e As EventArgs) Handles btnAccount.Click
        frmAcount.Show()
    End Sub

    Private Sub btnTut_Click(sender As Object, e As EventArgs) Handles btnTut.Click
        frmTutorial.Show()
    End Sub

    Private Sub btnPutTitiles_Click(sender As Object, e As EventArgs) Handles btnPutTitiles.Click
        Try
            tbxProcessing.Text = ""
            theProcessStep = "提交任务"
            If IO.Directory.Exists(Trim(tbxTitleFolder.Text)) = True Then
                If Not theTd_SplitAudioToPice_State = 1 And Not theTd_PiceToText_State = 1 And Not theTd_TextToTitle_State = 1 And Not theTd_TextToTitle0_State = 1 And Not theTd_TitleToTrack_State = 1 Then
                    ' Like the manual titles, the track is built on the UI thread.
                    TitleToTrack2()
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
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Transcription, titles and track in turn, each through its own button's method once the step
    ''' before has reached state 2.
    ''' </summary>
    Private Sub btnTotalAI_Click(sender As Object, e As EventArgs) Handles btnTotalAI.Click
        btnTrans_Click(sender, e)
        While theTd_PiceToText_State = 1
            fl_Time.Waiting(5)
        End While
        If Not theTd_PiceToText_State = 2 Then Exit Sub
        btnCreateTitles_Click(sender, e)
        While theTd_TextToTitle_State = 1
            fl_Time.Waiting(5)
        End While
        If Not theTd_TextToTitle_State = 2 And Not theTd_TextToTitle0_State = 2 Then Exit Sub
        btnPutTitiles_Click(sender, e)
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        catchFormHandle = 0
        Me.Hide()
        tmrPickWin.Start()
    End Sub

    ''' <summary>
    ''' Shows the progress of fl_Image's picture search.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        pgbProcessing.Value = CInt(ImgFindingPercent)
        If ImgFindingDone Then Timer3.Stop()
    End Sub
#End Region

#Region "选取窗口"
    ''' <summary>
    ''' Outlines the top window under the mouse with a frame whose receiver catches the click. The
    ''' program's own frames are passed over, and nothing is outlined once a window is caught. The
    ''' frame is placed where its Bounds say, from its first Show on. user32 only: elsewhere
    ''' nothing is outlined.
    ''' </summary>
    Private Sub showHoverWin(ByVal thePoint As Point)
        Try
            Dim theWin As Integer = GetAncestor(WindowFromPoint(thePoint), 2)
            Dim theProcessID As Integer
            GetWindowThreadProcessId(theWin, theProcessID)
            If theWin = 0 Or theWin = theHandle Or theProcessID = Process.GetCurrentProcess().Id Or catchFormHandle > 0 Then Exit Sub
            theHandle = theWin
            theRec = WindowHelper.GetWinRec(theWin)
            If theFS Is Nothing Then theFS = New frmPickWinRecShow() {New frmPickWinRecShow With {.StartPosition = FormStartPosition.Manual}}
            If theHandles Is Nothing Then theHandles = New ArrayList
            theHandles.Add(theWin)
            theRecs = theHandles.Count
            theFS(0).Hide()
            theFS(0).theHandle = theWin
            theFS(0).TopMost = True
            theFS(0).Bounds = theRec
            theFS(0).Show()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes the frames once a window is caught.
    ''' </summary>
    Public Sub closeRecWin()
        If theFS IsNot Nothing Then
            For Each theFrame As frmPickWinRecShow In theFS
                theFrame.Close()
            Next
        End If
        theFS = Nothing
        theHandles = Nothing
        theHandle = 0
    End Sub
#End Region

#Region "线程入口"
    Private Sub ForwardPiceToText()
        PiceToText2()
    End Sub

    ' The loops set only the step's progress bar and text, which hand a set made on another thread
    ' to the form's thread (StepProgress.vb), so they call them directly.
    Private Sub InvokeShowSplit()
        ShowSplit()
    End Sub

    Private Sub InvokeShowText()
        showText()
    End Sub
#End Region

#Region "ffmpeg"
    ''' <summary>
    ''' Runs theExe with theArguments and returns, once it has finished, what it wrote (standard
    ''' output, then standard error).
    ''' </summary>
    Private Function runExe(ByVal theExe As String, ByVal theArguments As String, Optional ByVal theFolder As String = "") As String
        Dim theInfo As New ProcessStartInfo(theExe, theArguments)
        theInfo.UseShellExecute = False
        theInfo.CreateNoWindow = True
        theInfo.RedirectStandardOutput = True
        theInfo.RedirectStandardError = True
        If theFolder <> "" Then theInfo.WorkingDirectory = theFolder
        Using theProcess As Process = Process.Start(theInfo)
            Dim theError = theProcess.StandardError.ReadToEndAsync()
            Dim theOutput As String = theProcess.StandardOutput.ReadToEnd()
            theProcess.WaitForExit()
            Return theOutput & theError.Result
        End Using
    End Function

    ''' <summary>
    ''' Runs a command line ("program arguments") in theFolder.
    ''' </summary>
    Private Function executeCMD_getINFO(ByVal theFolder As String, ByVal theCommandLine As String) As String
        Dim theCut As Integer = InStr(theCommandLine, " ")
        If theCut = 0 Then Return runExe(theCommandLine, "", theFolder)
        Return runExe(Strings.Left(theCommandLine, theCut - 1), Mid(theCommandLine, theCut + 1), theFolder)
    End Function

    ''' <summary>
    ''' The length in seconds, from the "Duration: hh:mm:ss.ss" that ffmpeg or ffprobe prints for
    ''' the file; 0 when it prints none.
    ''' </summary>
    Private Function GetAudioDurationByFfmpegEXEinCMD(ByVal theExe As String, ByVal theMediaFile As String) As Single
        Dim theInfo As String = runExe(theExe, "-hide_banner -i """ & theMediaFile & """")
        Dim theDuration As String = fl_String.GetBetween(theInfo, "Duration: ", ",")
        Dim theTime As TimeSpan
        If Not TimeSpan.TryParse(theDuration, Globalization.CultureInfo.InvariantCulture, theTime) Then Return 0
        Return CSng(theTime.TotalSeconds)
    End Function

    ''' <summary>
    ''' Writes the piece of theInput from theStart for theLength seconds, or to the end when
    ''' theFinal. forRecognition: a piece that is sent for transcription, made mono 16 kHz as the
    ''' recogniser takes it; a probe for the wave picture keeps the source's sound.
    ''' </summary>
    Private Sub SplitAudioWithFfmpeg(ByVal theExe As String, ByVal theInput As String, ByVal theStart As Double, ByVal theLength As Double, ByVal theOutput As String, ByVal theFinal As Boolean, ByVal forRecognition As Boolean)
        Dim c As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim theArguments As String = "-hide_banner -y -ss " & theStart.ToString(c) & " -i """ & theInput & """"
        If Not theFinal Then theArguments &= " -t " & theLength.ToString(c)
        If forRecognition Then theArguments &= " -ac 1 -ar 16000"
        runExe(theExe, theArguments & " """ & theOutput & """")
    End Sub

    ''' <summary>
    ''' Rounds half up to a whole number: 2.5 gives 3, -2.5 gives -2.
    ''' </summary>
    Private Function SiSheWuRu(ByVal theValue As Double) As Integer
        Return CInt(Math.Floor(theValue + 0.5))
    End Function

    ''' <summary>
    ''' Fills LeftTime and RightTime, the distances in columns from theDale to the nearest point of
    ''' theOthers on each side (0 on a side that has none), and Width, their sum.
    ''' </summary>
    Private Sub GetDaleWidth(ByRef theDale As struAudioDale, ByVal theOthers As ArrayList)
        theDale.LeftTime = 0
        theDale.RightTime = 0
        For Each theOther As struAudioDale In theOthers
            Dim theDistance As Double = Math.Abs(theOther.theTime - theDale.theTime)
            If theOther.theTime < theDale.theTime AndAlso (theDale.LeftTime = 0 OrElse theDistance < theDale.LeftTime) Then theDale.LeftTime = theDistance
            If theOther.theTime > theDale.theTime AndAlso (theDale.RightTime = 0 OrElse theDistance < theDale.RightTime) Then theDale.RightTime = theDistance
        Next
        theDale.Width = theDale.LeftTime + theDale.RightTime
    End Sub

    ''' <summary>
    ''' A bottom point's score: the width of its gap between the top points, plus how deep it lies
    ''' in the picture, in percent of its height.
    ''' </summary>
    Private Sub CalDaleSplitAmount(ByRef theBot As struAudioDale, ByVal theTops As ArrayList, ByVal theImg As Bitmap)
        GetDaleWidth(theBot, theTops)
        theBot.SplitAmount = theBot.Width + theBot.Height * 100 \ theImg.Height
    End Sub
#End Region

#Region "标题文件"
    ''' <summary>
    ''' A title file: the template with the title text in each tagged place it has.
    ''' </summary>
    Private Sub createTitleFile(ByVal theTempleteFile As String, ByVal theTitleText As String, ByVal theOutFile As String)
        Dim theAll As String = System.IO.File.ReadAllText(theTempleteFile)
        For Each theTag As String() In {New String() {"<字幕条目>", "</字幕条目>"}, New String() {"<字幕in谷歌视频条目>", "</字幕in谷歌视频条目>"}, New String() {"[Events]", "Dialogue: 6,0000:00:00.01,"}}
            If InStr(theAll, theTag(0)) > 0 Then
                theAll = Replace(theAll, theTag(0) & fl_String.GetBetween(theAll, theTag(0), theTag(1)) & theTag(1), theTag(0) & theTitleText & theTag(1), 1, 1)
            End If
        Next
        System.IO.File.WriteAllText(theOutFile, theAll, System.Text.Encoding.Unicode)
    End Sub

    ''' <summary>
    ''' A time file: start and end in seconds on its first two lines.
    ''' </summary>
    Private Sub createTitleTimeFile(ByVal theStart As String, ByVal theEnd As String, ByVal theOutFile As String)
        System.IO.File.WriteAllLines(theOutFile, New String() {theStart, theEnd})
    End Sub
#End Region

End Class
