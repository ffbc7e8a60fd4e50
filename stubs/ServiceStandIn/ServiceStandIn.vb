' STAND-IN, not the real service. The maker's web service (sign-in, credit, update notes, feedback
' and transcription) cannot be had here, so this small HTTP server on 127.0.0.1 answers the paths
' the program calls, in the forms its callers read. It answers unpaid: every account has credit 0,
' and only a test's own call (SetCredit) gives one credit. Its transcription recognises no speech:
' it reads the uploaded piece's length with ffprobe and answers one word a second.
Public Class ServiceStandIn
    Private ReadOnly theListener As New HttpListener
    Private ReadOnly theNewestVersion As Version
    Private ReadOnly theCredit As New Dictionary(Of String, Single)
    Private ReadOnly theExpired As New HashSet(Of String)
    Private ReadOnly theFeedback As New Dictionary(Of String, String)
    Private ReadOnly thePieces As New Dictionary(Of String, Task(Of String))
    Public ReadOnly Url As String
    ''' <summary>The paths asked, in order.</summary>
    Public ReadOnly Requests As New List(Of String)
    ''' <summary>What /SaveDebug.aspx was sent.</summary>
    Public ReadOnly Debugs As New List(Of String)

    Public Sub New(ByVal thePort As Integer, ByVal theVersion As String)
        theNewestVersion = New Version(theVersion)
        Url = "http://127.0.0.1:" & thePort
        theListener.Prefixes.Add(Url & "/")
    End Sub

    Public Sub Start()
        theListener.Start()
        Dim theServer As New Thread(AddressOf Serve)
        theServer.IsBackground = True
        theServer.Start()
    End Sub

    Public Sub [Stop]()
        theListener.Close()
    End Sub

    Public Sub SetCredit(ByVal theMail As String, ByVal theValue As Single)
        SyncLock theCredit
            theCredit(theMail) = theValue
        End SyncLock
    End Sub

    Public Function GetCredit(ByVal theMail As String) As Single
        SyncLock theCredit
            Return If(theCredit.ContainsKey(theMail), theCredit(theMail), 0)
        End SyncLock
    End Function

    Public Sub SetExpired(ByVal theMail As String)
        theExpired.Add(theMail)
    End Sub

    Private Sub Serve()
        While theListener.IsListening
            Dim theContext As HttpListenerContext
            Try
                theContext = theListener.GetContext()
            Catch ex As Exception
                Exit While
            End Try
            Dim theFile As Byte() = Nothing
            Dim theFields As Dictionary(Of String, String) = ReadFields(theContext.Request, theFile)
            SyncLock Requests
                Requests.Add(theContext.Request.Url.AbsolutePath)
            End SyncLock
            Dim theAnswer As Byte() = Encoding.UTF8.GetBytes(Answer(theContext.Request.Url.AbsolutePath, theFields, theFile))
            theContext.Response.ContentType = "text/plain; charset=utf-8"
            theContext.Response.OutputStream.Write(theAnswer, 0, theAnswer.Length)
            theContext.Response.Close()
        End While
    End Sub

    Private Function Answer(ByVal thePath As String, ByVal theFields As Dictionary(Of String, String), ByVal theFile As Byte()) As String
        Dim theMail As String = Field(theFields, "usermail")
        Dim theUser As String = Field(theFields, "username")
        Select Case thePath
            Case "/api/CheckUser.php"
                If Not theMail.Contains("@") Then Return "userNotExist#splitLine#No account " & theMail
                If theExpired.Contains(theMail) Then Return "userExpired#splitLine#The account " & theMail & " has expired"
                Return "true#splitLine#" & theMail.Split("@"c)(0) & "#splitLine#" & GetCredit(theMail) & "#splitLine#0"
            Case "/api/CheckOut.php"
                Return "true"
            Case "/CheckNewVersion.aspx"
                Dim thePosted As Version = Nothing
                If Version.TryParse(Field(theFields, "ver").Split("+"c)(0), thePosted) AndAlso thePosted < theNewestVersion Then
                    Return "1#Version " & theNewestVersion.ToString & "#" & Url & "/download#Version " & theNewestVersion.ToString & " can be had."
                End If
                Return "0"
            Case "/SaveDebug.aspx"
                Debugs.Add(Field(theFields, "did"))
                Return "ok"
            Case "/php/feedback_senderUserMail.php"
                If Field(theFields, "onlyone") = "" Then Return "wd=N"
                theFeedback(theMail) = Field(theFields, "onlyone")
                Return "wd=Y"
            Case "/php/feedback_read.php"
                If theFeedback.ContainsKey(theMail) Then Return "ry=R" & theFeedback(theMail)
                Return "ry=N"
            Case "/php/baidu/baidu_pice_pictocn_3.php"
                If GetCredit(theUser) < 1 Or theFile Is Nothing Then Return "余额不足"
                Dim thePiece As String = IO.Path.GetTempFileName()
                IO.File.WriteAllBytes(thePiece, theFile)
                SyncLock thePieces
                    thePieces(theUser) = Task.Run(Function() Recognise(thePiece))
                End SyncLock
                Return "通过"
            Case "/php/baidu/baidu_get_pice_text_3.php"
                SyncLock thePieces
                    If Not thePieces.ContainsKey(theUser) OrElse Not thePieces(theUser).IsCompleted Then Return "没有"
                    Dim theText As String = thePieces(theUser).Result
                    thePieces.Remove(theUser)
                    Return theText
                End SyncLock
            Case "/php/baidu/baidu_pice_pay_3.php"
                SetCredit(theUser, GetCredit(theUser) - 0.225F)
                Return GetCredit(theUser).ToString
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' One word a second of the piece, each with its start in hundredths after "startl"; the
    ''' piece's end stands first and last.
    ''' </summary>
    Private Function Recognise(ByVal thePiece As String) As String
        Dim theInfo As New ProcessStartInfo("ffprobe", "-v error -show_entries format=duration -of csv=p=0 """ & thePiece & """")
        theInfo.UseShellExecute = False
        theInfo.RedirectStandardOutput = True
        Dim theSeconds As Double
        Using theProbe As Process = Process.Start(theInfo)
            Double.TryParse(theProbe.StandardOutput.ReadToEnd().Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, theSeconds)
            theProbe.WaitForExit()
        End Using
        IO.File.Delete(thePiece)
        Dim theEnd As Integer = CInt(theSeconds * 100)
        Dim theWords As New StringBuilder
        For i As Integer = 0 To Math.Max(1, CInt(Math.Floor(theSeconds))) - 1
            theWords.Append(",""startl" & (i * 100) & ".w" & (i + 1) & """")
        Next
        Return "{""corpus_no"":""1"",""err_msg"":""success."",""sn"":""s1"",result:[""startl" & theEnd & """" & theWords.ToString & "],""end"":""startl" & theEnd
    End Function

    Private Shared Function Field(ByVal theFields As Dictionary(Of String, String), ByVal theName As String) As String
        Return If(theFields.ContainsKey(theName), theFields(theName), "")
    End Function

    ''' <summary>
    ''' The query and the form fields, url-encoded or multipart; a file part goes to theFile.
    ''' </summary>
    Private Shared Function ReadFields(ByVal theRequest As HttpListenerRequest, ByRef theFile As Byte()) As Dictionary(Of String, String)
        Dim theFields As New Dictionary(Of String, String)
        For Each theKey As String In theRequest.QueryString.AllKeys
            If theKey IsNot Nothing Then theFields(theKey) = theRequest.QueryString(theKey)
        Next
        If Not theRequest.HasEntityBody Then Return theFields
        Dim theBody As New IO.MemoryStream
        theRequest.InputStream.CopyTo(theBody)
        Dim theBytes As Encoding = Encoding.GetEncoding(28591)
        Dim theText As String = theBytes.GetString(theBody.ToArray())
        If theText.StartsWith("--") Then
            Dim theBoundary As String = theText.Substring(0, theText.IndexOf(vbCrLf))
            For Each thePart As String In theText.Split(New String() {theBoundary}, StringSplitOptions.None)
                Dim theCut As Integer = thePart.IndexOf(vbCrLf & vbCrLf)
                If theCut < 0 Then Continue For
                Dim theHeaders As String = thePart.Substring(0, theCut)
                Dim theValue As String = thePart.Substring(theCut + 4)
                If theValue.EndsWith(vbCrLf) Then theValue = theValue.Substring(0, theValue.Length - 2)
                If theHeaders.Contains("filename=") Then
                    theFile = theBytes.GetBytes(theValue)
                Else
                    Dim theName As String = theHeaders.Substring(theHeaders.IndexOf("name=""") + 6)
                    theFields(theName.Substring(0, theName.IndexOf(""""))) = Encoding.UTF8.GetString(theBytes.GetBytes(theValue))
                End If
            Next
        Else
            For Each thePair As String In theText.Split("&"c)
                Dim theCut As Integer = thePair.IndexOf("="c)
                If theCut > 0 Then theFields(Unescape(thePair.Substring(0, theCut))) = Unescape(thePair.Substring(theCut + 1))
            Next
        End If
        Return theFields
    End Function

    Private Shared Function Unescape(ByVal theText As String) As String
        Return Uri.UnescapeDataString(theText.Replace("+", " "))
    End Function
End Class

Module Program
    ''' <summary>
    ''' ServiceStandIn.exe [port] [newest version]: serves until it is ended.
    ''' </summary>
    Sub Main(ByVal args As String())
        Dim theService As New ServiceStandIn(If(args.Length > 0, CInt(args(0)), 8765), If(args.Length > 1, args(1), "3.0.1"))
        theService.Start()
        Console.WriteLine("Service stand-in at " & theService.Url)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
