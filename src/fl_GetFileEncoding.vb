' Detects a text file's encoding from its first two bytes, and separately decodes a UTF-8 byte
' array into a string bit by bit. The two functions share no state: GetFileEncoding opens the file
' itself, while UTFToUnicode works on bytes the caller has already read.
Imports System.IO
Imports System.Text

Module fl_GetFileEncoding
    '获取文本的编码
    '流的格式

    Public Function GetFileEncoding(theFileName As String) As Encoding
        Dim fs As New FileStream(theFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim ss() As Byte
        Using br As New BinaryReader(fs)
            ' Only two bytes are read, which is enough to tell the three byte order marks checked
            ' below apart.
            ss = br.ReadBytes(2)
            br.Close()
        End Using

        ' An empty or one-byte file gets Encoding.Default, as does any file whose first two bytes
        ' match no mark.
        If ss.Length < 2 Then
            Return Encoding.Default
        End If

        ' EF BB are the first two bytes of the UTF-8 byte order mark; FE FF marks big-endian
        ' UTF-16 and FF FE little-endian UTF-16.
        If ss(0) = &HEF AndAlso ss(1) = &HBB Then
            Return Encoding.UTF8
        ElseIf ss(0) = &HFE AndAlso ss(1) = &HFF Then
            Return Encoding.BigEndianUnicode
        ElseIf ss(0) = &HFF AndAlso ss(1) = &HFE Then
            Return Encoding.Unicode
        Else
            Return Encoding.Default
        End If
    End Function

    'UTF8 转Unicode（ANSI）代码
    '通过判断根据UTF8编码方法进行。
    'UTF8到Unicode的转换
    'UTF8编码的规则：
    '1. 如果只有一个字节则其最高二进制位为0；
    '2. 如果是多字节，其第一个字节从最高位开始，连续的二进制位值为1的个数决定了其编码的位数，
    '     其余各byte均以10开头。
    'UTF8最多可用到6个字节。
    '如：1110xxxx 10xxxxxx 10xxxxxx表示安[1101, 10000000,10101101]
    'Unicode在[0080-07ff]范围内的符合UTF8_2编码。
    'Unicode在0800以上的符合UTF8_3编码。
    Public Function UTFToUnicode(bytes() As Byte) As String
        ' Single-bit masks from the top bit down, filled on the first call only and kept between
        ' calls because they are Static.
        Static xarrBytes(5) As Byte
        Static xbytInited As Boolean
        Dim i As Long
        Dim lngLen As Long
        Dim ii As Long
        Dim bytCount As Long

        Dim lngUnicode As Long

        Dim strResult As String
        If Not xbytInited Then
            xarrBytes(0) = CByte(&H80)
            xarrBytes(1) = CByte(&H40)
            xarrBytes(2) = CByte(&H20)
            xarrBytes(3) = CByte(&H10)
            xarrBytes(4) = CByte(&H8)
            xarrBytes(5) = CByte(&H4)
            xbytInited = True
        End If

        On Error Resume Next

        lngLen = UBound(bytes)
        strResult = ""
        For i = 0 To lngLen
            ' Counts the lead byte's leading 1 bits: E5 (11100101) stops at mask 20, so bytCount =
            ' 3; an ASCII byte stops at once and gives 0.
            For ii = 0 To UBound(xarrBytes)
                If (bytes(i) And xarrBytes(ii)) = 0 Then Exit For
            Next
            bytCount = ii

            lngUnicode = bytes(i)
            If bytCount > 1 Then
                For ii = 1 To bytCount - 1
                    If (bytes(i + ii) And &HC0) = &H80 Then
                        ' Each continuation byte shifts the value left six bits and adds its low
                        ' six bits: E5 AE 89 gives E5B89.
                        lngUnicode = lngUnicode * &H40& Or (bytes(i + ii) And &H3F)
                    Else
                        MsgBox("UTF-8编码错误！ " & Hex(bytes(i + ii)))
                    End If
                Next
                ' Skips the continuation bytes already consumed; the For loop's own step covers
                ' the last one.
                i = i + bytCount - 1
            End If
            '高0位的处理（编码自适应
            Select Case bytCount
                Case 0
                    lngUnicode = lngUnicode And &H7F
                Case 2
                    lngUnicode = lngUnicode And &H7FF
                Case 3
                    ' Clears the lead byte's marker bits that the shifts carried upward: E5B89 And
                    ' FFFF = 5B89, the 安 from the comment above.
                    lngUnicode = lngUnicode And &HFFFF&
                Case 4
                    lngUnicode = lngUnicode And &H1FFFFF
                Case 5
                    lngUnicode = lngUnicode And &H3FFFFFF
                Case 6
                    lngUnicode = lngUnicode And &H7FFFFFFF
            End Select

            ' A code point past &HFFFF (a four-byte sequence) takes a surrogate pair.
            strResult = strResult & If(lngUnicode > &HFFFF&, Char.ConvertFromUtf32(lngUnicode), ChrW(lngUnicode))
        Next

        UTFToUnicode = strResult
    End Function

End Module
