' On click, reads WML.dll as UTF-8 text, re-encodes it with the system default code page and shows
' the Base64 result.
Imports System.IO
Imports System.Text

Public Class Test

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        Dim originalText As String = File.ReadAllText("WML.dll", Encoding.UTF8) '不用指定编码，自动匹配，UTF8也能识别

        Dim s As Byte() = Encoding.Default.GetBytes(originalText)
        Dim b64 As String = Convert.ToBase64String(s)
        MsgBox(b64)
    End Sub


End Class
