' Splits the chosen audio file into pieces with FFMPEG.EXE and resets the account and project
' controls of the main form. SplitAudioToPice2 starts a thread on InvokeShowSplit, which runs a
' looping progress bar. It then cuts one piece per pass, writing a text file with each piece's
' start offset, and finishes with an _ISFINISHED marker file. The split and ShowSplit share only
' theTd_SplitAudioToPice_State: ShowSplit animates while it is 1, and the split sets it to 2 on
' success or 0 on failure. The credit balance theManey is checked against the piece count at the
' end.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Compression

Imports System.Media
Imports System.Threading

Imports System.Diagnostics.Process


Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System

Imports System.Security.Cryptography
Imports RestSharp

Imports System.Text.UTF8Encoding

Imports System.Windows.Forms

Imports Baidu.Aip

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbxWav As System.Windows.Forms.TextBox
    Friend WithEvents lblHi As System.Windows.Forms.Label

    Public theRootURL As String = "service.example"
    ''' <summary>
    ''' Project stage marker: resetProj puts it back to "空" and a successful split moves it to "文字".
    ''' </summary>
    Public theProcessStep As String = "空"

    Public baiduMinLong As Integer = 25
    Public Delay As Integer = 100
    ''' <summary>
    ''' Credit balance; the split compares it with 0.5 per piece it produced.
    ''' </summary>
    Public theManey As Single = 0

    Public theUserNickName As String = ""
    Public theUserMail As String = ""
    Public thePassWord As String = ""
    Public theRemAcc As Boolean = False
    Public theAutoLogin As Boolean = False
    Public theReferMail As String = ""
    Public theHardwareID As String = ""
    Public theManeyRefer As Single = 0

    Public ImgFindingPercent As Single = 0
    Public ImgFindingDone As Boolean = False


    Public LicenseOut As Boolean = False


    ''' <summary>
    ''' These stage fields are String but take integer values, which are converted to text and back
    ''' when compared.
    ''' </summary>
    Private theTd_SplitAudioToPice_State As String = 0
    Private theTd_PiceToText_State As String = 0
    Private theTd_TextToTitle_State As String = 0
    Private theTd_TextToTitle0_State As String = 0
    Private theTd_TitleToTrack_State As String = 0


    Private theEnoughManey As Boolean = True

    ''' <summary>
    ''' Starts in the past, so the first split on any later day resets the daily counter below.
    ''' </summary>
    Private lastUseTime As DateTime = System.Convert.ToDateTime("2017-01-01")

    ''' <summary>
    ''' Splits counted today; past 10, useType becomes "必须续费" until the day changes.
    ''' </summary>
    Private useTimeFree As Integer = 0
    Private useType As String = "free"

    Public catchFormHandle As Integer = 0
    Private thePrFrmHandle As Integer = 0
    Private theItemFrmHandle As Integer = 0
    Private theTimelineFrmHandle As Integer = 0

    Private thePrFrmWidth As Integer = 1600
    Private thePrFrmHeight As Integer = 80
    Private theTitleFrmWidth As Integer = 370
    Private theTitleFrmHeight As Integer = 400
    Private theTimeLFrmWidth As Integer = 1600
    Private theTimeLFrmHeight As Integer = 340

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "登录，用户信息"


    ''' <summary>
    ''' Blanks the greeting and every account field on frmAcount, then calls saveCount so the
    ''' cleared values are what is stored.
    ''' </summary>
    Private Sub resetCount()

        lblHi.Text = ""

        frmAcount.lblManey.Text = "0"
        frmAcount.lblManeyRefer.Text = "0"

        frmAcount.tbxUserMail.Text = ""
        frmAcount.tbxPassWord.Text = ""

        frmAcount.cbxRemAcc.Checked = False
        frmAcount.cbxAutoLogin.Checked = False

        saveCount()
    End Sub


#End Region

#Region "GUI"

    ''' <summary>
    ''' Differs from resetUI in that it leaves the language buttons alone and also returns
    ''' theProcessStep to "空".
    ''' </summary>
    Private Sub resetProj()
        tbxWav.Text = ""
        tbxTextTras.Text = ""
        tbxTextHand.Text = ""
        tbxTempleteTitleFile.Text = ""

        tbxTitleFolder.Text = ""
        cbxMode_Auto.Checked = False
        cbxMode_Hand.Checked = True
        tbxMaxTitleLeng.Text = "17"
        tbxTitleExLong.Text = "0.2"
        cbxSplit_newLine.Checked = True
        cbxSplit_Space.Checked = False
        cbxInst_Half.Checked = True
        cbxInst_Total.Checked = False
        cbxInst_No.Checked = False
        tbxRate.Text = "3"

        theProcessStep = "空"
    End Sub


    ''' <summary>
    ''' Also selects rdbLangu_Pu and re-enables tbxTextHand; the numbers 17 and 0.2 become the texts
    ''' "17" and "0.2".
    ''' </summary>
    Private Sub resetUI()

        tbxWav.Text = ""
        tbxTextTras.Text = ""
        rdbLangu_Pu.Checked = True
        rdbLangu_En.Checked = False



        tbxTempleteTitleFile.Text = ""

        tbxTextHand.Enabled = True
        tbxTextHand.Text = ""


        tbxTitleFolder.Text = ""
        cbxMode_Auto.Checked = False
        cbxMode_Hand.Checked = True
        tbxMaxTitleLeng.Text = 17
        tbxTitleExLong.Text = 0.2
        cbxSplit_newLine.Checked = True
        cbxSplit_Space.Checked = False
        cbxInst_Half.Checked = True
        cbxInst_Total.Checked = False
        cbxInst_No.Checked = False
        tbxRate.Text = "3"

    End Sub

#End Region

#Region "字幕步骤"

    ''' <summary>
    ''' Returns the value it stored, so the call can be used inside an expression.
    ''' </summary>
    Private Function setPtTState(ByVal a As Integer) As Integer
        theTd_PiceToText_State = a
        Return a
    End Function




#End Region

#Region "流程步骤"

    Private Function getPtTState(ByVal a As Integer) As Integer

    End Function

#End Region

#Region "处理过程"
    Private Sub SplitAudioToPice2()

        ' Any exception ends the run with a message and state 0, which stops ShowSplit and frees
        ' the busy check; neither the marker file nor state 2 is set.
        Try

            ' The count is raised and saved before the day check, so on a new day's first run it
            ' is reset to 0 right after, undoing this run's increment.
            useTimeFree += 1
            Call saveCount()
            If useTimeFree > 10 Then
                useType = "必须续费"
            End If

            If DateTime.Now.Date > lastUseTime.Date Then
                lastUseTime = DateTime.Now
                useTimeFree = 0
                useType = "free"
            End If

            ' The length is in seconds, read with FFMPEG.EXE from the program folder. Pieces are
            ' written beside the input as <input>_Time<n>_LINK.m4a.
            Dim totleDur As Single = GetAudioDurationByFfmpegEXEinCMD(Application.StartupPath + "\FFMPEG.EXE", tbxWav.Text)

            Dim theNum As Integer = 0
            ' Each window is 55 s, so singleTitleTime is about 18.33 s and a cut point is sought
            ' in the last third of the window.
            Dim LongPice As Double = 55

            Dim singleTitleTime As Single = LongPice / 3

            ' Start offset in seconds of the next piece; it only grows.
            Dim hasSplit As Double = 0

            Dim theFinal As Boolean = False
            If (cbxUILanguage.Checked = True) Then
                tbxProcessing.Text = "分割分析音频"
            Else
                tbxProcessing.Text = "Scissors analysis of audio"

            End If

            Dim theShowSplitThread As New Thread(AddressOf InvokeShowSplit)
            theShowSplitThread.Start()

            While True


                If theFinal Then
                    Exit While
                End If

                ' When less than 60 s remain, the whole remainder becomes the last piece. With 130
                ' s total, the first pass still cuts a normal piece.
                If totleDur - hasSplit < 60 Then
                    LongPice = totleDur - hasSplit
                    theFinal = True
                End If

                If theFinal = False Then

                    ' Probe clip covering the window's last third (hasSplit + 36.67 s, length
                    ' 18.33 s). getMaxSplitTime scans it and returns how far past the two-thirds
                    ' point the piece may extend.
                    SplitAudioWithFfmpeg(Application.StartupPath + "\FFMPEG.EXE", Trim(tbxWav.Text),
                                         hasSplit + singleTitleTime * 2, singleTitleTime, tbxWav.Text + "_Time" + theNum.ToString + "_.m4a", theFinal, False)

                    Dim longestTime As Single = getMaxSplitTime(tbxWav.Text + "_Time" + theNum.ToString + "_.m4a", Application.StartupPath + "\waste.m4a", tbxWav.Text + "_Time")

                    ' The delete is retried every 0.1 s with no limit, so the loop ends only once
                    ' the probe file can be deleted.
                    Dim theDeleted = False
                    While theDeleted = False
                        Try
                            File.Delete(tbxWav.Text + "_Time" + theNum.ToString + "_.m4a") '需要删除临时文件，不然标记一多就看不过来了
                            theDeleted = True
                        Catch ex As Exception
                            fl_Time.Waiting(1)
                        End Try
                    End While

                    ' The real piece runs from hasSplit for 36.67 s + longestTime. With
                    ' longestTime 5, piece 0 covers 0–41.67 s and piece 1 starts at 41.67, so the
                    ' pieces neither overlap nor leave gaps.
                    SplitAudioWithFfmpeg(Application.StartupPath + "\FFMPEG.EXE", Trim(tbxWav.Text),
                    hasSplit, singleTitleTime * 2 + longestTime, Trim(tbxWav.Text) + "_Time" + theNum.ToString + "_LINK.m4a", theFinal, True)
                    '取跟头
                    Dim sw As New StreamWriter(tbxWav.Text + "_Time" + theNum.ToString + "_LINK.txt")
                    ' Stores the piece's start time in seconds, needed to place its text back on
                    ' the full audio's timeline.
                    sw.Write(hasSplit)
                    sw.Close()
                    hasSplit = hasSplit + singleTitleTime * 2 + longestTime
                    theNum += 1 '在后面加序号

                    useType = "必须续费"
                Else
                    Try
                        ' The last piece uses the exact remainder as its length; the inner Catch
                        ' only rethrows to the outer handler.
                        SplitAudioWithFfmpeg(Application.StartupPath + "\FFMPEG.EXE", Trim(tbxWav.Text),
                                             hasSplit, LongPice, tbxWav.Text + "_Time" + theNum.ToString + "_LINK.m4a", theFinal, True)
                        '取跟头
                        Dim sw As New StreamWriter(tbxWav.Text + "_Time" + theNum.ToString + "_LINK.txt")
                        sw.Write(hasSplit)
                        sw.Close()
                    Catch ex As Exception
                        Throw
                    End Try
                End If



                ' On normal passes hasSplit has already advanced and LongPice is still 55. For
                ' example (41.67 + 55) / 130 × 100 gives 74, so the value can pass 100 and is
                ' clamped. On the final pass it is exactly 100.
                Dim fnum As Integer = Int((hasSplit + LongPice) / totleDur * 100)
                If fnum > 100 Then
                    fnum = 100
                End If
                pgbProcessing.Value = fnum


                If theFinal = True Then
                    Exit While
                End If

            End While

            '创建标记文件
            IO.File.Create(tbxWav.Text + "_ISFINISHED.txt").Close()
            ' Set only after the marker file exists; this ends ShowSplit's loop, and the wait
            ' below gives that thread time to stop first.
            theTd_SplitAudioToPice_State = 2


            fl_Time.Waiting(5)

            pgbProcessing.Value = 100 '进度条到头 
            If (cbxUILanguage.Checked = True) Then
                tbxProcessing.Text = "音频分析完成"
            Else
                tbxProcessing.Text = "Audio analysis done"

            End If
            fl_Time.WaitingSeconds(1)

            pgbProcessing.Value = 0

            theProcessStep = "文字"

            ' theNum counts the normal pieces, plus one for the last piece, at 0.5 credit each.
            ' For example, 2 normal pieces make 3 pieces, costing 1.5; with theManey 1 the flag is
            ' cleared and a warning shows, but the stage still moves to "文字".
            If (theNum + 1) * 0.5 > theManey Then
                theEnoughManey = False
                If (cbxUILanguage.Checked = True) Then
                    MsgBox("在使用字幕转录功能时会扣除根据音频长度计算的信誉币，本次任务预定累计消耗" + ((theNum + 1) * 0.5).ToString + "信誉币，您的信誉币只有" + theManey.ToString + "个，可能无法完成文字转换，建议升级或续费账号后使用。", MsgBoxStyle.OkOnly, "提示")

                Else
                    MsgBox("Subtitle transcription deducts credits according to the audio length. This task is expected to consume " + ((theNum + 1) * 0.5).ToString + " credits, but you only have " + theManey.ToString + " credits. The text conversion may not be completed; please upgrade or renew your account.", MsgBoxStyle.OkOnly, "提示")

                End If
            End If
        Catch ex As Exception
            theTd_SplitAudioToPice_State = 0
            If (cbxUILanguage.Checked = True) Then
                MsgBox("音频分割失败：" & ex.Message, , "提示")
            Else
                MsgBox("Audio split failed: " & ex.Message, , "提示")
            End If
        End Try

    End Sub

#End Region

#Region "显示处理进度"
    ''' <summary>
    ''' Runs on the thread the split starts; declared with no return type, it returns no value.
    ''' </summary>
    Private Function ShowSplit()

        ' This is not real progress: the bar climbs to 100, drops to 50 and repeats while the
        ' split runs (state 1).
        While theTd_SplitAudioToPice_State = 1 '在标记文件出现前一直假动作
            If pgbProcessing.Value < 100 Then
                pgbProcessing.Value += 1  '看起来在动的进度条
            Else
                ' Dropping back to 50 keeps the bar cycling in its upper half instead of
                ' restarting from empty.
                pgbProcessing.Value = 50
            End If
            fl_Time.Waiting(5)
        End While

        ' Leaves the bar full once the state is no longer 1, whether the split succeeded or
        ' failed.
        pgbProcessing.Value = 100

    End Function

#End Region

End Class
