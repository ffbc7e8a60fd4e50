
''' <summary>
''' Runs a test's body as the program runs its forms: on a new STA thread, whose default form
''' instances (FormMain, frmAcount, …) are new, as at a new start of the program.
''' </summary>
Module Helpers
    Public Sub OnUiThread(ByVal theBody As Action)
        Dim theError As Exception = Nothing
        Dim theThread As New System.Threading.Thread(Sub()
                                        Try
                                            theBody()
                                        Catch ex As Exception
                                            theError = ex
                                        End Try
                                    End Sub)
        theThread.SetApartmentState(System.Threading.ApartmentState.STA)
        theThread.Start()
        theThread.Join()
        If theError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(theError).Throw()
    End Sub

    ''' <summary>The program's main form, as My.Application makes it (this thread's default instance).</summary>
    Public Function MainForm() As PopTitleAutoPr3.FormMain
        Return PopTitleAutoPr3.My.MyProject.Forms.FormMain
    End Function

    Public Function Account() As PopTitleAutoPr3.frmAcount
        Return PopTitleAutoPr3.My.MyProject.Forms.frmAcount
    End Function

    ''' <summary>Shows the main form (its Load runs) and points it at theService.</summary>
    Public Function Started(ByVal theService As ServiceStandIn.ServiceStandIn) As PopTitleAutoPr3.FormMain
        Dim theForm = MainForm()
        theForm.tmrUpdate.Enabled = False
        theForm.tmrLogin.Enabled = False
        theForm.Show()
        If theService IsNot Nothing Then theForm.theRootURL = theService.Url
        Return theForm
    End Function

    ''' <summary>Calls a member of theObject by name, private ones too.</summary>
    Public Function CallMember(ByVal theObject As Object, ByVal theName As String, ParamArray theArgs() As Object) As Object
        Try
            Return theObject.GetType().GetMethod(theName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(theObject, theArgs)
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    ''' <summary>Raises a control's event the way a click does: through the form's handler.</summary>
    Public Sub Click(ByVal theForm As Object, ByVal theHandler As String)
        CallMember(theForm, theHandler, theForm, EventArgs.Empty)
    End Sub

    Public Function FieldOf(ByVal theObject As Object, ByVal theName As String) As Object
        Return theObject.GetType().GetField(theName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(theObject)
    End Function

    Public Sub SetField(ByVal theObject As Object, ByVal theName As String, ByVal theValue As Object)
        theObject.GetType().GetField(theName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(theObject, theValue)
    End Sub

    ''' <summary>A stand-in service on a free port of this machine, newest version theVersion.</summary>
    Public Function NewService(Optional ByVal theVersion As String = "3.0.0") As ServiceStandIn.ServiceStandIn
        Dim thePortFinder As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        thePortFinder.Start()
        Dim thePort As Integer = CType(thePortFinder.LocalEndpoint, Net.IPEndPoint).Port
        thePortFinder.Stop()
        Dim theService As New ServiceStandIn.ServiceStandIn(thePort, theVersion)
        theService.Start()
        Return theService
    End Function

    Public Function NewFolder() As String
        Dim theFolder As String = Path.Combine(Path.GetTempPath(), "poptitle-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(theFolder)
        Return theFolder
    End Function

    ''' <summary>
    ''' A recording made with ffmpeg: a 440 Hz tone, silent wherever thePause (an ffmpeg expression
    ''' of t) is 1.
    ''' </summary>
    Public Function MakeRecording(ByVal theFile As String, ByVal theSeconds As Integer, ByVal thePause As String) As String
        Dim theInfo As New ProcessStartInfo("ffmpeg", "-hide_banner -loglevel error -y -f lavfi -i ""aevalsrc='0.5*sin(2*PI*440*t)*(1-(" & thePause & "))':s=16000:d=" & theSeconds & """ """ & theFile & """")
        theInfo.UseShellExecute = False
        Using theProcess As Process = Process.Start(theInfo)
            theProcess.WaitForExit()
        End Using
        Return theFile
    End Function

    ''' <summary>
    ''' Makes a recording, talk.wav in theFolder, and chooses it through the Audio file button.
    ''' </summary>
    Public Function LoadRecording(ByVal theForm As PopTitleAutoPr3.FormMain, ByVal theDialogs As DialogCatcher, ByVal theFolder As String, ByVal theSeconds As Integer, ByVal thePause As String) As String
        theDialogs.FileToOpen = MakeRecording(Path.Combine(theFolder, "talk.wav"), theSeconds, thePause)
        Click(theForm, "btnWav_Click")
        Return theForm.tbxWav.Text
    End Function

    ''' <summary>Signs theMail in through the account form, as the user does.</summary>
    Public Sub SignIn(ByVal theMail As String, ByVal thePassword As String)
        Account().tbxUserMail.Text = theMail
        Account().tbxPassWord.Text = thePassword
        Account().btnLogin_Click(Account().btnLogin, EventArgs.Empty)
    End Sub

    ''' <summary>Forgets any remembered account, as on a machine where the program never ran.</summary>
    Public Sub ForgetAccount()
        Dim theSettings = PopTitleAutoPr3.My.MySettings.Default
        theSettings.UserMail = ""
        theSettings.PassWord = ""
        theSettings.RemAcc = False
        theSettings.AutoLogin = False
        theSettings.UseTimeFree = 0
        theSettings.UseType = "free"
        theSettings.Save()
    End Sub
End Module

''' <summary>
''' Answers the dialogs that open on this thread: closes each message box, keeping its text, and
''' gives each file dialog FileToOpen.
''' </summary>
Public Class DialogCatcher
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Public FileToOpen As String = ""
    Private WithEvents theTimer As New System.Windows.Forms.Timer With {.Interval = 150}

    Public Sub New()
        theTimer.Start()
    End Sub

    Private Sub theTimer_Tick(sender As Object, e As EventArgs) Handles theTimer.Tick
        For Each theForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If theForm.GetType().Name = "MessageBoxForm" Then
                Messages.Add(MessageText(theForm))
                theForm.Close()
            ElseIf theForm.GetType().Name = "DialogForm" AndAlso theForm.Visible Then
                Dim theControls = AllControls(theForm)
                theControls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileToOpen
                theControls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "").StartsWith("Open")).PerformClick()
            End If
        Next
    End Sub

    ''' <summary>The text that a message box shows.</summary>
    Public Shared Function MessageText(ByVal theBox As Form) As String
        Return CStr(theBox.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(theBox))
    End Function

    Private Function AllControls(ByVal theParent As Control) As List(Of Control)
        Dim theList As New List(Of Control)
        For Each theChild As Control In theParent.Controls
            theList.Add(theChild)
            theList.AddRange(AllControls(theChild))
        Next
        Return theList
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        theTimer.Stop()
    End Sub
End Class
