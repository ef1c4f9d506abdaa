Public Class InternetTests
    <Fact>
    Public Sub ConnectViaInternetThroughTheNetworkAdapter()
        ' Binding to port 0 lets the system pick a free port; its number is read, and the listener
        ' is stopped so the config server can bind that port itself.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim proxyPort = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim device As New StandInDevice("--tcp 0")
        Dim configServer = Process.Start(New ProcessStartInfo("python3",
            $"""{StandInDevice.StubsFolder}/configserver/configserver.py"" --quiet --port {proxyPort} --mbcomm-port {device.TcpPort}") With {.UseShellExecute = False})
        ' The config server is reached as the program's HTTP proxy, never at the address it names.
        Environment.SetEnvironmentVariable("http_proxy", $"http://127.0.0.1:{proxyPort}")
        ' Gives the config server a moment to start listening before the program's first request
        ' goes through the proxy.
        Threading.Thread.Sleep(500)
        Try
            Using form = OpenTerminal()
                ' The adapter is started from the program's folder.
                ChDir(AppDomain.CurrentDomain.BaseDirectory)
                ' The wait for the connected label is inside the action, so Answering's timer
                ' keeps running and answers with Continue any dialog that opens while the link
                ' comes up.
                Answering(Sub()
                              form.ConnectViaInternet.PerformClick()
                              WaitFor(Function() form.CaltelioStatusLabel.Text = "Device Connected", 30)
                          End Sub, Sub(f) Click(f, "Continue"))
                Assert.Equal("Device Connected", form.CaltelioStatusLabel.Text)
                Assert.True(form.MnuMBInternetDisconnect.Enabled)
                Assert.Equal(3, mbEmulatorMode)
                Assert.Contains("pc usb on", device.Logged("CMD"))

                ' Typing in chat mode and the device directory go over the same route.
                TerminalTests.ChatMode(form)
                TerminalTests.Type(form, "Hi")
                Assert.True(WaitFor(Function() device.Logged("TEXT").Count = 2, 10))
                ' The device's echo shows, so disconnecting asks whether to save the display.
                Assert.True(WaitFor(Function() form.TxtTerm.Text = "Hi", 10))
                TerminalTests.ChatMode(form)
                Dim listed As String() = Nothing
                ' AfterLoad holds the answer back until MBDirView's Load is done, so the listing
                ' is read only after the directory has come over the Internet route; any other
                ' dialog gets OK.
                Answering(Sub() form.MnuMBMemory.PerformClick(), MemoryTests.AfterLoad(
                    Sub(f)
                        If TypeOf f Is MBDirView Then listed = MemoryTests.Listed(f) : Click(f, "Exit") Else Click(f, "OK")
                    End Sub))
                Assert.NotEmpty(listed)

                ' No declines saving the display, so no file dialog follows and the disconnect
                ' goes straight on.
                Answering(Sub() form.MnuMBInternetDisconnect.PerformClick(), Sub(f) Click(f, "No"))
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
