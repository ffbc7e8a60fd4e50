Imports System.Text
Imports Baidu.Aip
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json


Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs in Finally so the base form is still disposed when disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的

    ''' <summary>
    ''' Click fires after the CheckBox has already toggled Checked. So each click runs the opposite
    ''' branch from the click before, and the two branches must stay exact mirrors of each other.
    ''' </summary>
    Private Sub cbxUILanguage_Click(sender As Object, e As EventArgs) Handles cbxUILanguage.Click
        ' Any exception in the switch ends it at that step with nothing reported. The texts
        ' already set and the offsets already applied stay as they are, and the later lines and
        ' both saves do not run.
        Try
            ' The checked branch and the Else branch set the same controls in the same order. Any
            ' control added to one branch needs a matching line in the other, or its text will
            ' stay in the previous language.
            If cbxUILanguage.Checked = True Then
                cbxUILanguage.Text = ResourceStrings.StringDecoder.GetString(18420)
                Me.Text = ResourceStrings.StringDecoder.GetString(18432)
                btnAccount.Text = ResourceStrings.StringDecoder.GetString(18478)
                btnTut.Text = ResourceStrings.StringDecoder.GetString(18500)
                btnFeedback.Text = ResourceStrings.StringDecoder.GetString(18520)
                btnWav.Text = ResourceStrings.StringDecoder.GetString(18536)
                btnText2.Text = ResourceStrings.StringDecoder.GetString(18564)
                btnTempleteTitleFile.Text = ResourceStrings.StringDecoder.GetString(18590)
                cbxMode_Auto.Text = ResourceStrings.StringDecoder.GetString(18616)
                cbxMode_Hand.Text = ResourceStrings.StringDecoder.GetString(18638)
                btnRemove.Text = ResourceStrings.StringDecoder.GetString(18658)
                ' Label14 shares its string id with cbxMode_Auto, and Label15 shares one with
                ' cbxMode_Hand. Changing that entry changes both captions.
                Label14.Text = ResourceStrings.StringDecoder.GetString(18616)
                rdbLangu_Pu.Text = ResourceStrings.StringDecoder.GetString(18680)
                rdbLangu_En.Text = ResourceStrings.StringDecoder.GetString(18698)
                Label15.Text = ResourceStrings.StringDecoder.GetString(18638)

                Label6.Text = ResourceStrings.StringDecoder.GetString(18716)
                cbxSplit_newLine.Text = ResourceStrings.StringDecoder.GetString(18742)
                cbxSplit_Space.Text = ResourceStrings.StringDecoder.GetString(18760)
                cbxUseUTF8.Text = ResourceStrings.StringDecoder.GetString(18774)

                Label5.Text = ResourceStrings.StringDecoder.GetString(18804)
                cbxInst_Half.Text = ResourceStrings.StringDecoder.GetString(18844)
                cbxInst_Total.Text = ResourceStrings.StringDecoder.GetString(18866)
                cbxInst_No.Text = ResourceStrings.StringDecoder.GetString(18890)
                Label8.Text = ResourceStrings.StringDecoder.GetString(18916)
                Label4.Text = ResourceStrings.StringDecoder.GetString(18936)
                Label1.Text = ResourceStrings.StringDecoder.GetString(18956)
                Label9.Text = ResourceStrings.StringDecoder.GetString(18964)
                Label2.Text = ResourceStrings.StringDecoder.GetString(18984)
                Label12.Text = ResourceStrings.StringDecoder.GetString(18992)
                Label11.Text = ResourceStrings.StringDecoder.GetString(19012)
                Label16.Text = ResourceStrings.StringDecoder.GetString(19020)
                Label21.Text = ResourceStrings.StringDecoder.GetString(19036)
                rbtLeft.Text = ResourceStrings.StringDecoder.GetString(19056)
                rbtCenter.Text = ResourceStrings.StringDecoder.GetString(19068)
                Label17.Text = ResourceStrings.StringDecoder.GetString(19084)
                rdbPrSrt.Text = ResourceStrings.StringDecoder.GetString(19104)
                btnTotalAI.Text = ResourceStrings.StringDecoder.GetString(19178)
                Button1.Text = ResourceStrings.StringDecoder.GetString(19218)
                btnOpenProjFolder.Text = ResourceStrings.StringDecoder.GetString(19236)
                ' frmFeedBack, frmAcount, frmTutorial and frmUpdate are reached through their VB
                ' default instances. Only those instances get the new texts; a copy made with New
                ' keeps its designer texts.
                frmFeedBack.Label1.Text = ResourceStrings.StringDecoder.GetString(19256)
                frmFeedBack.Label2.Text = ResourceStrings.StringDecoder.GetString(19340)
                frmFeedBack.btnSubmit.Text = ResourceStrings.StringDecoder.GetString(19398)
                ' The feedback window title reuses the id of the btnFeedback caption, so the two
                ' always match.
                frmFeedBack.Text = ResourceStrings.StringDecoder.GetString(18520)
                '账号界面
                frmAcount.Text = ResourceStrings.StringDecoder.GetString(17248)
                frmAcount.LinkLabel2.Text = ResourceStrings.StringDecoder.GetString(17280)
                frmAcount.LinkLabel1.Text = ResourceStrings.StringDecoder.GetString(17374)
                frmAcount.Label3.Text = ResourceStrings.StringDecoder.GetString(17448)
                ' This swaps only the part of the current text that matches the other language's
                ' wording. If the label holds neither string, Replace leaves it unchanged.
                frmAcount.lblManey.Text = Replace(frmAcount.lblManey.Text, ResourceStrings.StringDecoder.GetString(12810), ResourceStrings.StringDecoder.GetString(12760))
                ' The Left shifts are relative, not absolute. Each one is undone by the same
                ' amount in the Else branch, e.g. Label2 at 100 goes to 89 here and back to 100
                ' there. If the amounts differ, or one branch runs twice in a row, the label
                ' drifts further on every switch.
                frmAcount.Label2.Left = frmAcount.Label2.Left - 11
                frmAcount.Label2.Text = ResourceStrings.StringDecoder.GetString(17466)
                frmAcount.Label8.Left = frmAcount.Label8.Left - 27
                frmAcount.Label8.Text = ResourceStrings.StringDecoder.GetString(17494)
                frmAcount.cbxRemAcc.Text = ResourceStrings.StringDecoder.GetString(17514)
                frmAcount.cbxAutoLogin.Text = ResourceStrings.StringDecoder.GetString(17534)
                frmAcount.btnLogin.Text = ResourceStrings.StringDecoder.GetString(17556)
                frmAcount.btnLogout.Text = ResourceStrings.StringDecoder.GetString(17570)
                frmAcount.btnCancel.Text = ResourceStrings.StringDecoder.GetString(17586)
                '教程页面
                frmTutorial.Text = ResourceStrings.StringDecoder.GetString(17048)
                frmTutorial.LinkLabel2.Text = ResourceStrings.StringDecoder.GetString(17088)
                ' This is paired with +15 in the Else branch. llbVideoTutorial below is paired
                ' -18/+18 in the same way.
                frmTutorial.LinkLabel1.Left = frmTutorial.LinkLabel1.Left - 15
                frmTutorial.LinkLabel1.Text = ResourceStrings.StringDecoder.GetString(17150)
                frmTutorial.llbVideoTutorial.Left = frmTutorial.llbVideoTutorial.Left - 18
                frmTutorial.llbVideoTutorial.Text = ResourceStrings.StringDecoder.GetString(17198)
                frmUpdate.Text = ResourceStrings.StringDecoder.GetString(19414)
                ' The saves come last, after every text has been set. An exception earlier in the
                ' branch skips them.
                Call saveProj()
                Call saveCount()

            Else
                ' The Else branch is the other language. Its checkbox caption reuses the id that
                ' the checked branch gives to rdbLangu_En.
                cbxUILanguage.Text = ResourceStrings.StringDecoder.GetString(18698)
                Me.Text = ResourceStrings.StringDecoder.GetString(19444)
                btnAccount.Text = ResourceStrings.StringDecoder.GetString(19470)
                btnTut.Text = ResourceStrings.StringDecoder.GetString(19482)
                btnFeedback.Text = ResourceStrings.StringDecoder.GetString(19494)
                btnWav.Text = ResourceStrings.StringDecoder.GetString(19502)
                btnText2.Text = ResourceStrings.StringDecoder.GetString(19518)
                btnTempleteTitleFile.Text = ResourceStrings.StringDecoder.GetString(19534)
                cbxMode_Auto.Text = ResourceStrings.StringDecoder.GetString(19550)
                cbxMode_Hand.Text = ResourceStrings.StringDecoder.GetString(19562)
                btnRemove.Text = ResourceStrings.StringDecoder.GetString(19574)
                ' This mirrors the checked branch: Label14 and cbxMode_Auto share id 19550.
                Label14.Text = ResourceStrings.StringDecoder.GetString(19550)
                rdbLangu_Pu.Text = ResourceStrings.StringDecoder.GetString(3460)
                rdbLangu_En.Text = ResourceStrings.StringDecoder.GetString(19586)
                Label15.Text = ResourceStrings.StringDecoder.GetString(19562)

                Label6.Text = ResourceStrings.StringDecoder.GetString(19594)
                cbxSplit_newLine.Text = ResourceStrings.StringDecoder.GetString(19608)
                cbxSplit_Space.Text = ResourceStrings.StringDecoder.GetString(19616)
                cbxUseUTF8.Text = ResourceStrings.StringDecoder.GetString(19624)

                Label5.Text = ResourceStrings.StringDecoder.GetString(19640)
                cbxInst_Half.Text = ResourceStrings.StringDecoder.GetString(19654)
                cbxInst_Total.Text = ResourceStrings.StringDecoder.GetString(19666)
                cbxInst_No.Text = ResourceStrings.StringDecoder.GetString(19678)
                Label8.Text = ResourceStrings.StringDecoder.GetString(19688)
                Label4.Text = ResourceStrings.StringDecoder.GetString(19700)
                Label1.Text = ResourceStrings.StringDecoder.GetString(19712)
                Label9.Text = ResourceStrings.StringDecoder.GetString(19718)
                Label2.Text = ResourceStrings.StringDecoder.GetString(3540)
                Label12.Text = ResourceStrings.StringDecoder.GetString(19730)
                Label11.Text = ResourceStrings.StringDecoder.GetString(19742)
                Label16.Text = ResourceStrings.StringDecoder.GetString(19748)
                Label21.Text = ResourceStrings.StringDecoder.GetString(19760)
                rbtLeft.Text = ResourceStrings.StringDecoder.GetString(19774)
                rbtCenter.Text = ResourceStrings.StringDecoder.GetString(19784)
                Label17.Text = ResourceStrings.StringDecoder.GetString(19794)
                rdbPrSrt.Text = ResourceStrings.StringDecoder.GetString(19810)
                btnTotalAI.Text = ResourceStrings.StringDecoder.GetString(19870)
                Button1.Text = ResourceStrings.StringDecoder.GetString(19884)
                btnOpenProjFolder.Text = ResourceStrings.StringDecoder.GetString(19896)
                frmFeedBack.Label1.Text = ResourceStrings.StringDecoder.GetString(19908)
                frmFeedBack.Label2.Text = ResourceStrings.StringDecoder.GetString(19936)
                frmFeedBack.btnSubmit.Text = ResourceStrings.StringDecoder.GetString(19980)
                frmFeedBack.Text = ResourceStrings.StringDecoder.GetString(19988)
                '账号界面
                frmAcount.Text = ResourceStrings.StringDecoder.GetString(20000)
                frmAcount.LinkLabel2.Text = ResourceStrings.StringDecoder.GetString(20012)
                frmAcount.LinkLabel1.Text = ResourceStrings.StringDecoder.GetString(20050)
                frmAcount.Label3.Text = ResourceStrings.StringDecoder.GetString(20080)
                ' The arguments are reversed from the checked branch, so each switch undoes the
                ' previous one.
                frmAcount.lblManey.Text = Replace(frmAcount.lblManey.Text, ResourceStrings.StringDecoder.GetString(12760), ResourceStrings.StringDecoder.GetString(12810))
                ' These offsets undo the -11 and -27 shifts from the checked branch.
                frmAcount.Label2.Left = frmAcount.Label2.Left + 11
                frmAcount.Label2.Text = ResourceStrings.StringDecoder.GetString(20092)
                frmAcount.Label8.Left = frmAcount.Label8.Left + 27
                frmAcount.Label8.Text = ResourceStrings.StringDecoder.GetString(20108)
                frmAcount.cbxRemAcc.Text = ResourceStrings.StringDecoder.GetString(20116)
                frmAcount.cbxAutoLogin.Text = ResourceStrings.StringDecoder.GetString(20128)
                frmAcount.btnLogin.Text = ResourceStrings.StringDecoder.GetString(20140)
                frmAcount.btnLogout.Text = ResourceStrings.StringDecoder.GetString(20148)
                frmAcount.btnCancel.Text = ResourceStrings.StringDecoder.GetString(20156)
                '教程页面
                frmTutorial.Text = ResourceStrings.StringDecoder.GetString(20164)
                frmTutorial.LinkLabel2.Text = ResourceStrings.StringDecoder.GetString(20180)
                ' These offsets undo the -15 and -18 shifts from the checked branch.
                frmTutorial.LinkLabel1.Left = frmTutorial.LinkLabel1.Left + 15
                frmTutorial.LinkLabel1.Text = ResourceStrings.StringDecoder.GetString(20196)
                frmTutorial.llbVideoTutorial.Left = frmTutorial.llbVideoTutorial.Left + 18
                frmTutorial.llbVideoTutorial.Text = ResourceStrings.StringDecoder.GetString(20224)
                frmUpdate.Text = ResourceStrings.StringDecoder.GetString(20252)
                Call saveProj()
                Call saveCount()
            End If
            Exit Sub



        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Show opens the default instance without blocking, which is the same instance whose texts the
    ''' language switch sets.
    ''' </summary>
    Private Sub btnFeedback_Click(sender As Object, e As EventArgs) Handles btnFeedback.Click
        '反馈
        frmFeedBack.Show()
    End Sub


    Private Sub wbsBBS_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles wbsBBS.DocumentCompleted


    End Sub
End Class
