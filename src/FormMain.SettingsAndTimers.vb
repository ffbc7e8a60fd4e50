' Handlers that keep the form's settings and timers in step with shared state. Most option clicks
' and path-box focus losses clear tbxProcessing, reset theProcessStep to theDefStep and persist
' through saveProj, so any settings change drops progress from an earlier run; the radio handlers
' also call saveCount after it. The "again" buttons delete earlier output and then re-enter the
' normal generation handlers. tmrPickWin polls the cursor until catchFormHandle turns positive,
' tmrUpdate runs a one-shot version check and posts account and hardware data, and tmrLogin opens
' the account form and logs in when remembered credentials are present.
Imports System.IO

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents rdbPrSrt As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The update check writes to frmUpdate.wbsBBS, the update form's own control, not to this
    ''' field.
    ''' </summary>
    Friend WithEvents wbsBBS As System.Windows.Forms.WebBrowser


    ''' <summary>
    ''' One handler for language radios and instance and split checkboxes. Radios wired through
    ''' CheckedChanged fire for both the radio losing its check and the one gaining it, so moving
    ''' between two of them resets and saves twice.
    ''' </summary>
    Private Sub rdbLangu_En_Click(sender As Object, e As EventArgs) Handles rdbLangu_En.Click, rdbLangu_Pu.Click, cbxInst_Half.Click, cbxInst_No.Click, cbxInst_Total.Click, cbxSplit_Space.Click, cbxSplit_newLine.Click,
        rdbLangu_Ao.CheckedChanged, rdbLangu_Ch.CheckedChanged, rdbLangu_Do.CheckedChanged, rdbLangu_He.CheckedChanged, rdbLangu_Ta.CheckedChanged
        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        saveProj()
    End Sub

    ''' <summary>
    ''' Switching mode also empties tbxTextHand, so a hand-text path chosen before the switch is not
    ''' reused by later hand-text actions.
    ''' </summary>
    Private Sub cbxMode_Click(sender As Object, e As EventArgs) Handles cbxMode_Auto.Click, cbxMode_Hand.Click
        tbxTextHand.Text = ""
        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        saveProj()
    End Sub


    ''' <summary>
    ''' Clears the output folder before regenerating so no earlier output is left beside the new
    ''' files. GetFiles is not recursive, so subfolders stay. If the folder is missing, GetFiles
    ''' throws, and the rebuild is skipped with a message.
    ''' </summary>
    Private Sub btnCreateAgin_Click(sender As Object, e As EventArgs)
        Try
            'Delete file
            Dim allfiles() As String
            ' The subfolder under tbxWav depends on cbxUILanguage, so changing the UI language
            ' between generating and rerunning points this at a different folder.
            If cbxUILanguage.Checked = True Then
                allfiles = Directory.GetFiles(Trim(tbxWav.Text) & "\文案完成未处理")
            Else
                allfiles = Directory.GetFiles(Trim(tbxWav.Text) & "\Set")
            End If

            For i As Integer = 0 To allfiles.Length - 1
                File.Delete(allfiles(i))
            Next
            ' The rerun happens only after every delete succeeds; if one file is locked, the catch
            ' skips the rerun, and files already deleted stay gone.
            btnCreateTitles_Click(sender, e)
        Catch ex As Exception
            If cbxUILanguage.Checked = True Then
                MsgBox("重新生成失败：" & ex.Message, , "提示")
            Else
                MsgBox("Create again failed: " & ex.Message, , "提示")
            End If
        End Try


    End Sub


    ''' <summary>
    ''' Same delete-then-rerun order as btnCreateAgin_Click, applied to the subtitle files the last
    ''' track wrote beside the audio (auto mode) or the hand text.
    ''' </summary>
    Private Sub btnPutAgin_Click(sender As Object, e As EventArgs) Handles btnPutAgin.Click
        Try
            Dim allfiles() As String
            ' In auto mode the base path is tbxWav, otherwise tbxTextHand; for a base of
            ' C:\a\b.wav the search is C:\a for "b.wav.Subtitles From Titles*".
            Dim theOut As String = Trim(If(cbxMode_Auto.Checked, tbxWav.Text, tbxTextHand.Text))
            allfiles = Directory.GetFiles(IO.Path.GetDirectoryName(theOut), IO.Path.GetFileName(theOut) & ".Subtitles From Titles*")

            For i As Integer = 0 To allfiles.Length - 1
                File.Delete(allfiles(i))
            Next
            btnPutTitiles_Click(sender, e)
        Catch ex As Exception
            If cbxUILanguage.Checked = True Then
                MsgBox("重新生成失败：" & ex.Message, , "提示")
            Else
                MsgBox("Create again failed: " & ex.Message, , "提示")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each tick reads the cursor position and passes it to showHoverWin; polling continues until
    ''' catchFormHandle is positive, and this handler only reads that value.
    ''' </summary>
    Private Sub tmrPickWin_Tick(sender As Object, e As EventArgs) Handles tmrPickWin.Tick
        Dim point As Point
        point = fl_Mouse.GetPos()
        showHoverWin(point)

        If catchFormHandle > 0 Then
            tmrPickWin.Stop()

            ' Once a window is caught, the template box is reset to theDefaultTitle and the form
            ' is shown again.
            tbxTempleteTitleFile.Text = theDefaultTitle
            Me.Show()
        Else

        End If

    End Sub


    Private Sub btnPickTitleWin_Click(sender As Object, e As EventArgs)
        Dim open As New OpenFileDialog
        open.Filter = theTempleteFileTypes
        open.ShowDialog()
        ' Only names ending in .temp or .txt are taken; cancelling leaves FileName empty, so the
        ' box keeps its value, though the process step is still reset.
        If Strings.Right(open.FileName, 5) = ".temp" Then
            tbxTempleteTitleFile.Text = open.FileName
        ElseIf Strings.Right(open.FileName, 4) = ".txt" Then
            tbxTempleteTitleFile.Text = open.FileName
        End If
        tbxProcessing.Text = ""
        theProcessStep = theDefStep

    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs)

        Try
            If Trim(tbxTextHand.Text) = "" Then
                If cbxUILanguage.Checked = True Then
                    MsgBox("请先设置标题生成方式。", vbOKOnly, theTipInfo)
                Else
                    MsgBox("Set title files creation method firstly.", vbOKOnly, theTipInfo)
                End If
            Else

                ' Opens the hand-text file in Notepad; a blank box and a failing Shell call both
                ' end in the same prompt.
                Shell("notepad.exe" & " " & tbxTextHand.Text, AppWinStyle.NormalFocus)
            End If
        Catch ex As Exception
            If cbxUILanguage.Checked = True Then
                MsgBox("请先设置标题生成方式。", vbOKOnly, theTipInfo)
            Else
                MsgBox("Set title files creation method firstly.", vbOKOnly, theTipInfo)
            End If
        End Try
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs)
        Try
            ' Process.Start on a folder path opens it in the shell; an empty or missing path
            ' throws and shows the prompt.
            Process.Start(tbxTitleFolder.Text)
        Catch ex As Exception
            If cbxUILanguage.Checked = True Then
                MsgBox("请先设置标题文件目录。", vbOKOnly, theTipInfo)
            Else
                MsgBox("Set title files folder firstly.", vbOKOnly, theTipInfo)
            End If
        End Try
    End Sub

    Private Sub Button3_Click_1(sender As Object, e As EventArgs)
        Try
            ' The subfolder name follows cbxUILanguage, as in btnCreateAgin_Click.
            Process.Start(Trim(tbxWav.Text) & If(cbxUILanguage.Checked, "\加水印未处理", "\Add"))
        Catch ex As Exception
            If cbxUILanguage.Checked = True Then
                MsgBox("请先设置标题文件目录。", vbOKOnly, theTipInfo)
            Else
                MsgBox("Set title files folder firstly.", vbOKOnly, theTipInfo)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same selection logic as btnPickTitleWin_Click; a change to one needs the same change in the
    ''' other.
    ''' </summary>
    Private Sub Button3_Click_2(sender As Object, e As EventArgs)
        Dim open As New OpenFileDialog
        open.Filter = theTempleteFileTypes
        open.ShowDialog()
        If Strings.Right(open.FileName, 5) = ".temp" Then
            tbxTempleteTitleFile.Text = open.FileName
        ElseIf Strings.Right(open.FileName, 4) = ".txt" Then
            tbxTempleteTitleFile.Text = open.FileName
        End If
        tbxProcessing.Text = ""
        theProcessStep = theDefStep

    End Sub

    ''' <summary>
    ''' Left empty; mode changes are handled through the Click events in cbxMode_Click.
    ''' </summary>
    Private Sub cbxMode_Auto_CheckedChanged(sender As Object, e As EventArgs) Handles cbxMode_Auto.CheckedChanged

    End Sub


    ''' <summary>
    ''' Leaving this box forces auto mode and clears the hand text. Setting Checked in code raises
    ''' CheckedChanged but not Click, so cbxMode_Click does not run here.
    ''' </summary>
    Private Sub tbxMaxTitleLeng_LostFocus(sender As Object, e As EventArgs) Handles tbxMaxTitleLeng.LostFocus
        If cbxMode_Auto.Checked = False Then
            cbxMode_Auto.Checked = True
            btnText2.Enabled = True
            tbxTextHand.Enabled = True
            tbxTextHand.Text = ""
        End If

        ' Saves only when an audio path is set, unlike the path-box handler, which saves
        ' unconditionally.
        If Trim(tbxWav.Text) <> "" Then
            saveProj()
        End If

        tbxProcessing.Text = ""
        theProcessStep = theDefStep
    End Sub


    Private Sub tbxMaxTitleLeng_TextChanged(sender As Object, e As EventArgs) Handles tbxMaxTitleLeng.TextChanged

    End Sub

    Private Sub cbxSplit_Space_CheckedChanged(sender As Object, e As EventArgs) Handles cbxSplit_Space.CheckedChanged

    End Sub

    Private Sub cbxSplit_newLine_CheckedChanged(sender As Object, e As EventArgs) Handles cbxSplit_newLine.CheckedChanged

    End Sub

    ''' <summary>
    ''' Same forcing of auto mode and conditional save as tbxMaxTitleLeng_LostFocus.
    ''' </summary>
    Private Sub tbxTitleExLong_LostFocus(sender As Object, e As EventArgs) Handles tbxTitleExLong.LostFocus
        If cbxMode_Auto.Checked = False Then
            cbxMode_Auto.Checked = True
            btnText2.Enabled = True
            tbxTextHand.Enabled = True
            tbxTextHand.Text = ""
        End If

        If Trim(tbxWav.Text) <> "" Then
            saveProj()
        End If

        tbxProcessing.Text = ""
        theProcessStep = theDefStep
    End Sub


    Private Sub tbxTitleExLong_TextChanged(sender As Object, e As EventArgs) Handles tbxTitleExLong.TextChanged

    End Sub

    ''' <summary>
    ''' The rate is saved without resetting theProcessStep, so changing it keeps any progress.
    ''' </summary>
    Private Sub tbxRate_LostFocus(sender As Object, e As EventArgs) Handles tbxRate.LostFocus

        saveProj()
    End Sub


    ''' <summary>
    ''' Five path boxes share this handler. Resetting happens on focus loss rather than per
    ''' keystroke, which is why the TextChanged handlers stay empty.
    ''' </summary>
    Private Sub tbxWav_LostFocus(sender As Object, e As EventArgs) Handles tbxWav.LostFocus, tbxTempleteTitleFile.LostFocus, tbxTextHand.LostFocus, tbxTextTras.LostFocus, tbxTitleFolder.LostFocus

        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        saveProj()
    End Sub

    Private Sub tbxWav_TextChanged(sender As Object, e As EventArgs) Handles tbxWav.TextChanged, tbxTempleteTitleFile.TextChanged, tbxTextHand.TextChanged, tbxTextTras.TextChanged, tbxTitleFolder.TextChanged

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Passes its own sender and e straight through to btnTotalAI_Click.
        btnTotalAI_Click(sender, e)
    End Sub




    Private Sub rdb4K_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub tmrUpdate_Tick(sender As Object, e As EventArgs) Handles tmrUpdate.Tick

        ' Stopped first so the check runs once per timer start. Execute is synchronous on the UI
        ' thread, so the form waits until a reply arrives or the 1500000 ms (25 minute) timeout
        ' ends.
        tmrUpdate.Stop()
        Dim client = New RestSharp.RestClient()
        Dim request = New RestSharp.RestRequest(theRootURL & "/CheckNewVersion.aspx", RestSharp.Method.POST)
        request.AddParameter("ver", Application.ProductVersion.ToString())
        ' execute the request
        client.Timeout = 1500000
        Dim response As RestSharp.IRestResponse = client.Execute(request)
        Dim content = response.Content ' raw content as string
        ' The reply is split on "#": "1#Title#url#notes" gives four fields, and flag "1" shows the
        ' update form. A failed request leaves Content empty, so Split yields one element and
        ' nothing is shown; a "#" inside the text shifts later fields.
        Dim theVerInfo() = Split(content, "#")

        If theVerInfo.Length >= 4 AndAlso theVerInfo(0) = "1" Then
            frmUpdate.Show()
            frmUpdate.lblHeadline.Text = theVerInfo(1)
            frmUpdate.tbxDownUrl.Text = theVerInfo(2)
            frmUpdate.tbxContent.Text = theVerInfo(3)
            Dim theHtmlContent As String
            ' Each field is HTML-encoded before it goes into the page, so markup in the server
            ' text is displayed as text rather than rendered.
            theHtmlContent = "<html><p>Title:<br>" & System.Net.WebUtility.HtmlEncode(theVerInfo(1)) & "</p>" & "<p>Down URL:<br>" & System.Net.WebUtility.HtmlEncode(theVerInfo(2)) & "</p>" & "<p>content:<br>" & System.Net.WebUtility.HtmlEncode(theVerInfo(3)) & "</p></html>"
            frmUpdate.wbsBBS.DocumentText = theHtmlContent

        Else

        End If

        '记录后台
        ' execute the request
        request = New RestSharp.RestRequest(theRootURL & "/SaveDebug.aspx?id=7", RestSharp.Method.POST)
        ' The second request reuses the same client and posts theUserMail as "key".
        request.AddParameter("key", theUserMail)

        ' theHardwareID is stored on the form as the CPU ID followed by the mainboard ID, with
        ' every space removed, because Replace starts at 1 with count -1.
        theHardwareID = fl_GetHardwareID.GetCPUID() & fl_GetHardwareID.GetMainBoardID()
        theHardwareID = Replace(theHardwareID, " ", "", 1, -1, CompareMethod.Binary)
        Dim theDid As String
        ' Removing spaces also drops the gap between labels: "cpuid:X  mbid:Y" becomes
        ' "cpuid:Xmbid:Y".
        theDid = "cpuid:" & fl_GetHardwareID.GetCPUID() & "  mbid:" & fl_GetHardwareID.GetMainBoardID()
        theDid = Replace(theDid, " ", "", 1, -1, CompareMethod.Binary)

        request.AddParameter("did", Trim(theDid))

        request.AddParameter("cnt", theManey)
        ' execute the request
        client.Timeout = 1500000
        ' The response is not read, so a failed post has no visible effect.
        response = client.Execute(request)

    End Sub

    Private Sub tmrLogin_Tick(sender As Object, e As EventArgs) Handles tmrLogin.Tick
        ' Stopped first so auto-login is attempted once per timer start.
        tmrLogin.Stop()
        btnAccount_Click(sender, e)
        ' The And operators evaluate all three tests; login runs only when "remember" is checked
        ' and both mail and password are non-empty.
        If frmAcount.cbxRemAcc.Checked = True And frmAcount.tbxUserMail.Text <> "" And frmAcount.tbxPassWord.Text <> "" Then
            frmAcount.btnLogin_Click(sender, e)
            frmAcount.Close()
        End If
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click

        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        tbxTempleteTitleFile.Text = ""
        ' Checking rdbPrSrt in code does not raise its Click, so saveCount is not called here;
        ' only saveProj persists the cleared template.
        rdbPrSrt.Checked = True
        saveProj()
    End Sub

    Private Sub rdbPrSc_CheckedChanged(sender As Object, e As EventArgs) Handles rdbPrSc.CheckedChanged

    End Sub

    Private Sub rdbPrSc_Click(sender As Object, e As EventArgs) Handles rdbPrSc.Click
        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        saveProj()
        ' saveCount runs after saveProj in each radio handler.
        saveCount()
    End Sub

    Private Sub rdbEdSc_CheckedChanged(sender As Object, e As EventArgs) Handles rdbEdSc.CheckedChanged

    End Sub

    Private Sub rdbEdSc_Click(sender As Object, e As EventArgs) Handles rdbEdSc.Click
        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        saveProj()
        saveCount()
    End Sub

    Private Sub rdbPrSrt_CheckedChanged(sender As Object, e As EventArgs) Handles rdbPrSrt.CheckedChanged

    End Sub

    ''' <summary>
    ''' Four radios share this reset, save and count sequence.
    ''' </summary>
    Private Sub rdbPrSrt_Click(sender As Object, e As EventArgs) Handles rdbPrSrt.Click, VgSrtRadio.Click, HhSrtRadio.Click, FcSrtRadio.Click
        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        saveProj()
        saveCount()

    End Sub

    Private Sub rbtLeft_CheckedChanged(sender As Object, e As EventArgs) Handles rbtLeft.CheckedChanged

    End Sub


    Private Sub rbtLeft_Click(sender As Object, e As EventArgs) Handles rbtLeft.Click
        ' Choosing left alignment also selects rdbEdSc. That code change does not run
        ' rdbEdSc_Click, so this handler repeats its reset and saves.
        rdbEdSc.Checked = True
        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        saveProj()
        saveCount()
    End Sub

    Private Sub rbtCenter_CheckedChanged(sender As Object, e As EventArgs) Handles rbtCenter.CheckedChanged

    End Sub

    Private Sub rbtCenter_Click(sender As Object, e As EventArgs) Handles rbtCenter.Click
        ' Same side effect as rbtLeft_Click, selecting rdbEdSc before resetting and saving.
        rdbEdSc.Checked = True
        tbxProcessing.Text = ""
        theProcessStep = theDefStep
        saveProj()
        saveCount()
    End Sub

    Private Sub Button3_Click_3(sender As Object, e As EventArgs)
        ' Shows frmUpdate without running the version check, so its fields keep whatever was last
        ' written to them.
        frmUpdate.Show()
    End Sub

    Private Sub cbxUILanguage_CheckedChanged(sender As Object, e As EventArgs) Handles cbxUILanguage.CheckedChanged

    End Sub
End Class
