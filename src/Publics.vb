' Provides helpers for a Windows Forms program: finding windows through user32 by class and
' caption, including a depth-first search through nested child windows, and string routines. These
' take the text after the last separator, split on a delimiter, split text into runs of negative
' and non-negative Asc characters, and split character by character on one or two delimiter
' characters. The module keeps no shared state, so its functions can be called in any order.
Imports System.Runtime.InteropServices.Marshal

Module Publics

    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" _
         (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    Public Declare Auto Function FindWindowEx Lib "user32.dll" (ByVal parentHandle As IntPtr, ByVal childAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As Integer

    Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wparam As Integer, ByVal lparam As String) As Int32

    Public Function getMainHandle(ByVal theWindowClassName As String, ByVal theWindowText As String) As Integer '取一个窗口的句柄
        Return FindWindow(theWindowClassName, theWindowText)
    End Function



    ''' <summary>
    ''' Searches depth-first: a direct match under the parent wins; otherwise each first-level child
    ''' is searched recursively in FindWindowEx order, and the first nonzero handle found is
    ''' returned, else 0.
    ''' </summary>
    Public Function getSubHandle(ByVal theParentHandle As Integer, ByVal theChildWindowClassName As String, ByVal theChildWindowText As String) As Integer '取第一层子窗口句柄 返回找到的子窗口的句柄
        Dim HwndChild_Tmp As Integer
        HwndChild_Tmp = 0
        HwndChild_Tmp = FindWindowEx(theParentHandle, HwndChild_Tmp, theChildWindowClassName, theChildWindowText)

        If HwndChild_Tmp > 0 Then Return HwndChild_Tmp '找到目标子窗口 返回句柄结果
        '没找到目标子窗口
        If FindWindowEx(theParentHandle, 0, Nothing, Nothing) > 0 Then '父窗口有子窗口  否则是空句柄死循环
            Dim hTempWindow As Integer = 0
            Do
                ' Passing the previous child as childAfter makes FindWindowEx continue after it,
                ' so each sibling is visited once until it returns 0.
                hTempWindow = FindWindowEx(theParentHandle, hTempWindow, Nothing, Nothing) '找下一个第一层子窗口

                If hTempWindow > 0 Then '又找到一个子窗口
                    Dim i As Integer = getSubHandle(hTempWindow, theChildWindowClassName, theChildWindowText) '递归 查多层次的子窗口 符合条件返回结果
                    If i > 0 Then Return i
                Else
                    Exit Do '父窗口没有更多子窗口 不在findwindowex循环条件 函数已经执行完 返回结果
                End If
            Loop
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns the text after the last occurrence of SpecialStr; with no occurrence, a
    ''' one-character separator gives back the whole string. For "C:\a\b.txt" and "\", the last
    ''' match is at 5, so Mid starts at 6 and takes 10-5-1+1 = 5 characters, giving "b.txt".
    ''' </summary>
    Public Function getFileName_From_TotalPath(ByVal theTotalString As String, ByVal SpecialStr As String) As String
        Dim j As Integer = 1
        Dim theSpecialStrPosition As Integer
        Do
            j = InStr(j, theTotalString, SpecialStr)
            If j > 0 Then

                theSpecialStrPosition = j

                ' Restarting one past the match also finds overlapping occurrences, so the stored
                ' position ends at the last match.
                j = j + 1
            Else
                Exit Do
            End If
        Loop
        Return Mid(theTotalString, theSpecialStrPosition + Len(SpecialStr), theTotalString.Length - theSpecialStrPosition - Len(SpecialStr) + 1)
    End Function

    ''' <summary>
    ''' Splits on theSpliter, trims each piece and drops empty ones, so "a, ,b" with "," yields
    ''' "a","b"; an empty separator returns the whole string as one item.
    ''' </summary>
    Public Function Split_With_Str(ByVal theStr As String, ByVal theSpliter As String) As Collections.ArrayList
        Dim u As Integer = 1 '符号起始搜索的位置
        Dim i As Integer '符号的位置标志

        Dim list As New Collections.ArrayList

        If theSpliter <> "" Then '非空分隔符
            Do
                i = InStr(u, theStr, theSpliter) ' i 表示theSpliter在字符串中出现的位置，找到则i>0，否则为0
                If i <> 0 Then
                    list.Add(Trim(Mid(theStr, u, i - u)))
                    u = i + Len(theSpliter)  '改变下一次开始搜索的起始位置
                Else
                    If Len(theStr) >= u Then '搜索到最后一个子字符串
                        list.Add(Trim(Mid(theStr, u, Len(theStr) - u + 1)))
                    End If
                    Exit Do
                End If
            Loop
            For j As Integer = 0 To list.Count - 1 Step +1
                ' The For bound is fixed when the loop starts, so after removals this guard keeps
                ' j inside the shrunken list; stepping j back re-examines the item that slid into
                ' the removed slot.
                If j < list.Count Then
                    If list(j) = "" Then
                        list.RemoveAt(j)
                        j -= 1
                    End If
                End If
            Next
        Else
            list.Add(theStr)
        End If

        Return list
    End Function

    ''' <summary>
    ''' Splits each tab-separated cell of each CRLF-separated line into runs whose characters' Asc
    ''' values are all negative or all non-negative, and appends every run to one list in order.
    ''' </summary>
    Public Function SplitCnAndEn_into_Sebrat(ByVal theStr As String) As Collections.ArrayList

        Dim MyArr(Len(theStr)) As String   '定义动态数组，避免定义大数组总是浪费资源，数量分配好也不能太大（太大大家受不了，报变量内存分配过大)
        Dim ArrDouHao() As String
        Dim RealStr() As String
        Dim j, k, t, i As Long, sign As Boolean   'sign只要是标记下一组起始位置的
        Dim n As Long

        Dim ll As New Collections.ArrayList
        ArrDouHao = Split(theStr, vbCrLf)  '取换行数组
        '多行的存储在一个数组中，长度等于 换行个数+1
        For j = 0 To UBound(ArrDouHao)
            RealStr = Split(ArrDouHao(j), vbTab)
            '一行的有多列，用动态长度二维数组存储，每一行的列数不同，使用锯齿数组存

            For k = 0 To UBound(RealStr)
                t = 1
                For i = 1 To Len(RealStr(k))
                    If i = 1 Then
                        sign = Asc(Mid(RealStr(k), 1, 1)) < 0	'汉字asc是负数，第一个中文为真
                    Else
                        '下面是基于一个事实，中文后一定会跟一个英文字母。
                        If (Asc(Mid(RealStr(k), i, 1)) > 0 And sign Or Asc(Mid(RealStr(k), i, 1)) < 0 And sign = False) Then   '前一个是英文,后一个是中文,取前面一段字符到英文数组，然后接下来判断后面的一段英文
                            MyArr(n) = Mid(RealStr(k), t, i - t)
                            n = n + 1
                            t = i
                            sign = Not sign
                        End If
                    End If
                Next

                ' After a full pass i is Len+1, so this adds the last run; for an empty cell i
                ' stays 1 and an empty string is added.
                MyArr(n) = Mid(RealStr(k), t, i - t)
                n = n + 1

            Next
        Next
        ' Shrinks the buffer, sized Len(theStr)+1, to the n runs actually stored.
        ReDim Preserve MyArr(n - 1)
        For j = 0 To n - 1
            ll.Add(MyArr(j))
        Next
        Return ll
    End Function

    ''' <summary>
    ''' Pumps the message queue theEventNum + 1 times because the loop bound is inclusive; a
    ''' negative count pumps nothing.
    ''' </summary>
    Public Sub waitingEvent(ByVal theEventNum As Integer)


        For i As Integer = 0 To theEventNum
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Joins all characters with CRLF and tab removed, then starts a new piece at every character
    ''' equal to theChr or theChr2, so "a,b,,c" with "," gives "a","b",empty,"c"; a piece with no
    ''' characters stays Nothing. Each comparison is against one character, so a multi-character
    ''' delimiter never matches.
    ''' </summary>
    Public Function SplitChineseAndEnglishWithAnyChr(ByVal theStr As String, ByVal theChr As String, Optional theChr2 As String = Nothing) As Collections.ArrayList

        Dim MyArr(Len(theStr) - 1) As String   '定义动态数组，避免定义大数组总是浪费资源，数量分配好也不能太大（太大大家受不了，报变量内存分配过大)
        Dim ArrDouHao() As String
        Dim RealStr() As String
        Dim j, k, t As Long, sign As Boolean   'sign只要是标记下一组起始位置的
        Dim n As Long
        Dim ll As New Collections.ArrayList
        Dim duanluo() As String

        ArrDouHao = Split(theStr, vbCrLf)  '取换行数组
        '多行的存储在一个数组中，长度等于 换行个数+1
        For j = 0 To UBound(ArrDouHao)
            RealStr = Split(ArrDouHao(j), vbTab)
            '一行的有多列，用动态长度二维数组存储，每一行的列数不同，使用锯齿数组存

            For k = 0 To UBound(RealStr)
                For i As Long = 1 To Len(RealStr(k))
                    ll.Add(Mid(RealStr(k), i, 1)) '逐字分开
                Next
            Next
        Next

        ReDim duanluo(0)
        Dim i3 As Integer = 0
        Dim i2 As Integer = 0
        For i As Integer = 0 To ll.Count - 1 Step +1
            ' Comparing with Nothing is also true for an empty string, so passing "" behaves like
            ' omitting theChr2.
            If theChr2 = Nothing Then
                If Not ll(i).ToString = theChr Then
                    duanluo(UBound(duanluo)) += ll(i).ToString
                Else
                    ReDim Preserve duanluo(UBound(duanluo) + 1)
                End If
            Else
                If ll(i).ToString <> theChr And ll(i).ToString <> theChr2 Then
                    duanluo(UBound(duanluo)) += ll(i).ToString
                Else
                    ReDim Preserve duanluo(UBound(duanluo) + 1)
                End If
            End If

        Next

        Dim lll As New Collections.ArrayList

        For i As Integer = 0 To UBound(duanluo) Step +1
            lll.Add(duanluo(i))
        Next

        Return lll
    End Function

End Module
