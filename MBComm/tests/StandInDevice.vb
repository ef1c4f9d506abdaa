''' <summary>
''' Starts the device stand-in (stubs/device/device.py) on a pseudo-terminal listed in the Mono
''' registry store that the test run uses, and stops it again.
''' </summary>
Friend Class StandInDevice
    Implements IDisposable

    Private ReadOnly process As Diagnostics.Process
    Friend ReadOnly Port As String
    ''' <summary>The TCP port, when started with --tcp.</summary>
    Friend ReadOnly TcpPort As String
    Friend ReadOnly LogFile As String = Path.GetTempFileName()

    ''' <summary>The repository's stubs folder.</summary>
    Friend Shared Function StubsFolder() As String
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(root, "stubs"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Return Path.Combine(root, "stubs")
    End Function

    Friend Sub New(ParamArray options As String())
        Dim ready = Path.GetTempFileName()
        File.Delete(ready)
        Dim args = $"""{Path.Combine(StubsFolder(), "device", "device.py")}"" --ready-file ""{ready}"" --log ""{LogFile}"" " & String.Join(" ", options)
        process = Process.Start(New ProcessStartInfo("python3", args) With {.UseShellExecute = False})
        Dim waited = 0
        Do Until File.Exists(ready) AndAlso File.ReadAllText(ready).Contains(vbLf)
            Threading.Thread.Sleep(50)
            waited += 50
            If waited > 10000 Then Throw New TimeoutException("device stand-in did not start")
        Loop
        Port = File.ReadAllLines(ready)(0)
        TcpPort = File.ReadAllLines(ready).ElementAtOrDefault(1)
        File.Delete(ready)
    End Sub

    ''' <summary>What the stand-in logged of one kind (CMD, REPLY, STORE, EMBOSS, ...).</summary>
    Friend Function Logged(kind As String) As List(Of String)
        Return File.ReadAllLines(LogFile).Where(Function(l) l.StartsWith(kind & vbTab)).
            Select(Function(l) l.Substring(kind.Length + 1)).ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If process.HasExited Then Return
        process.Kill()
        process.WaitForExit()
    End Sub

    ''' <summary>Ends the stand-in with SIGTERM, on which it takes its port off the registry.</summary>
    Friend Sub Terminate()
        Diagnostics.Process.Start("kill", "-TERM " & process.Id).WaitForExit()
        process.WaitForExit()
    End Sub

    ''' <summary>The Mimic's send key: the stand-in sends its current file (SIGUSR1).</summary>
    Friend Sub PressSend()
        Diagnostics.Process.Start("kill", "-USR1 " & process.Id).WaitForExit()
    End Sub
End Class
