' Stand-in for one member of the .NET runtime, Process.Start(fileName), which under Mono fails
' for a document (it tries to run the file itself: "Access denied") instead of opening it with
' the program that the desktop gives its type. Being in the program's own namespace, this class
' is found before System.Diagnostics.Process by the program's Process.Start calls; under Mono a
' document is handed to xdg-open, elsewhere and for a ProcessStartInfo the runtime's Start runs.
Class Process
    Public Shared Function Start(fileName As String) As System.Diagnostics.Process
        If Type.GetType("Mono.Runtime") Is Nothing Then Return System.Diagnostics.Process.Start(fileName)
        Return System.Diagnostics.Process.Start(New ProcessStartInfo("xdg-open", """" & fileName.Replace("\", "/") & """") With {.UseShellExecute = False})
    End Function

    Public Shared Function Start(startInfo As ProcessStartInfo) As System.Diagnostics.Process
        Return System.Diagnostics.Process.Start(startInfo)
    End Function
End Class
