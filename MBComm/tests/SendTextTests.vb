''' <summary>
''' File > Send Text File: forward translation, the file dialog, the device name and encoding in
''' the directory dialog, the transfer and its Cancel; then the text and encoding rules it rests on.
''' </summary>
Public Class SendTextTests
    Private Shared Function TextFile(text As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim name = Path.Combine(folder, "note.txt")
        File.WriteAllText(name, text)
        Return name
    End Function

    ''' <summary>The bytes as the stand-in's log shows them (a Python bytes literal).</summary>
    Private Shared Function AsLogged(bytes As Byte()) As String
        Return "b'" & String.Concat(bytes.Select(Function(b) If(b = 13, "\r", If(b = 10, "\n",
            If(b >= 32 AndAlso b < 127, ChrW(b).ToString(), "\x" & b.ToString("x2")))))) & "'"
    End Function

    ''' <summary>Send Text File, answering the forward-translation choice, Mono's file dialog and
    ''' the directory dialog (encoding chosen, then OK, or Exit).</summary>
    Private Shared Function Send(form As FrmTerminal, file As String, forward As Boolean, Optional exitDirectory As Boolean = False) As List(Of String)
        ' The directory dialog asks the device for its files while it loads, pumping messages.
        Return Answering(Sub() form.MnuSendText.PerformClick(), MemoryTests.AfterLoad(
            Sub(f)
                If TypeOf f Is ForwardTranslationOptions Then
                    Dim options = CType(f, ForwardTranslationOptions)
                    options.NoForwardTranslation.Checked = Not forward
                    options.ForwardTranslationOn.Checked = forward
                    options.ConfirmButton.PerformClick()
                ElseIf TypeOf f Is MBDirView Then
                    Dim dir = CType(f, MBDirView)
                    dir.EncodingsSelection.SelectedItem = MBComm.CodePages.First(Function(c) c.Value = MBComm.CodePage.CentralEuropean)
                    If exitDirectory Then dir.ExitButton.PerformClick() Else dir.ConfirmButton.PerformClick()
                Else ' Mono's file dialog: the file name box and Open
                    ChooseFile(f, file, "Open")
                End If
            End Sub))
    End Function

    <Fact>
    Public Sub ATextFileInACentralEuropeanCodePageArrivesWholeOnTheDevice()
        ' Ť, ť, Š and Ž exist in code page 1250 only below 161, where the device table keeps them.
        Dim line = "Ťuk ťuk, Šimon a Žofie" & vbCrLf
        Dim file = TextFile(line)
        Using device As New StandInDevice(), form = OpenTerminal()
            Connect(form, device)
            Send(form, file, False)
            Dim sent = Text.Encoding.GetEncoding(1250).GetBytes(line)
            WaitFor(Function() device.Logged("STORE").Any())
            Assert.Contains($"NOTE.TXT{vbTab}{sent.Length} bytes{vbTab}{AsLogged(sent)}", device.Logged("STORE"))
            ' The file-sent state: the send controls are back and the embosser is on again.
            Assert.True(form.MnuSendText.Enabled)
            Assert.True(form.MainToolbar.Buttons("TransmitTextFile").Enabled)
            Assert.Equal("Embosser On", form.EmbosserStatusLabel.Text)
            Assert.Equal(Path.GetDirectoryName(file), MBUtils.Options.Paths.SendFilePath)
        End Using
    End Sub

    <Fact>
    Public Sub ExitInTheDirectoryOrCancelDuringTheTransferStopsTheSend()
        Dim line = "Cancel comes before the end of this line of text." & vbCrLf
        Dim file = TextFile(line)
        Using device As New StandInDevice(), form = OpenTerminal()
            Connect(form, device)
            Send(form, file, False, exitDirectory:=True)
            Assert.DoesNotContain(device.Logged("CMD"), Function(c) c.StartsWith("begin"))
            Assert.True(form.MnuSendText.Enabled)

            Dim cancelled = False
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    If Not cancelled AndAlso form.SentCharactersCount >= 12 Then
                        cancelled = True
                        ProgressWindow.Instance.CancellButton.PerformClick()
                    End If
                End Sub
            timer.Start()
            Send(form, file, True)
            timer.Dispose()
            ' The stand-in drops the forward-translation lead-in; what came before Cancel is kept.
            WaitFor(Function() device.Logged("STORE").Any())
            Dim stored = device.Logged("STORE").Single().Split(vbTab(0))
            Assert.StartsWith(stored(2).TrimEnd("'"c), AsLogged(Text.Encoding.ASCII.GetBytes(line)))
            Assert.InRange(CInt(stored(1).Split(" "c)(0)), 5, line.Length - 10)
            Assert.Contains("std ft", device.Logged("CMD"))
            Assert.False(FileHandler.ForwardTranslation)
            Assert.True(form.MnuSendText.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ParseActsOnDeviceMarkersAndKeepsOtherBracesAsText()
        Dim braces = (StartCmd, EndCmd)
        ReceiveFinished = False
        Assert.Equal("a" & vbNullChar & "b" & Chr(26) & "c", TextParser.Parse("a{PC" & Chr(252) & "}b{PC" & Chr(251) & "}c"))
        Assert.Equal("end", TextParser.Parse("end{PC" & Chr(253) & "}"))
        Assert.True(ReceiveFinished)
        ' Other commands, and ones broken by a space, a carriage return or a new brace, stay text.
        Assert.Equal("{abc}{PC x}{P" & vbCr & "C}{ab{cde}", TextParser.Parse("{abc}{PC x}{P" & vbCr & "C}{ab{cde}"))
        ' A command still open when the chunk ends is dropped.
        Assert.Equal("ab", TextParser.Parse("ab{PC"))
        ' Any other code sets the braces: 0, 17 and 26 double them.
        TextParser.Parse("{PC" & Chr(26) & "}")
        Assert.Equal(("{{", "}}"), (StartCmd, EndCmd))
        TextParser.Parse("{PC" & Chr(1) & "}")
        Assert.Equal(("{", "}"), (StartCmd, EndCmd))
        StartCmd = braces.StartCmd
        EndCmd = braces.EndCmd
    End Sub

    <Fact>
    Public Sub BackspacesRemoveTheCharacterBeforeThemOrSelectTheTerminalsLast()
        Dim term As New RichTextBox With {.Text = "xyz"}
        Assert.Equal("a", TextParser.RemoveBackspaces("ab" & Chr(8) & "cd" & Chr(8) & Chr(8), 3, term))
        Assert.Equal("q", TextParser.RemoveBackspaces(Chr(8) & "q", 3, term))
        Assert.Equal((2, 1), (term.SelectionStart, term.SelectionLength))
    End Sub

    <Fact>
    Public Sub DisplayedTextKeepsOnlyWhatTheChosenCodePageHolds()
        BootVersion = False
        ValidLanguage = 3
        FileHandler.CurrentEncoding = MBComm.CodePage.CentralEuropean
        Assert.Equal("Ťuk é? ?", TextParser.ClearTextForDisplay("Ťuk é? ж"))
        FileHandler.CurrentEncoding = MBComm.CodePage.CyrillicScript
        Assert.Equal("?uk ж", TextParser.ClearTextForDisplay("Ťuk ж"))
        ' Languages 20 and 26 take the text as it is.
        ValidLanguage = 20
        Assert.Equal("Ťuk ж", TextParser.ClearTextForDisplay("Ťuk ж"))
    End Sub

    <Fact>
    Public Sub EveryOfferedEncodingIsTheWindowsCodePageOfItsNumber()
        For Each page In MBComm.CodePages
            Assert.Equal(CInt(page.Value), Text.Encoding.GetEncoding(CInt(page.Value)).WindowsCodePage)
            Assert.DoesNotContain("()", page.Name)
        Next
    End Sub

    <Fact>
    Public Sub TheCharacterMapFollowsTheDeviceLanguage()
        ValidLanguage = 3
        ' Euro and divide first; bytes from 161 go to the device's table, lower ones stay.
        Assert.Equal({223, 246, &H82, &HA1, &H98, &H8D, 65}, {128, 247, &HE9, 161, 255, &H8D, 65}.Select(Function(b) CInt(FileHandler.ScanCharacterMap(CByte(b)))))
        ValidLanguage = 14 ' Greek: its own map from 193 to 254, the divide included
        Assert.Equal({&HAE, &H80, &HE9, 192, 255}, {247, 193, 254, 192, 255}.Select(Function(b) CInt(FileHandler.ScanCharacterMap(CByte(b)))))
        ValidLanguage = 13
        Assert.Equal({224, 225, 226, 227}, {245, 246, 252, 255}.Select(Function(b) CInt(FileHandler.ScanCharacterMap(CByte(b)))))
        ValidLanguage = 25 ' from 224 down by 32
        Assert.Equal({192, 223, 200}, {224, 255, 200}.Select(Function(b) CInt(FileHandler.ScanCharacterMap(CByte(b)))))
        ValidLanguage = 5
        Assert.Equal({197, 198}, {161, 191}.Select(Function(b) CInt(FileHandler.ScanCharacterMap(CByte(b)))))
        ValidLanguage = 4
        Assert.Equal(159, CInt(FileHandler.ScanCharacterMap(CByte(140))))
        ValidLanguage = 12
        Assert.Equal(251, CInt(FileHandler.ScanCharacterMap(CByte(164))))
        ValidLanguage = 20 ' keeps its code page as it is
        Assert.Equal(&HE9, CInt(FileHandler.ScanCharacterMap(CByte(&HE9))))
    End Sub
End Class
