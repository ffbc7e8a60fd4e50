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
    Public Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Long) As Short

End Class
