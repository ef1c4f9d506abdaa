Public Class InternetTests
    ''' <summary>Pumps the window's messages until the condition holds (the adapter talks by window messages).</summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean), seconds As Integer)
        Dim until = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub ConnectViaInternetThroughTheNetworkAdapter()
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim proxyPort = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim device As New StandInDevice("--tcp 0")
        Dim configServer = Process.Start(New ProcessStartInfo("python3",
            $"""{StandInDevice.StubsFolder}/configserver/configserver.py"" --quiet --port {proxyPort} --mbcomm-port {device.TcpPort}") With {.UseShellExecute = False})
        ' The config server is reached as the program's HTTP proxy, never at the address it names.
        Environment.SetEnvironmentVariable("http_proxy", $"http://127.0.0.1:{proxyPort}")
        Threading.Thread.Sleep(500)
        Try
            Using form = OpenTerminal()
                ' The adapter is started from the program's folder.
                ChDir(AppDomain.CurrentDomain.BaseDirectory)
                Answering(Sub()
                              form.ConnectViaInternet.PerformClick()
                              WaitFor(Function() form.CaltelioStatusLabel.Text = "Device Connected", 30)
                          End Sub, Sub(f) Click(f, "Continue"))
                Assert.Equal("Device Connected", form.CaltelioStatusLabel.Text)
                Assert.True(form.MnuMBInternetDisconnect.Enabled)
                Assert.Equal(3, mbEmulatorMode)
                Assert.Contains("pc usb on", device.Logged("CMD"))

                form.MnuMBInternetDisconnect.PerformClick()
                WaitFor(Function() device.Logged("TCP").Contains("closed"), 10)
                Assert.Equal("Device Disconnected", form.CaltelioStatusLabel.Text)
                Assert.Contains("closed", device.Logged("TCP"))

                ' The adapter dropping the link disconnects too.
                Answering(Sub()
                              form.ConnectViaInternet.PerformClick()
                              WaitFor(Function() form.CaltelioStatusLabel.Text = "Device Connected", 30)
                          End Sub, Sub(f) Click(f, "Continue"))
                Assert.Equal("Device Connected", form.CaltelioStatusLabel.Text)
                device.Dispose()
                WaitFor(Function() form.CaltelioStatusLabel.Text = "Device Disconnected", 15)
                Assert.Equal("Device Disconnected", form.CaltelioStatusLabel.Text)
            End Using
        Finally
            Environment.SetEnvironmentVariable("http_proxy", Nothing)
            configServer.Kill()
            device.Dispose()
        End Try
    End Sub
End Class
