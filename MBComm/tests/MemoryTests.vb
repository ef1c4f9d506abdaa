''' <summary>
''' Device memory (MBDirView), displaying, receiving and embossing device files, against the
''' device stand-in preloaded with files made here; then the directory and free-space decoding
''' and the file name rules they rest on.
''' </summary>
Public Class MemoryTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor resets the module state the
    ''' tests below read. The port is marked closed, no directory is pending, the newer firmware is
    ''' assumed, and DevInfo(9) goes back to 0, so sizes decode with letters until a test sets it to
    ''' 3. The DirCmd and FreeCmd tests depend on MBOpen being False here.
    ''' </summary>
    Public Sub New()
        MBOpen = False
        DoDir = False
        MBNewVersion = True
        DevInfo(9) = 0
        ConnectionType = MBConnectionType.No
    End Sub

    ''' <summary>Device > Disconnect, not saving the screen, so the next test starts as the program does.</summary>
    Private Shared Sub Disconnect(form As FrmTerminal)
        ' Any modal form that opens during the disconnect, such as the save question, is answered
        ' No.
        Answering(Sub() form.MnuMBDisconnect.PerformClick(), Sub(f) Click(f, "No"))
    End Sub

    ''' <summary>A folder holding the given files (name, text, name, text, ...) for --files.</summary>
    Private Shared Function Files(ParamArray nameText As String()) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        ' Names and texts alternate, so an odd-length argument list fails at nameText(i + 1) with
        ' an index error.
        For i = 0 To nameText.Length - 1 Step 2
            File.WriteAllText(Path.Combine(folder, nameText(i)), nameText(i + 1))
        Next
        Return $"--files ""{folder}"""
    End Function

    ''' <summary>
    ''' Takes the form's first ListBox and collapses each row's runs of spaces to one, so a row of
    ''' "LETTER.TXT", twelve spaces and "11" compares as "LETTER.TXT 11".
    ''' </summary>
    Friend Shared Function Listed(f As Form) As String()
        Return FindAll(f).OfType(Of ListBox).First().Items.Cast(Of String).Select(Function(s) String.Join(" ", s.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
    End Function

    ''' <summary>
    ''' MBDirView reads the directory from the device while it loads, pumping messages, so an answer
    ''' that comes during the load waits for its end (a Load handler added after the form's own).
    ''' </summary>
    Friend Shared Function AfterLoad(answer As Action(Of Form)) As Action(Of Form)
        ' loaded is captured by the lambdas below and turns True when the view's Load event fires;
        ' the check further down compares each dialog with the instance taken here.
        Dim loaded = False
        Dim view = MBDirView.Instance
        AddHandler view.Load, Sub() loaded = True
        ' Declared before it is assigned, so the timer's lambda can call later again on the same
        ' form.
        Dim later As Action(Of Form) = Nothing
        later = Sub(f)
                    If f Is view AndAlso Not loaded Then
                        ' A one-shot timer retries the same form after 100 ms. It disposes itself
                        ' in its Tick before retrying, so each wait holds one timer at a time, and
                        ' the retries stop once Load has fired.
                        Dim t As New Timer With {.Interval = 100}
                        AddHandler t.Tick, Sub()
                                               t.Dispose()
                                               later(f)
                                           End Sub
                        t.Start()
                    Else
                        ' Any other form, and the view once it has loaded, goes straight to the
                        ' answer.
                        answer(f)
                    End If
                End Sub
        Return later
    End Function

    <Fact>
    Public Sub MemoryDialogListsDeletesUndeletesRenamesAndDeletesAll()
        ' The file texts fix the sizes: "Dear friend" is 11 characters and "one two" is 7. With
        ' --memory 1000 the expected free figures match these: 1000 − 11 − 7 = 982 with both
        ' files, and 1000 − 11 = 989 once LIST is gone.
        Using device As New StandInDevice(Files("LETTER.TXT", "Dear friend", "LIST", "one two"), "--memory 1000", "--lang1 3"), form = OpenTerminal()
            ' The first language is French: sizes and free memory come in the French digit table.
            Connect(form, device)
            Dim seen As New List(Of String)
            Answering(Sub() form.MnuMBMemory.PerformClick(), AfterLoad(
                Sub(f)
                    If TypeOf f Is MBDirView Then
                        Dim view = CType(f, MBDirView)
                        seen.Add(String.Join(",", Listed(f)) & "|" & view.DeviceMemoryField.Text)
                        ' Row 1 is LIST, the second row of the listing, so LIST is the file that
                        ' goes.
                        FindAll(f).OfType(Of ListBox).First().SelectedIndex = 1
                        ' The selected row is deleted, whatever name was typed.
                        view.FilenameField.Text = "LETTER.TXT"
                        Click(f, "Delete")
                        seen.Add(String.Join(",", Listed(f)) & "|" & view.DeviceMemoryField.Text)
                        ' Undelete brings LIST back with its size of 7, and the free figure
                        ' returns to 982.
                        Click(f, "Undelete")
                        seen.Add(String.Join(",", Listed(f)) & "|" & view.DeviceMemoryField.Text)
                        ' Typed in mixed case, the name shows as ITEMS in the next listing.
                        view.FilenameField.Text = "Items"
                        Click(f, "Rename")
                    End If
                End Sub))
            Assert.Equal({"LETTER.TXT 11,LIST 7|982", "LETTER.TXT 11|989", "LETTER.TXT 11,LIST 7|982"}, seen)

            ' Delete All asks first; Yes wipes the memory and closes the dialog.
            Dim dialogs = Answering(Sub() form.MnuMBMemory.PerformClick(), AfterLoad(
                Sub(f)
                    ' The second opening reads the directory again, which is where the rename
                    ' first shows.
                    If TypeOf f Is MBDirView Then
                        seen.Add(String.Join(",", Listed(f)))
                        Click(f, "Delete All")
                    Else
                        ' Every dialog other than the view, here the Delete All confirmation, gets
                        ' Yes.
                        Click(f, "Yes")
                    End If
                End Sub))
            ' The selected entry, LETTER.TXT (the first, after the undelete), took the typed name.
            Assert.Equal("ITEMS 11,LIST 7", seen.Last())
            Assert.Contains(dialogs, Function(d) d.Contains("Do you want to delete all files on the device?"))
            WaitFor(Function() device.Logged("DELETE").Contains("all: ITEMS LIST"))
            Assert.Contains("all: ITEMS LIST", device.Logged("DELETE"))
            Disconnect(form)
        End Using
    End Sub

    <Fact>
    Public Sub DisplayFileShowsTheDeviceFileInTheTerminal()
        ' The text ends in CRLF, and the terminal must show it unchanged, the line ends included.
        Using device As New StandInDevice(Files("NOTE", "Milk" & vbCrLf & "Bread" & vbCrLf)), form = OpenTerminal()
            Connect(form, device)
            ' Display is clicked only after the view has loaded the directory.
            Answering(Sub() form.MnuDisplayFile.PerformClick(), AfterLoad(Sub(f) Click(f, "Display")))
            ' Waiting for DisplayFile to be 0 and ReplyEndTimer to stop keeps the text assertion
            ' from running while the reply is still coming in.
            WaitFor(Function() DisplayFile = 0 AndAlso Not form.ReplyEndTimer.Enabled)
            Assert.Equal("Milk" & vbCrLf & "Bread" & vbCrLf, form.TxtTerm.Text)
            ' Embossing is off while the file comes, and on again after it.
            Dim emAndPr = Function() device.Logged("CMD").Where(Function(c) c.StartsWith("em") OrElse c.StartsWith("pr"))
            WaitFor(Function() emAndPr().SequenceEqual({"em off", "pr NOTE", "em on"}))
            Assert.Equal({"em off", "pr NOTE", "em on"}, emAndPr())
            Assert.True(form.MnuEmbossFile.Enabled)
            Disconnect(form)
        End Using
    End Sub

    <Fact>
    Public Sub ReceiveFileSavesTheDeviceTextFile()
        Dim target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".brl")
        Using device As New StandInDevice(Files("POEM.BRL", "ROSE" & vbCrLf & "SICK")), form = OpenTerminal()
            Connect(form, device)
            Dim dialogs = Answering(Sub() form.MnuReceiveFile.PerformClick(), AfterLoad(
                Sub(f)
                    ' Every dialog other than the device directory is treated as the save dialog
                    ' and given the target path.
                    If TypeOf f Is MBDirView Then Click(f, "OK") Else ChooseFile(f, target, "Save")
                End Sub))
            Assert.Equal("ROSE" & vbCrLf & "SICK", File.ReadAllText(target))
            ' The name offered keeps the device file's braille extension and filter.
            Assert.Contains(dialogs, Function(d) d.Contains("poem.brl") AndAlso d.Contains("Braille File(*.BRL)"))
            Disconnect(form)
        End Using
        File.Delete(target)
    End Sub

    <Fact>
    Public Sub AnEmptyDeviceFileIsReceived()
        Dim target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        Using device As New StandInDevice(Files("EMPTY", "")), form = OpenTerminal()
            Connect(form, device)
            ' The progress window shows while the file comes.
            Dim shown = False
            ' Polled every 50 ms on the UI thread while Answering runs, because the progress
            ' window may close before any assertion could look at it; shown stays True once it is
            ' set.
            Dim poll As New Timer With {.Interval = 50}
            AddHandler poll.Tick, Sub() shown = shown OrElse Application.OpenForms.OfType(Of ProgressWindow).Any(Function(p) p.Visible)
            poll.Start()
            Answering(Sub() form.MnuReceiveFile.PerformClick(), AfterLoad(
                Sub(f)
                    If TypeOf f Is MBDirView Then Click(f, "OK") Else ChooseFile(f, target, "Save")
                End Sub))
            poll.Dispose()
            Assert.True(shown)
            WaitFor(Function() device.Logged("CMD").Contains("pr EMPTY"))
            Assert.Contains("pr EMPTY", device.Logged("CMD"))
            Disconnect(form)
        End Using
        File.Delete(target)
    End Sub

    <Fact>
    Public Sub ReceiveInBootModeSavesTheBinaryByteForByte()
        Dim target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".bin")
        ' No directory view comes up in this mode, so every dialog is answered as the save dialog.
        Using device As New StandInDevice("--family old --mode test-software --serial 8765ABCD"), form = OpenTerminal()
            Connect(form, device)
            Answering(Sub() form.MnuReceiveFile.PerformClick(), Sub(f) ChooseFile(f, target, "Save"))
            Dim saved = File.ReadAllBytes(target)
            ' The stand-in's memory image: version, serial and hardware letter, then FF up to 256.
            Assert.Equal(256, saved.Length)
            Assert.Equal("V910205 8765ABCD F", Text.Encoding.ASCII.GetString(saved, 0, 18))
            Assert.True(saved.Skip(18).All(Function(b) b = 255))
            Disconnect(form)
        End Using
        File.Delete(target)
    End Sub

    <Fact>
    Public Sub EmbossFileSendsThePcFileAndEmbossesItOnYes()
        ' The PC file holds Hi plus CR and LF, 4 bytes, which the STORE log entry must report.
        Dim source = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        File.WriteAllText(source, "Hi" & vbCrLf)
        Using device As New StandInDevice(), form = OpenTerminal()
            Connect(form, device)
            ' Answers by dialog kind: the translation and encoding steps go on with Next, a form
            ' with any ComboBox is taken as the file dialog, and anything else, the emboss
            ' question among them, gets Yes.
            Dim dialogs = Answering(Sub() form.MnuEmbossFile.PerformClick(),
                Sub(f)
                    If TypeOf f Is ForwardTranslationOptions OrElse TypeOf f Is SelectEncoding Then
                        Click(f, "Next")
                    ElseIf FindAll(f).OfType(Of ComboBox).Any() Then
                        ChooseFile(f, source, "Open")
                    Else
                        Click(f, "Yes")
                    End If
                End Sub)
            ' The EMBOSS entry may be logged after Answering returns, so it is awaited before the
            ' assertions.
            WaitFor(Function() device.Logged("EMBOSS").Any())
            Assert.Contains(dialogs, Function(d) d.Contains("Do you want to emboss it now?"))
            ' The stored name and the embossed one must match, EBDNO in both logs, with the same
            ' bytes.
            Assert.Contains("EBDNO" & vbTab & "4 bytes" & vbTab & "b'Hi\r\n'", device.Logged("STORE"))
            Assert.Equal({"EBDNO" & vbTab & "b'Hi\r\n'"}, device.Logged("EMBOSS"))
            Disconnect(form)
        End Using
        File.Delete(source)
    End Sub

    ' With the port closed (MBOpen False) SendCommand sends nothing, so DirCmd and FreeCmd read
    ' TmpStr as it is set here.
    <Fact>
    Public Sub DirCmdLinesUpNamesAndDecodesSizesWithLettersOrTheFrenchTable()
        TmpStr = "Letter.txt  #ABCDEFGHIJ" & vbCrLf & "   " & vbCrLf & "A.BRL  #J" & vbCrLf & vbCrLf
        DirCmd()
        Assert.Equal(2S, DirLen)
        Assert.Equal("LETTER.TXT" & Space(12) & "1234567890", DirTxt(0))
        Assert.Equal("A.BRL" & Space(17) & "0", DirTxt(1))

        ' With DevInfo(9) set to 3 the size after # is read through the other table; NOTE is
        ' padded to 22 columns as in the letter case.
        DevInfo(9) = 3
        TmpStr = "NOTE  ,*<%?:$]\[#" & vbCrLf
        DirCmd()
        Assert.Equal(1S, DirLen)
        Assert.Equal("NOTE" & Space(18) & "1234567890", DirTxt(0))
    End Sub

    <Fact>
    Public Sub FreeCmdReadsTheFigureAfterTheSecondSpaceWithLettersOrTheFrenchTable()
        ' The figure is taken after the second space, so "#ABCDEFGHIJ" reads 1234567890, as it
        ' does in the directory.
        TmpStr = "FREE MEMORY #ABCDEFGHIJ" & vbCrLf
        FreeCmd()
        Assert.Equal("1234567890", DirFree)

        ' French: the number sign and thousands commas drop out.
        DevInfo(9) = 3
        TmpStr = "FREE MEMORY ,*<%,?:$]\[#" & vbCrLf
        FreeCmd()
        Assert.Equal("1234567890", DirFree)
    End Sub

    <Fact>
    Public Sub SendAndDisplayNamesAreCheckedAgainstTheDirectory()
        ' The main window is opened because the view is shown here without a connection; DirCmd
        ' fills the directory from TmpStr alone, giving LETTER.TXT with size 33 from #CC.
        Using form = OpenTerminal()
            TmpStr = "LETTER.TXT  #CC" & vbCrLf
            DirCmd()
            ' A file to send whose name is longer than any directory entry.
            SendFile = True
            SendFileName = "MEETING_NOTES_DECEMBER_2026.TXT"
            Answering(Sub() MBDirView.Instance.ShowDialog(), Sub(f) Click(f, "Exit"))
            ' Display takes only a file that is on the device.
            Dim dialogs = Answering(Sub() MBDirView.Instance.ShowDialog(),
                Sub(f)
                    ' Display with a name that is not in the directory brings an alert, answered
                    ' OK, and then Exit closes the view.
                    If TypeOf f Is MBDirView Then
                        CType(f, MBDirView).FilenameField.Text = "NOTES"
                        Click(f, "Display")
                        Click(f, "Exit")
                    Else
                        Click(f, "OK")
                    End If
                End Sub)
            ' dialogs(0) is the view itself; dialogs(1) is the alert, whose title matches the
            ' view's title for Display.
            Assert.StartsWith("Select Device File to Display|Invalid entry.", dialogs(1))
            Assert.False(VZ80)
        End Using
    End Sub

    <Fact>
    Public Sub RenameRefusesEachInvalidNameWithItsAlert()
        Using form = OpenTerminal()
            TmpStr = "LETTER.TXT  #CC" & vbCrLf & "LIST  #AG" & vbCrLf
            DirCmd()
            MBManagement = True
            Dim dialogs = Answering(Sub() MBDirView.Instance.ShowDialog(),
                Sub(f)
                    If TypeOf f Is MBDirView Then
                        ' Each name breaks one rule: a space, a leading digit, 23 characters, a
                        ' colon, an existing name in other case, and 16 characters.
                        For Each name In {"MY LIST", "1LIST", "ABCDEFGHIJKLMNOPQRSTUVW", "A:B", "list", "ABCDEFGHIJKLMNOP"}
                            ' The old firmware allows 15 characters, the new one 22.
                            MBNewVersion = name.Length <> 16
                            CType(f, MBDirView).FilenameField.Text = name
                            Click(f, "Rename")
                        Next
                        Click(f, "Exit")
                    Else
                        Click(f, "OK")
                    End If
                End Sub)
            MBManagement = False
            Dim expected = {"Invalid File Name|The file name cannot contain spaces.",
                            "Invalid File Name|The file name must start with a letter.",
                            "Invalid File Name|The file name cannot be longer than 22 characters.",
                            "Invalid File Name|A file name cannot contain any of these characters:" & vbCrLf & "     / \ : * ? "" < > |",
                            "Rename File|The file name LIST already exists.",
                            "Invalid File Name|The file name cannot be longer than 15 characters."}
            ' One more than the alerts, since dialogs(0) is the view; alert i is dialogs(i + 1),
            ' and its message must be followed by the separator that comes before the controls'
            ' texts.
            Assert.Equal(expected.Length + 1, dialogs.Count)
            For i = 0 To expected.Length - 1
                Assert.StartsWith(expected(i) & "|", dialogs(i + 1))
            Next
        End Using
    End Sub
End Class
