' Stand-in for one member of the Visual Basic runtime, Microsoft.VisualBasic.FileSystem.ChDrive,
' which under Mono throws ArgumentException for a path with no drive letter (a Linux path).
' Being in the program's own namespace, it is found before the runtime's module by the
' unqualified ChDrive call in FrmTerminal_Load.
Module VisualBasicRuntimeStandIn
    Public Sub ChDrive(ByVal drive As String)
        ' A path with no drive letter has no drive to change to.
        If drive Is Nothing OrElse drive.Length < 2 OrElse drive(1) <> ":"c Then Exit Sub
        Microsoft.VisualBasic.FileSystem.ChDrive(drive)
    End Sub
End Module
