Module StringExtensions
    ''' <summary>
    ''' Returns a subtring of <paramref name="source"/> starting at <paramref name="start"/>
    ''' and with a length of <paramref name="length"/> or the empty string if <paramref name="start"/> is invalid.
    ''' If <paramref name="length"/> is specified and the string is shorter than
    ''' <paramref name="start"/>+<paramref name="length"/>, the rest of the string after <paramref name="start"/>
    ''' is returned.
    ''' </summary>
    ''' <param name="source">The source string.</param>
    ''' <param name="start">The index at which to begin the substring search.</param>
    ''' <param name="length">An optional length for the substring.</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SubStr(source As String, start As Integer, Optional length As Integer = 0) As String
        ' A Nothing source throws here, since Length is read before any check.
        If start >= source.Length Or start < 0 Then ''The start index must be in bounds
            Return ""
        ElseIf length = 0 Or length < 0 Then ''The length is not set or invalid
            Return source.Substring(start)
        ElseIf start + length < source.Length Then ''The whole substring fits within the input string
            Return source.Substring(start, length)
        Else ''Length exceeds the bounds of source, so just return the remainder of the string
            Return source.Substring(start)
        End If
    End Function
End Module
