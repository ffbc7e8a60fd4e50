' Handles a feedback form that posts to the server at FormMain.theRootURL. On load it sends the
' user mail and a hardware string, and it puts any earlier feedback the server returns into
' tbxOnly. Each click of btnSubmit either sends the box text or closes the form. The button
' caption and tbxOnly.Left together hold the form's state: 发送 changes to 我还有意见 and then to
' 知道啦，马上回复, and that last caption closes the form on the next click.
Imports RestSharp
Imports System.Net.Mail
Imports System.Net.Mime

Public Class frmFeedBack

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Try
            ' After a send the box is hidden; 我还有意见 first brings it back, emptied, and the
            ' next click sends what is written in it.
            If btnSubmit.Text = "我还有意见" And tbxOnly.Left = 500 Then
                tbxOnly.Left = 2
                tbxOnly.Text = ""
                tbxOnly.BringToFront()
                Exit Sub
            End If

            ' Only these two captions send anything, so once the caption reads 知道啦，马上回复 the click
            ' falls through to Me.Close.
            If btnSubmit.Text = "发送" Or btnSubmit.Text = "我还有意见" Then

                Dim client As New RestClient
                Dim request As New RestRequest(FormMain.theRootURL & "/php/feedback_senderUserMail.php", Method.POST)
                request.AddParameter("usermail", FormMain.theUserMail)
                ' Joins the CPU ID and mainboard ID with the cid= and __main= markers and strips
                ' backslashes; Load builds the same string.
                Dim tempstring As String = Replace("cid=" & fl_GetHardwareID.GetCPUID & "__main=" & fl_GetHardwareID.GetMainBoardID, "\", "")
                request.AddParameter("hode", Trim(tempstring))
                request.AddParameter("onlyone", Trim(tbxOnly.Text))

                ' RestSharp reads this as milliseconds (25 minutes), and Execute is synchronous,
                ' so the form waits here.
                client.Timeout = 1500000
                Dim response As RestResponse = client.Execute(request)
                Dim theReply As String = response.Content

                ' Only the exact reply wd=Y counts as sent, and empty content from a failed
                ' request takes the Else branch.
                If theReply = "wd=Y" Then
                    ' Setting Left to 500 moves the box out of view, which is the condition the
                    ' reopen check above tests.
                    tbxOnly.Left = 500
                    Label1.Left = 165 : Label1.Top = 50

                    Label2.Left = 35 : Label2.Top = 70

                    Label3.Left = 70 : Label3.Top = 90

                    If btnSubmit.Text = "发送" Then
                        Label1.Text = "您已成功发送反馈意见("
                        Label2.Text = "作者已收到您的邮件回复要点(若暂未使用过本软件的相关功能,"
                        Label3.Text = "并收到您的新的反馈意见将自动回复,进行精确好评统计)"
                        btnSubmit.Text = "我还有意见"
                    ElseIf btnSubmit.Text = "我还有意见" Then
                        Label1.Text = "不用发送多封邮件，你可以将所有反馈意见中的长语气词"
                        Label2.Text = "全部放入上面的框框，然后发送。让我更便捷地了解你们的想法"
                        Label3.Text = "这更有助于帮助你们优化本软件，解决那些影响你们工作的哪怕一丁点问题"
                        btnSubmit.Text = "知道啦，马上回复"
                    End If

                Else
                    If btnSubmit.Text = "发送" Then
                        MsgBox("发送失败，请换个邮箱再尝试吧")
                    ElseIf btnSubmit.Text = "我还有意见" Then
                        MsgBox("因未知原因，发送新反馈信息表失败")
                    End If
                End If

            Else
                Me.Close()
            End If

        Catch ex As Exception
            ' Errors from the hardware query or the request arrive here, and the caption stays
            ' unchanged.
            MsgBox("发送失败：" & ex.Message)
        End Try
    End Sub

    Private Sub frmFeedBack_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Failures here are swallowed, so the box simply stays empty.
        Try
            Dim client As New RestClient
            Dim request As New RestRequest(FormMain.theRootURL & "/php/feedback_read.php", Method.POST)
            request.AddParameter("usermail", FormMain.theUserMail)

            Dim tempstring As String = Replace("cid=" & fl_GetHardwareID.GetCPUID & "__main=" & fl_GetHardwareID.GetMainBoardID, "\", "")
            request.AddParameter("hode", Trim(tempstring))

            client.Timeout = 1500000
            Dim response As RestResponse = client.Execute(request)

            Dim theReply As String = response.Content

            ' For example, the reply ry=Rhello leaves hello in the box after the four-character
            ' prefix is dropped.
            If Microsoft.VisualBasic.Left(theReply, 4) = "ry=R" Then
                theReply = Microsoft.VisualBasic.Right(theReply, theReply.Length - 4)
                tbxOnly.Text = theReply
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
