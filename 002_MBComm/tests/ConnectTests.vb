Public Class ConnectTests
    <Fact>
    Public Sub ConnectShowsTheDeviceVersionAndDisconnectUndoesIt()
        Using device As New StandInDevice("--version V910205 --build 1234"), form = OpenTerminal()
            Dim dialogs = Connect(form, device)
            Assert.Equal("Device Connected", form.CaltelioStatusLabel.Text)
            Assert.Contains("V910205 (1234)", form.Settings.Text)
            Assert.True(form.MnuMBDisconnect.Enabled)
            Assert.Equal(device.Port, MBUtils.Options.Caltelio.Port.Name)

            form.MnuMBDisconnect.PerformClick()
            Assert.Equal("Device Disconnected", form.CaltelioStatusLabel.Text)
            Assert.False(form.AxMSCom.IsOpen)
            Assert.True(form.MnuMBConnect.Enabled)
            Assert.Contains("pc s1 off", device.Logged("CMD"))
        End Using
    End Sub
End Class
