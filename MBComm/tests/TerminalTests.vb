Imports System.Reflection

''' <summary>
''' The terminal while connected to the device stand-in: typing, chat mode, clear, save, exit and
''' the keys. Keys are raised as the terminal box's and the main window's own key events, in the
''' order they come (KeyPreview: the window's KeyUp before the box's).
''' </summary>
Public Class TerminalTests
    Private Shared Sub Raise(c As Control, name As String, e As EventArgs)
        c.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    Private Shared Sub Key(form As FrmTerminal, k As Keys, Optional ch As Char = Nothing)
        Raise(form.TxtTerm, "OnKeyDown", New KeyEventArgs(k))
        If ch <> Nothing Then Raise(form.TxtTerm, "OnKeyPress", New KeyPressEventArgs(ch))
        Raise(form, "OnKeyUp", New KeyEventArgs(k))
        Raise(form.TxtTerm, "OnKeyUp", New KeyEventArgs(k))
    End Sub

    Friend Shared Sub Type(form As FrmTerminal, text As String)
        For Each ch In text
            Key(form, CType(Asc(Char.ToUpper(ch)), Keys), ch)
        Next
    End Sub

    ''' <summary>
    ''' Alt held with keypad digits, then Alt let go. The keypad gives NumPad keys with Num Lock on
    ''' and the navigation keys with it off; each digit is given both ways, and the one that matches
    ''' the X keyboard's Num Lock, as GetKeyState reads it, counts.
    ''' </summary>
    Private Shared Sub AltCode(form As FrmTerminal, digits As String)
        Dim navigation = {Keys.Insert, Keys.End, Keys.Down, Keys.PageDown, Keys.Left, Keys.Clear, Keys.Right, Keys.Home, Keys.Up, Keys.PageUp}
        For Each d In digits
            Raise(form, "OnKeyUp", New KeyEventArgs((Keys.NumPad0 + Val(d)) Or Keys.Alt))
            Raise(form, "OnKeyUp", New KeyEventArgs(navigation(CInt(Val(d))) Or Keys.Alt))
        Next
        Raise(form, "OnKeyUp", New KeyEventArgs(Keys.Menu))
        ' Windows then types the character, which the box takes without sending it again.
        Raise(form.TxtTerm, "OnKeyPress", New KeyPressEventArgs(Chr(CInt(digits) Mod 256)))
    End Sub

    ''' <summary>Waits for the stand-in to have taken the typed text, logged as bytes (b'...').</summary>
    Private Shared Sub AssertTyped(expected As String, device As StandInDevice)
        Dim typed = Function() String.Concat(device.Logged("TEXT").Select(Function(t) t.Substring(2, t.Length - 3)))
        WaitFor(Function() typed() = expected)
        Assert.Equal(expected, typed())
    End Sub

    ''' <summary>File > Chat Mode, choosing the encoding in the dialog that comes first.</summary>
    Friend Shared Function ChatMode(form As FrmTerminal, Optional encoding As String = "Western European") As List(Of String)
        Return Answering(Sub() form.MnuChatMode.PerformClick(),
            Sub(f)
                Dim combo = FindAll(f).OfType(Of ComboBox).First()
                combo.SelectedIndex = combo.FindString(encoding)
                Click(f, "Next")
            End Sub)
    End Function

    ''' <summary>Answers a message box with the button, the save dialog with the path (Cancel without one).</summary>
    Private Shared Function Answer(button As String, Optional path As String = Nothing) As Action(Of Form)
        Return Sub(f)
                   If f.Text <> "Save Display Text to File" Then
                       Click(f, button)
                   ElseIf path Is Nothing Then
                       Click(f, "Cancel")
                   Else
                       FindAll(f).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("*")).Text = path
                       Click(f, "Save")
                   End If
               End Sub
    End Function

    ''' <summary>Connects to a device whose chat mode echoes (firmware below 80) and types in chat mode.</summary>
    Private Shared Sub ChatWithEcho(form As FrmTerminal, device As StandInDevice, text As String)
        Connect(form, device)
        ChatMode(form)
        Type(form, text)
        Assert.True(WaitFor(Function() form.TxtTerm.Text.EndsWith(text)))
    End Sub

    <Fact>
    Public Sub TypedCharactersGoToTheDeviceAndItsEchoShows()
        Using device As New StandInDevice("--version V700205"), form = OpenTerminal()
            ChatWithEcho(form, device, "hi")
            Assert.Equal("hi", form.TxtTerm.Text)
            AssertTyped("hi", device)
            ' Started in a folder it cannot write to, the program shows the echo without its input log.
            Dim folder = Environment.CurrentDirectory
            Environment.CurrentDirectory = "/proc"
            Try
                Type(form, "!")
                Assert.True(WaitFor(Function() form.TxtTerm.Text = "hi!"))
            Finally
                Environment.CurrentDirectory = folder
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ChatModeGoesOnFromTheMenuAndOffFromTheStatusPanel()
        ' Firmware 80 and above with the option: the device's board mode.
        Using device As New StandInDevice(), form = OpenTerminal()
            Connect(form, device)
            ' Cancelling the encoding dialog leaves chat mode off.
            Answering(Sub() form.MnuChatMode.PerformClick(), Sub(f) Click(f, "Cancel"))
            Assert.False(form.MnuChatMode.Checked)

            Assert.StartsWith("Embossing Settings|", ChatMode(form).Single())
            Assert.Equal("Chat mode on", form.SbrStatus.Panels(0).Text)
            Assert.False(form.TxtTerm.ReadOnly)

            Raise(form.SbrStatus, "OnPanelClick", New StatusBarPanelClickEventArgs(form.SbrStatus.Panels(0), MouseButtons.Left, 1, 0, 0))
            Assert.Equal("Chat mode off", form.SbrStatus.Panels(0).Text)
            Assert.True(form.TxtTerm.ReadOnly)
            Dim afterChatOn = Function() device.Logged("CMD").SkipWhile(Function(c) c <> "nw on").Skip(1)
            WaitFor(Function() afterChatOn().SequenceEqual({"s1 off", "ww off", "board", "board", "ww on"}))
            Assert.Equal({"s1 off", "ww off", "board", "board", "ww on"}, afterChatOn())
        End Using
    End Sub

    <Fact>
    Public Sub ClearScreenAsksToSaveTheDisplayFirst()
        Using device As New StandInDevice("--version V700205"), form = OpenTerminal()
            ChatWithEcho(form, device, "abc")
            ' Yes, then the save dialog cancelled: the text stays.
            Dim dialogs = Answering(Sub() form.MnuClearScreen.PerformClick(), Answer("Yes"))
            Assert.Contains("Do you want to save the display to a file?", dialogs(0))
            Assert.StartsWith("Save Display Text to File|", dialogs(1))
            Assert.Equal("abc", form.TxtTerm.Text)

            Answering(Sub() form.MnuClearScreen.PerformClick(), Answer("No"))
            Assert.Equal("", form.TxtTerm.Text)
            Assert.False(form.MnuClearScreen.Enabled)
            Assert.False(form.MnuSaveScreen.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SaveScreenWritesTheDisplayToTheChosenFile()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Using device As New StandInDevice("--version V700205"), form = OpenTerminal()
            ChatWithEcho(form, device, "abc")
            Answering(Sub() form.MnuSaveScreen.PerformClick(), Answer("", Path.Combine(folder, "screen.txt")))
            Assert.Equal("abc", File.ReadAllText(Path.Combine(folder, "screen.txt")))
            Assert.Equal(folder, MBUtils.Options.Paths.SaveTextPath)
            ' Saved: clearing asks nothing.
            Assert.Empty(Answering(Sub() form.MnuClearScreen.PerformClick(), Answer("Cancel")))
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveLeavesChatModeAndDisconnects()
        Using device As New StandInDevice("--version V700205"), form = OpenTerminal()
            ChatWithEcho(form, device, "abc")
            Dim dialogs = Answering(Sub() form.MnuFileExit.PerformClick(), Answer("Cancel"))
            Assert.Contains("Do you want to save the display before exiting?", dialogs.Single())
            Assert.True(form.Visible)
            Assert.True(form.AxMSCom.IsOpen)

            Answering(Sub() form.MnuFileExit.PerformClick(), Answer("No"))
            Assert.True(form.IsDisposed)
            Assert.False(MBOpen)
            Dim lastFour = Function() device.Logged("CMD").AsEnumerable().Reverse().Take(4).Reverse()
            WaitFor(Function() lastFour().SequenceEqual({"chat", "ww on", "nw off", "pc s1 off"}))
            Assert.Equal({"chat", "ww on", "nw off", "pc s1 off"}, lastFour())
        End Using
    End Sub

    <Fact>
    Public Sub KeysTypeDeviceCommandsChatCodesAndAltCodes()
        Using device As New StandInDevice(), form = OpenTerminal()
            Connect(form, device)
            ChatMode(form)
            ' Esc and End type the command braces: the device answers the command typed between.
            Key(form, Keys.Escape, ChrW(27))
            Type(form, "ver")
            Key(form, Keys.End)
            Assert.True(WaitFor(Function() form.TxtTerm.Text.Contains("V9102051")))
            Assert.Contains("ver", device.Logged("CMD"))
            ' F1 in the device's chat mode, then Alt 165 (¥) and Alt 300, which passes 255 and
            ' comes round to 44 (,).
            Key(form, Keys.F1)
            AltCode(form, "165")
            AltCode(form, "300")
            AssertTyped("\xf1\xa5,", device)
        End Using
    End Sub

    <Fact>
    Public Sub TypedCharactersGoFromTheKeyboardCodePageToTheChosenEncoding()
        Using device As New StandInDevice(), form = OpenTerminal()
            Connect(form, device)
            ChatMode(form, "Baltic")
            ' The keyboard's code page here is 1252: š is 9A there and F0 in Baltic (1257); € (80)
            ' is first mapped to DF, ß in both.
            Type(form, "š€")
            AssertTyped("\xf0\xdf", device)
            FileHandler.CurrentEncoding = CodePage.WesternEuropean
        End Using
    End Sub

    <Fact>
    Public Sub PastCharacter32768TheTerminalDropsItsFirst2048()
        Using device As New StandInDevice("--version V700205"), form = OpenTerminal()
            Connect(form, device)
            ChatMode(form)
            form.TxtTerm.Text = New String("a"c, 2048) & New String("b"c, 30720)
            Type(form, "x")
            Assert.True(WaitFor(Function() form.TxtTerm.Text.EndsWith("x")))
            Assert.Equal(32769, form.TxtTerm.TextLength)
            Type(form, "y")
            Assert.True(WaitFor(Function() form.TxtTerm.Text.EndsWith("y")))
            Assert.Equal(New String("b"c, 30720) & "xy", form.TxtTerm.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitStaysWhenTheSaveIsCancelledOrCannotBeWritten()
        Using form = OpenTerminal()
            form.TxtTerm.Text = "abc"
            Answering(Sub() form.MnuFileExit.PerformClick(), Answer("Yes"))
            Assert.False(form.IsDisposed)
            ' The save that cannot be written shows its error, answered with OK.
            Dim dialogs = Answering(Sub() form.MnuFileExit.PerformClick(),
                Sub(f)
                    If FindAll(f).OfType(Of Button).Any(Function(b) b.Text = "OK") Then Click(f, "OK") Else Answer("Yes", "/proc/screen.txt")(f)
                End Sub)
            Assert.Equal(3, dialogs.Count)
            Assert.False(form.IsDisposed)
            ' The folder is kept before the write fails.
            Assert.Equal("/proc", MBUtils.Options.Paths.SaveTextPath)
        End Using
    End Sub
End Class
