Imports RestSharp

Public Class frmAcount
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        System.Diagnostics.Process.Start("http://wx.veldelin.com/jtlic")
    End Sub

    ''' <summary>
    ''' Runs the login flow, also reached by pressing Enter in the password box. It posts the
    ''' trimmed mail and password, FormMain.theReferMail and a hardware ID to CheckUser.php. It
    ''' splits the reply on "#splitLine#": field 0 is a status word, field 1 is the nickname or a
    ''' message, and fields 2 and 3 are the two balances shown in days.
    ''' </summary>
    Public Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Try

            ' An empty lblHi marks "not logged in". A successful login fills it with the greeting,
            ' and btnLogout and btnCancel clear it again, so this check blocks a second login
            ' until one of them runs.
            If lblHi.Text = "" Then
                ' Trim makes a whitespace-only mail or password count as empty, which leads to the
                ' prompt in the Else branch.
                If Trim(tbxUserMail.Text) <> "" And Trim(tbxPassWord.Text) <> "" Then

                    ' The ID is the CPU ID followed by the mainboard ID, with every space removed.
                    ' It is kept on FormMain and sent as systemlicense.
                    FormMain.theHardwareID = Replace(fl_GetHardwareID.GetCPUID() & fl_GetHardwareID.GetMainBoardID(), " ", "")

                    Dim myRestClient As New RestSharp.RestClient()
                    Dim myRestRequest As New RestSharp.RestRequest(FormMain.theRootURL & "/api/CheckUser.php", RestSharp.Method.POST)
                    myRestRequest.AddParameter("usermail", Trim(tbxUserMail.Text))
                    myRestRequest.AddParameter("userpassword", Trim(tbxPassWord.Text))

                    myRestRequest.AddParameter("usermailrefer", FormMain.theReferMail)
                    myRestRequest.AddParameter("systemlicense", FormMain.theHardwareID)

                    ' RestSharp's timeout is in milliseconds, so 150000 is 150 seconds. Execute is
                    ' synchronous, so the form waits for the reply or the timeout.
                    myRestClient.Timeout = 150000
                    Dim myRestResponse As RestSharp.RestResponse = myRestClient.Execute(myRestRequest)
                    ' For example, "true#splitLine#Tom#splitLine#7.5#splitLine#2" splits into four
                    ' fields: status "true", nickname "Tom" and balances "7.5" and "2".
                    Dim myArray() As String = Split(myRestResponse.Content, "#splitLine#") '得到的字串，分割后应存于数组中
                    Dim tip As String = ""

                    ' An empty body is taken as a network failure and is checked before any status
                    ' field is read.
                    If myRestResponse.Content = "" Then

                        ' When cbxUILanguage on FormMain is checked, messages are in Chinese;
                        ' otherwise they are in English.
                        If FormMain.cbxUILanguage.Checked = True Then
                            MsgBox("网络故障，请检查网络或联系客服。", vbOKOnly)
                        Else
                            MsgBox("Network failure, please check the network.", vbOKOnly)
                        End If

                    ElseIf myArray(0) = "true" Then
                        ' "HH" gives the 24-hour hour as text such as "07", which is converted to
                        ' the Integer 7.
                        Dim myHour As Integer = Format(Now, "HH")
                        If FormMain.cbxUILanguage.Checked = True Then
                            ' The Chinese ranges cover every hour from 0 to 23. For example, hour
                            ' 13 falls in 12–14 and gets the noon greeting.
                            If myHour >= 23 Or myHour < 5 Then
                                tip = "夜深了，"
                            ElseIf (myHour >= 5 And myHour < 12) Then
                                tip = "早上好，"
                            ElseIf (myHour >= 12 And myHour < 15) Then
                                tip = "中午好，"
                            ElseIf (myHour >= 15 And myHour < 18) Then
                                tip = "下午好，"
                            ElseIf (myHour >= 18 And myHour < 23) Then
                                tip = "晚上好，"
                            End If
                        Else
                            ' The English ranges are finer and also cover every hour: 23–3, 4–5,
                            ' 6–9, 10–11, 12–14, 15–17 and 18–22. For example, hour 4 gives "Early
                            ' morning, ".
                            If myHour >= 23 Or myHour <= 3 Then
                                tip = "Late at night, "
                            ElseIf (myHour > 3 And myHour < 6) Then
                                tip = "Early morning, "
                            ElseIf (myHour >= 6 And myHour < 10) Then
                                tip = "Good morning, "
                            ElseIf (myHour >= 10 And myHour < 12) Then
                                tip = "Good forenoon, "
                            ElseIf (myHour >= 12 And myHour < 15) Then
                                tip = "Good noon, "
                            ElseIf (myHour >= 15 And myHour < 18) Then
                                tip = "Good afternoon, "
                            ElseIf (myHour >= 18 And myHour < 23) Then
                                tip = "Good night, "
                            End If
                        End If

                        ' Fields 1 to 3 are read without a length check. A "true" reply with fewer
                        ' than four fields throws partway through these assignments, and the outer
                        ' Catch ends the handler with no message.
                        FormMain.theUserNickName = myArray(1)
                        FormMain.theUserMail = Trim(tbxUserMail.Text)
                        FormMain.thePassWord = Trim(tbxPassWord.Text)
                        FormMain.lblHi.Text = myArray(1)
                        Me.lblHi.Text = tip & " " & myArray(1)
                        FormMain.lblHi.Text = tip & " " & myArray(1)
                        FormMain.theManey = myArray(2)
                        FormMain.theManeyRefer = myArray(3)
                        ' Rounds to two decimals and appends "天". For example, a balance of "7.5"
                        ' displays as "7.5天".
                        Me.lblManey.Text = Math.Round(FormMain.theManey, 2) & "天"
                        Me.lblManeyRefer.Text = Math.Round(FormMain.theManeyRefer, 2) & "天"
                        ' The checkbox choices and this account's mail become the saved state,
                        ' which FormMain.saveCount persists only after a successful login.
                        FormMain.theRemAcc = cbxRemAcc.Checked
                        FormMain.theAutoLogin = cbxAutoLogin.Checked
                        FormMain.theReferMail = Trim(tbxUserMail.Text)
                        FormMain.saveCount()
                    ElseIf myArray(0) = "userExpired" Then
                        MsgBox(myArray(1), vbOKOnly)
                    ElseIf myArray(0) = "userNotExist" Then
                        MsgBox(myArray(1), vbOKOnly)

                    End If
                Else


                    If FormMain.cbxUILanguage.Checked = True Then
                        MsgBox("请输入邮箱和密码。", vbOKOnly)
                    Else
                        MsgBox("Please enter your account and password.", vbOKOnly)
                    End If

                End If
            Else


                If FormMain.cbxUILanguage.Checked = True Then
                    MsgBox("你已成功登陆，请先退出在更换账号。", vbOKOnly)
                Else
                    MsgBox("You are already logged in, please exit and replace the account.", vbOKOnly)
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("http://wx.veldelin.com/jtlic")
    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("http://wx.veldelin.com/jtlic")
    End Sub

    ''' <summary>
    ''' Logs out by sending a GET to CheckOut.php with the mail and password escaped into the query.
    ''' If(x, "") sends an empty value when a field is Nothing. The reply is never read, and the
    ''' local state is cleared only if nothing before it throws.
    ''' </summary>
    Private Sub btnLogout_Click(sender As Object, e As EventArgs) Handles btnLogout.Click
        Try

            Dim myRestClient As New RestSharp.RestClient()
            Dim myRestRequest As New RestSharp.RestRequest(FormMain.theRootURL & "/api/CheckOut.php?usermail=" & Uri.EscapeDataString(If(FormMain.theUserMail, "")) & "&userpassword=" & Uri.EscapeDataString(If(FormMain.thePassWord, "")), RestSharp.Method.GET)

            myRestClient.Timeout = 150000
            Dim myRestResponse As RestSharp.RestResponse = myRestClient.Execute(myRestRequest)

            ' The mail box, theUserMail and both checkboxes are left as they are, so a remembered
            ' account can log in again. Clearing lblHi re-enables btnLogin, and saveCount is not
            ' called here.
            Me.lblManeyRefer.Text = "Label1"
            Me.lblManey.Text = "Label1"
            Me.tbxPassWord.Text = ""
            Me.lblHi.Text = ""
            FormMain.theManeyRefer = 0
            FormMain.theManey = 0
            FormMain.thePassWord = ""
            FormMain.theUserNickName = ""
            FormMain.lblHi.Text = ""
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tbxUserMail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxUserMail.TextChanged

    End Sub

    Private Sub btnManeyRefer_Click(sender As System.Object, e As System.EventArgs)
        System.Diagnostics.Process.Start("http://wx.veldelin.com/jtlic")
    End Sub


    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("http://wx.veldelin.com/jtlic")
    End Sub

    ''' <summary>
    ''' Enter in the password box runs the same login handler, passing the KeyEventArgs as its
    ''' EventArgs.
    ''' </summary>
    Private Sub tbxPassWord_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tbxPassWord.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnLogin_Click(sender, e)
        End If
    End Sub

    Private Sub tbxPassWord_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxPassWord.TextChanged

    End Sub

    Private Sub cbxRemAcc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxRemAcc.CheckedChanged

    End Sub

    ''' <summary>
    ''' sender is read late-bound; Click arrives after the box has toggled, so Checked is the new
    ''' state. Checking copies the untrimmed text boxes into FormMain. Unchecking also turns off
    ''' auto-login and clears the stored nickname, mail and password. Either way the result is
    ''' saved.
    ''' </summary>
    Private Sub cbxRemAcc_Click(sender As Object, e As EventArgs) Handles cbxRemAcc.Click
        Try
            If sender.Checked Then
                FormMain.theRemAcc = True
                FormMain.theUserMail = Me.tbxUserMail.Text
                FormMain.thePassWord = Me.tbxPassWord.Text

            Else

                FormMain.theRemAcc = False
                Me.cbxAutoLogin.Checked = False
                FormMain.theAutoLogin = False
                FormMain.theUserNickName = ""
                FormMain.theUserMail = ""
                FormMain.thePassWord = ""

            End If
            FormMain.saveCount()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes the same CheckOut.php call as logout, then forgets the account completely: it clears
    ''' the mail too, unchecks both boxes and saves.
    ''' </summary>
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Try

            Dim myRestClient As New RestSharp.RestClient()
            Dim myRestRequest As New RestSharp.RestRequest(FormMain.theRootURL & "/api/CheckOut.php?usermail=" & Uri.EscapeDataString(If(FormMain.theUserMail, "")) & "&userpassword=" & Uri.EscapeDataString(If(FormMain.thePassWord, "")), RestSharp.Method.GET)

            myRestClient.Timeout = 150000
            Dim myRestResponse As RestSharp.RestResponse = myRestClient.Execute(myRestRequest)

            Me.lblManeyRefer.Text = "Label1"
            Me.lblManey.Text = "Label1"
            Me.tbxUserMail.Text = ""
            Me.tbxPassWord.Text = ""

            Me.lblHi.Text = ""
            FormMain.theManey = 0
            FormMain.theManeyRefer = 0

            FormMain.theUserMail = ""
            FormMain.thePassWord = ""
            FormMain.theUserNickName = ""
            FormMain.lblHi.Text = ""


            Me.cbxAutoLogin.Checked = False
            Me.cbxRemAcc.Checked = False

            FormMain.theAutoLogin = Me.cbxAutoLogin.Checked
            FormMain.theRemAcc = Me.cbxRemAcc.Checked
            FormMain.saveCount()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub LinkLabel5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("http://wx.veldelin.com/jtlic")
    End Sub

    Private Sub frmAcount_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    Private Sub frmAcount_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
    End Sub

    Private Sub cbxAutoLogin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxAutoLogin.CheckedChanged
    End Sub

    ''' <summary>
    ''' Auto-login requires a remembered account, so checking it also checks cbxRemAcc and copies
    ''' the untrimmed text boxes. Unchecking it leaves remember-account on.
    ''' </summary>
    Private Sub cbxAutoLogin_Click(sender As Object, e As EventArgs) Handles cbxAutoLogin.Click
        Try
            If sender.Checked Then
                FormMain.theAutoLogin = True
                Me.cbxRemAcc.Checked = True
                FormMain.theRemAcc = True
                FormMain.theUserMail = Me.tbxUserMail.Text
                FormMain.thePassWord = Me.tbxPassWord.Text

            Else
                FormMain.theAutoLogin = False
            End If
            FormMain.saveCount()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cbxAutoLogin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxAutoLogin.LostFocus

    End Sub

    Private Sub LinkLabel1_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://wx.veldelin.com/jtlic")
    End Sub
End Class
