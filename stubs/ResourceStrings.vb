' STAND-IN, not the real thing: the program's hidden string table (ResourceStrings.StringDecoder)
' is not part of this source. This plain stand-in only lets the program build and run: every
' call returns String.Empty. It decodes nothing and holds no text.
Namespace ResourceStrings
    Public Module StringDecoder
        Public Function KX0HrYNeb(ByVal id As Integer) As String
            Return String.Empty
        End Function

        Public Function GetString(ByVal id As Integer) As String
            Return String.Empty
        End Function

        Public Function Decode(ByVal id As Integer) As String
            Return String.Empty
        End Function
    End Module
End Namespace
