Public Class ConnectTests
    <Fact>
    Public Sub ConnectShowsTheDeviceVersionAndDisconnectUndoesIt()
        Using device As New StandInDevice("--version V910205 --build 1234"), form = OpenTerminal()
            Connect(form, device, "9600")
            Assert.Equal("Device Connected", form.CaltelioStatusLabel.Text)
            Assert.Contains("V910205 (1234)", form.Settings.Text)
            Assert.True(form.MnuMBDisconnect.Enabled)
            ' The port and the rate chosen are kept for the next start.
            Assert.Equal(device.Port, MBUtils.Options.Caltelio.Port.Name)
            Assert.Equal(9600, MBUtils.Options.Caltelio.Port.BaudRate)

            form.MnuMBDisconnect.PerformClick()
            Assert.Equal("Device Disconnected", form.CaltelioStatusLabel.Text)
            Assert.False(form.AxMSCom.IsOpen)
            Assert.True(form.MnuMBConnect.Enabled)
            WaitFor(Function() device.Logged("CMD").Contains("pc s1 off"))
            Assert.Contains("pc s1 off", device.Logged("CMD"))

            ' Connecting again, the saved port is preselected and its whole name is taken.
            Connect(form, device)
            Assert.Equal(device.Port, form.AccessibleName)
            form.MnuMBDisconnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub AUsbBridgePortIsProbedAsUsbFirst()
        ' The name as listed is \Device\Slabser0: process arguments take a doubled backslash for one.
        Using device As New StandInDevice("--name \\Device\\Slabser0"), form = OpenTerminal()
            Try
                ' Chosen by its whole item: an earlier stand-in's entry may name the same pty.
                Answering(Sub() form.MnuMBConnect.PerformClick(),
                    Sub(f)
                        If TypeOf f Is PortSelect Then CType(f, PortSelect).PortSelectionCombo.SelectedIndex = CType(f, PortSelect).PortSelectionCombo.FindStringExact(device.Port & "    Caltelio (USB)")
                        Click(f, If(TypeOf f Is FrmCheck, "Continue", "OK"))
                    End Sub)
                Assert.Equal("Device Connected", form.CaltelioStatusLabel.Text)
                Assert.Equal("pc usb on", device.Logged("CMD").First(Function(c) c.StartsWith("pc ")))
                form.MnuMBDisconnect.PerformClick()
            Finally
                ' Its port leaves the list, so no later stand-in on the same pty shows as a bridge.
                device.Terminate()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WithNoDeviceAnsweringTheConnectionFailedAlertShows()
        ' The stand-in answers on none of the ports that the program probes.
        Using device As New StandInDevice("--link none"), form = OpenTerminal()
            Dim dialogs = Connect(form, device)
            Assert.Contains(dialogs, Function(d) d.Contains("Could not connect"))
            Assert.Equal("Device Disconnected", form.CaltelioStatusLabel.Text)
            Assert.False(MBOpen)
        End Using
    End Sub
    <Fact>
    Public Sub PortSettingsOnTheirOwnKeepTheChosenRate()
        Using form = OpenTerminal()
            Answering(Sub() form.MnuPortSettings.PerformClick(),
                      Sub(f)
                          CType(f, FrmPortProperty).SpeedCombo.Text = "57600"
                          CType(f, FrmPortProperty).FlowOptionHardware.PerformClick()
                          Click(f, "OK")
                      End Sub)
            Assert.Equal(57600, MBUtils.Options.Caltelio.Port.BaudRate)
            Assert.Equal(57600, form.AxMSCom.BaudRate)
            Assert.Equal(IO.Ports.Handshake.RequestToSend, form.AxMSCom.Handshake)
        End Using
    End Sub
End Class
