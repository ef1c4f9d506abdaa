''' <summary>
''' Upgrading the device in its boot, test and programming modes: the device stand-in takes the
''' VCH and flash exchange and writes what it was sent (--flash-out). Test files are in Upgrade/.
''' </summary>
Public Class UpgradeTests
    Implements IDisposable
    Private Shared ReadOnly Data As String = Path.Combine(Path.GetDirectoryName(StandInDevice.StubsFolder()), "MBComm", "tests", "Upgrade")
    ' V92A306.hex: 16 bytes at 0, 8 bytes at 0x20; the gap between is filled with 0xFF.
    Private Shared ReadOnly Image As Byte() = Text.Encoding.ASCII.GetBytes("Stand-in firmwar").
        Concat(Enumerable.Repeat(CByte(255), 16)).Concat(Text.Encoding.ASCII.GetBytes("e image" & vbLf)).ToArray()
    Private ReadOnly FlashOut As String = Path.GetTempFileName()

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(FlashOut)
    End Sub

    Private Function Device(mode As String, ParamArray more As String()) As StandInDevice
        Return New StandInDevice({$"--mode {mode} --erase-time 0.2 --quiet-gap 0.3 --flash-out ""{FlashOut}"""}.Concat(more).ToArray())
    End Function

    ''' <summary>File > Upgrade, answering each dialog: the file chosen, the model upgrade with a
    ''' licence number when one is given, language index 4 on MB25C, OK everywhere else.</summary>
    Private Shared Function Upgrade(form As FrmTerminal, file As String, Optional licence As String = Nothing) As List(Of String)
        Return Answering(Sub() form.MnuUpgradeMB.PerformClick(),
            Sub(f)
                If TypeOf f Is FrmUpdate Then
                    CType(f, FrmUpdate).UpgradeModelOption.Checked = licence IsNot Nothing
                ElseIf TypeOf f Is FrmModel Then
                    CType(f, FrmModel).LicenseNumberBox.Text = licence
                    Click(f, "Upgrade Model")
                    Return
                ElseIf TypeOf f Is SelLanguage Then
                    CType(f, SelLanguage).LanguageCombo.SelectedIndex = 4
                ElseIf f.GetType().Name = "DialogForm" Then
                    ChooseFile(f, Path.Combine(Data, file), "Open")
                    Return
                End If
                Click(f, "OK")
            End Sub)
    End Function

    <Fact>
    Public Sub SoftwareUpgradeFlashesTheHexFilesImageWithTheChosenLanguage()
        Using dev = Device("program-software", "--variant25c --version V91A205"), form = OpenTerminal()
            Connect(form, dev)
            Assert.Equal("Boot version", form.Settings.Text)
            Assert.True(form.MnuPortSettings.Visible)
            Dim dialogs = Upgrade(form, "V92A306.hex")
            Assert.Contains(dialogs, Function(d) d.Contains("The upgrade completed successfully."))
            ' File name, serial, hardware letter, then language index 4 (Spanish in series A).
            Assert.Contains("vch V92A30612345678F4", dev.Logged("CMD"))
            Assert.Equal(Image, File.ReadAllBytes(FlashOut))
        End Using
    End Sub

    <Fact>
    Public Sub HexFileWithABrokenLineChecksumIsRefusedAndTheFlashCancelled()
        Using dev = Device("program-software"), form = OpenTerminal()
            Connect(form, dev)
            Dim dialogs = Upgrade(form, "V92A307.hex")
            Assert.Contains(dialogs, Function(d) d.Contains("The upgrade failed."))
            WaitFor(Function() dev.Logged("CMD").Contains("foff"))
            Assert.Contains("foff", dev.Logged("CMD"))
            Assert.DoesNotContain(dev.Logged("CMD"), Function(c) c.StartsWith("flash4"))
            Assert.Equal(0L, New FileInfo(FlashOut).Length)
        End Using
    End Sub

    <Fact>
    Public Sub ModelUpgradeSendsTheLicenceNumberAndTheDeviceRefusesIt()
        Using dev = Device("program-software"), form = OpenTerminal()
            Connect(form, dev)
            ' A software upgrade first: the device's version is then no longer the one read at
            ' connect, which the model upgrade sends; the licence is refused all the same.
            Assert.Contains(Upgrade(form, "V92A306.hex"), Function(d) d.Contains("The upgrade completed successfully."))
            Dim dialogs = Upgrade(form, Nothing, "LIC-0042")
            Assert.Contains(dialogs, Function(d) d.StartsWith("Device Model Upgrade|") AndAlso d.Contains("12345678|") AndAlso d.Contains("V910205|"))
            Assert.Contains(dialogs, Function(d) d.Contains("An error occurred during the upgrade."))
            ' Nothing is flashed after the refused request.
            Assert.Equal("vch V910205LIC-0042F", dev.Logged("CMD").Last())
        End Using
    End Sub

    <Fact>
    Public Sub SoundLibraryGoesOutAfterItsHeaders()
        Using dev = Device("program-sounds"), form = OpenTerminal()
            Connect(form, dev)
            Dim dialogs = Upgrade(form, "SOUNDS.sfx")
            Assert.Contains(dialogs, Function(d) d.Contains("The upgrade completed successfully."))
            Assert.Contains("sound headers" & vbTab & "b'SFXHEAD1234567'", dev.Logged("FLASH"))
            Assert.Equal(File.ReadAllBytes(Path.Combine(Data, "SOUNDS.sfx")), File.ReadAllBytes(FlashOut))
        End Using
    End Sub

    <Fact>
    Public Sub BootLoaderIsFlashedWithoutVersionCheck()
        Using dev = Device("boot-loader"), form = OpenTerminal()
            ' As at the program's start: no version was read, as none is in boot-loader mode.
            VersionOld = Nothing
            Connect(form, dev)
            Assert.False(form.MnuPortSettings.Visible)
            Dim dialogs = Upgrade(form, "V92A306.hex")
            Assert.Contains(dialogs, Function(d) d.Contains("The upgrade completed successfully."))
            Assert.DoesNotContain(dev.Logged("CMD"), Function(c) c.StartsWith("vch"))
            Assert.Equal(Image, File.ReadAllBytes(FlashOut))
        End Using
    End Sub

    <Fact>
    Public Sub TheModelConfirmedForATestVersionIsSelectedAgainNextTime()
        Using form = OpenTerminal()
            Dim writerPlus As Boolean
            For Each confirm In {True, False}
                Answering(Sub() PagingSet.DefInstance.ShowDialog(form),
                    Sub(f)
                        writerPlus = CType(f, PagingSet).VersionWriterPlus.Checked
                        CType(f, PagingSet).VersionWriterPlus.Checked = True
                        Click(f, If(confirm, "OK", "Cancel"))
                    End Sub)
            Next
            Assert.True(writerPlus)
        End Using
    End Sub

    <Fact>
    Public Sub HexToBinFillsGapsWrapsHighAddressesAndChecksEachLine()
        Using form = OpenTerminal()
            Dim bin = Path.GetTempFileName()
            Dim convert = Function(hex As String)
                              File.Delete(bin)
                              Return CBool(GetType(FrmTerminal).GetMethod("HexToBin", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {hex, bin}))
                          End Function
            Dim flashCmd = Function() CStr(GetType(FrmTerminal).GetField("flash_cmd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form))
            Assert.True(convert(Path.Combine(Data, "V92A306.hex")))
            Assert.Equal(Image, File.ReadAllBytes(bin))
            ' Size, then the byte sum mod 256 with each 0xFF of the fill counted, then "0".
            Assert.Equal("401520", flashCmd())
            Assert.False(convert(Path.Combine(Data, "V92A307.hex")))

            ' An upper address of 0x10 keeps only its low four bits: the data lands at 0.
            Dim high = Path.GetTempFileName()
            File.WriteAllText(high, ":020000040010EA" & vbCrLf & ":0400000001020304F2" & vbCrLf & ":00000001FF" & vbCrLf)
            Assert.True(convert(high))
            Assert.Equal(New Byte() {1, 2, 3, 4}, File.ReadAllBytes(bin))
            Assert.Equal("4100", flashCmd())
            File.Delete(high)
            File.Delete(bin)
            ' A line is good when its bytes, checksum included, add up to 0 mod 256.
            Assert.True(form.CheckLineChecksum({&H10, &H20, &HD0}))
            Assert.False(form.CheckLineChecksum({&H10, &H20, &HD1}))
        End Using
    End Sub

    <Fact>
    Public Sub VersionConflictAsksForTheSameOrAnOlderVersionAndStopsOnNo()
        Using form = OpenTerminal()
            Dim conflict = Function(file As String, device As String, answer As String)
                               SendFileName = file
                               VersionOld = device
                               Dim result As Boolean
                               Dim dialogs = Answering(Sub() result = CBool(GetType(FrmTerminal).GetMethod("VersionConflict", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, Nothing)),
                                                       Sub(f) Click(f, answer))
                               Return result & String.Concat(dialogs.Select(Function(d) If(d.Contains("older"), " older", " same")))
                           End Function
            Assert.Equal("True same", conflict("V910205", "V910205", "No"))
            Assert.Equal("False same", conflict("V910205", "V910205", "Yes"))
            Assert.Equal("True older", conflict("V900209", "V910205", "No"))
            Assert.Equal("False older", conflict("V910204", "V910205", "Yes"))
            Assert.Equal("False", conflict("V920306", "V910205", "No"))
            ' A newer main version is newer whatever its minor part.
            Assert.Equal("False", conflict("V920101", "V910205", "No"))
            ' Without a leading V the main version is the first three digits.
            Assert.Equal("False", conflict("1050306", "V910205", "No"))
            Assert.Equal("True older", conflict("0900306", "V910205", "No"))
        End Using
    End Sub
End Class
