Public Class MimicTests
    ''' <summary>Device > Connect Mimic (or the Mimic's status icon), choosing the stand-in's port.</summary>
    Private Shared Function ConnectMimic(form As FrmTerminal, mimic As StandInDevice, Optional connect As Action = Nothing) As List(Of String)
        Return Connection.Connect(form, mimic, connectAction:=If(connect, Sub() form.MnuMimicConnect.PerformClick()))
    End Function

    <Fact>
    Public Sub MimicConnectsAndDisconnectsAndItsPortIsOfferedAtTheNextStart()
        Using device As New StandInDevice(), mimic As New StandInDevice("--mimic")
            Using form = OpenTerminal()
                ' The echo of a device connected before is back after the Mimic.
                Echo = True
                Dim dialogs = ConnectMimic(form, mimic)
                Assert.Contains(dialogs, Function(d) d.StartsWith("Mimic Connection|") AndAlso d.Contains("Make sure the Mimic"))
                Assert.Equal("Mimic Connected", form.EmbosserStatusLabel.Text)
                Assert.Equal("MB-Comm - Mimic Connected", form.Text)
                Assert.True(form.AxMSCom.IsOpen)
                Assert.Equal(9600, form.AxMSCom.BaudRate)
                Assert.True(form.MnuMimicDisconnect.Enabled)
                Assert.False(form.MnuMBConnect.Enabled)
                Assert.Equal("&Send Text File to Mimic...", form.MnuSendText.Text)
                Assert.Equal(mimic.Port, MBUtils.Options.Mimic.PortName)
                ' The probe may be logged after the connect returns, so the log is awaited before
                ' the assertion.
                WaitFor(Function() mimic.Logged("MIMIC").Contains("probe"))
                Assert.Contains("probe", mimic.Logged("MIMIC"))

                form.MnuMimicDisconnect.PerformClick()
                Assert.Equal("Mimic Disconnected", form.EmbosserStatusLabel.Text)
                Assert.False(form.AxMSCom.IsOpen)
                Assert.True(form.MnuMimicConnect.Enabled)
                Assert.True(form.MnuMBConnect.Enabled)
                Assert.Equal("&Send Text File to Device...", form.MnuSendText.Text)
                Assert.True(Echo)
            End Using
            ' At the next start the Mimic's port, listed after the device's, is the one chosen;
            ' cancelling the check dialog connects nothing and shows no alert.
            Using form = OpenTerminal()
                Dim offered As String = Nothing
                ' offered records the combo's text when PortSelect opens, before OK is clicked;
                ' Cancel on the check dialog then ends the attempt.
                Dim dialogs = Answering(Sub() form.MnuMimicConnect.PerformClick(),
                    Sub(f)
                        If TypeOf f Is PortSelect Then offered = CType(f, PortSelect).PortSelectionCombo.Text
                        Click(f, If(TypeOf f Is FrmCheck, "Cancel", "OK"))
                    End Sub)
                Assert.StartsWith(mimic.Port & " ", offered)
                ' Two dialogs, the port choice and the check; an alert would make three.
                Assert.Equal(2, dialogs.Count)
                Assert.False(mimicOn)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheSecondStatusIconConnectsAndDisconnectsTheMimic()
        ' A PictureBox has no PerformClick, so the protected Control.OnClick is invoked through
        ' reflection, which raises Click as a user's click would.
        Dim clickIcon = Sub(icon As PictureBox) GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(icon, {EventArgs.Empty})
        Using mimic As New StandInDevice("--mimic"), form = OpenTerminal()
            ' _imgNotConnected_1 is clicked as the connect action; the port choice and the check
            ' dialog are answered as they are for the menu item.
            ConnectMimic(form, mimic, Sub() clickIcon(form._imgNotConnected_1))
            Assert.True(mimicOn)
            Assert.Equal("Mimic Connected", form.EmbosserStatusLabel.Text)
            clickIcon(form._imgConnected_1)
            Assert.False(mimicOn)
            Assert.Equal("Mimic Disconnected", form.EmbosserStatusLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WhenTheMimicCannotBeOpenedTheFailureAlertShows()
        ' Killed, the stand-in leaves its port listed but gone.
        Dim mimic As New StandInDevice("--mimic")
        mimic.Dispose()
        Using form = OpenTerminal()
            ' The dead port is still offered and is chosen, so the failure comes from opening it
            ' and shows as the Mimic connection alert.
            Dim dialogs = ConnectMimic(form, mimic)
            Assert.Contains(dialogs, Function(d) d.StartsWith("Mimic Connection|Could not connect to the Mimic"))
            Assert.False(mimicOn)
            Assert.Equal("Mimic Disconnected", form.EmbosserStatusLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OnANewerDeviceTheMimicItemsSwitchEmbossingOffAndOn()
        ' With a device connected, the Mimic items are relabelled Embosser On and Embosser Off and
        ' act on the device's embossing.
        Using device As New StandInDevice(), form = OpenTerminal()
            Connect(form, device)
            Assert.Equal("Embosser On", form.MnuMimicConnect.Text)
            Assert.Equal("Embosser Off", form.MnuMimicDisconnect.Text)
            Assert.True(form.MnuMimicDisconnect.Enabled)

            form.MnuMimicDisconnect.PerformClick()
            Assert.Equal("Embosser Off", form.EmbosserStatusLabel.Text)
            Assert.True(form.MnuMimicConnect.Enabled)
            Assert.False(form.MnuMimicDisconnect.Enabled)
            form.MnuMimicConnect.PerformClick()
            Assert.Equal("Embosser On", form.EmbosserStatusLabel.Text)
            Assert.True(form.MnuMimicDisconnect.Enabled)
            ' Commands before the first em off are skipped, so em commands sent during the connect
            ' do not count.
            Dim fromEmOff = Function() device.Logged("CMD").SkipWhile(Function(c) c <> "em off")
            WaitFor(Function() fromEmOff().Contains("em on"))
            Assert.Equal({"em off", "em on"}, fromEmOff())
            form.MnuMBDisconnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub TextFileIsSentToTheMimic()
        Dim text = Path.GetTempFileName()
        File.WriteAllText(text, "Hello Mimic" & vbCrLf)
        Using mimic As New StandInDevice("--mimic"), form = OpenTerminal()
            ConnectMimic(form, mimic)
            Dim dialogs = Answering(Sub() form.MnuSendText.PerformClick(),
                Sub(f)
                    ' The translation step goes on with Next; any other dialog is taken as the
                    ' open-file dialog.
                    If TypeOf f Is ForwardTranslationOptions Then Click(f, "Next") Else ChooseFile(f, text, "Open")
                End Sub)
            ' Two dialogs, the translation options and the file choice; any alert would raise the
            ' count.
            Assert.Equal(2, dialogs.Count)
            WaitFor(Function() mimic.Logged("MIMIC-STORE").Any())
            ' 13 bytes: the 11 characters of "Hello Mimic" plus CR and LF.
            Assert.Equal("RECEIVED1" & vbTab & "13 bytes" & vbTab & "b'Hello Mimic\r\n'", mimic.Logged("MIMIC-STORE").Single())
            Assert.True(form.MnuSendText.Enabled)
            form.MnuMimicDisconnect.PerformClick()
        End Using
        File.Delete(text)
    End Sub

    <Fact>
    Public Sub FileFromTheMimicIsSavedThenDisplayedAndTheMimicDisconnects()
        Dim saved = Path.GetTempFileName()
        ' GetTempFileName creates the file, so it is deleted to give the save dialog a path with
        ' nothing there.
        File.Delete(saved)
        Using mimic As New StandInDevice("--mimic"), form = OpenTerminal()
            ConnectMimic(form, mimic)
            ' The user presses Send on the Mimic after the alert.
            Dim pressSend = Sub(f As Form)
                                If f.Text.EndsWith("from Mimic") Then
                                    Click(f, "OK")
                                    mimic.PressSend()
                                Else
                                    ChooseFile(f, saved, "Save")
                                End If
                            End Sub
            Dim dialogs = Answering(Sub() form.MnuReceiveFile.PerformClick(), pressSend)
            Assert.Contains(dialogs, Function(d) d.StartsWith("Save Text from Mimic to PC File|"))
            Assert.Contains("Receive File from Mimic|Click OK, then press Send on the Mimic.|OK", dialogs)
            Assert.Equal("Hello from the device stand-in." & vbCrLf & "This file lives in its memory." & vbCrLf, File.ReadAllText(saved))

            ' After the receive the same file is shown on the screen.
            dialogs = Answering(Sub() form.MnuDisplayFile.PerformClick(), pressSend)
            ' Only the alert comes: displaying asks for no file.
            Assert.Equal({"Display File from Mimic|Click OK, then press Send on the Mimic.|OK"}, dialogs)
            ' MimicDisplay turns False once the display is over, so the terminal is read only
            ' after that.
            WaitFor(Function() Not form.MimicDisplay, 10)
            Assert.Contains("This file lives in its memory.", form.TxtTerm.Text)

            ' The screen is not saved: Cancel keeps the Mimic, No disconnects it.
            Assert.True(form.MnuMimicDisconnect.Enabled)
            ' Cancel on the save question leaves the Mimic connected.
            dialogs = Answering(Sub() form.MnuMimicDisconnect.PerformClick(), Sub(f) Click(f, "Cancel"))
            Assert.StartsWith("Disconnect Mimic|Do you want to save", dialogs.Single())
            Assert.True(mimicOn)
            Answering(Sub() form.MnuMimicDisconnect.PerformClick(), Sub(f) Click(f, "No"))
            Assert.False(mimicOn)
            ' The paths saved on the way leave the Mimic's port setting usable: it connects again.
            ConnectMimic(form, mimic)
            Assert.True(mimicOn)
            Answering(Sub() form.MnuMimicDisconnect.PerformClick(), Sub(f) Click(f, "No"))
        End Using
        File.Delete(saved)
    End Sub
End Class
