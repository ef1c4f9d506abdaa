''' <summary>
''' Groups lowercase string constants naming ports. It holds no instance state.
''' </summary>
Public Structure Ports
    Public Const USB As String = "usb"
    Public Const S1 As String = "s1"
    Public Const S2 As String = "s2"
    Public Const CS As String = "cs"
    Public Const SS As String = "ss"
End Structure
