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
                          Click(f, "OK")
                      End Sub)
            Assert.Equal(57600, MBUtils.Options.Caltelio.Port.BaudRate)
            Assert.Equal(57600, form.AxMSCom.BaudRate)
        End Using
    End Sub
End Class
