' Handles the terminal form's keyboard input, toolbar dispatch, timers, status-bar layout and its
' link to the network adapter process. Key events from TxtTerm go to SendChar. SendChar encodes
' the character, writes one byte to the serial port or to the emulator window, and then waits,
' with WaitTimer as the timeout. ReplyEndTimer ends a directory listing or a file display and puts
' the menus and toolbar back in their idle state. The network adapter runs as a separate process
' that is found by its window title and talks to the form through posted messages, which WndProc
' receives. Shared fields such as WaitCmd, AlreadySend, Echo, StartSending, DisplayFile and
' mbEmulatorWindow carry state between these handlers.
#Region " imports "

Imports System.Threading
Imports System.Text
Imports System.IO
Imports System.IO.Ports
Imports System.Windows
Imports System.ComponentModel.TypeDescriptor
Imports System.ComponentModel
Imports System.Drawing
Imports System.Diagnostics
Imports System.Runtime.InteropServices

#End Region

Partial Friend Class FrmTerminal
	Inherits Form

	Public Delegate Sub ShowDataDelegate(ByVal data As String)

	'stuff to convert between character sets


#Region "Menu And Tool Bar"

    ''' <summary>
    ''' Each button Name is mapped to the handler of its matching menu item, and that menu item is
    ''' passed as sender, so a toolbar click acts the same as choosing the menu entry. Names not
    ''' listed do nothing.
    ''' </summary>
    Private Sub MainToolbarButtonClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MainToolbar.ButtonClick
        ' An exception raised inside a dispatched handler is not reported here, so a failing
        ' action ends quietly and the toolbar stays usable.
        On Error Resume Next

        With eventArgs
            Select Case .Button.Name
                Case "OpenLogFile"
                    ReceiveFileClicked(MnuReceiveFile, New System.EventArgs())
                Case "buttonDisplayFile"
                    DisplayFileClicked(MnuDisplayFile, New System.EventArgs())
                Case "SaveFile"
                    SaveScreenClicked(MnuSaveScreen, New System.EventArgs())
                Case "TransmitTextFile"
                    TransmitTextFileClicked(MnuSendText, New System.EventArgs())
                Case "EmbossFile"
                    EmbossFileClicked(MnuEmbossFile, New System.EventArgs())
                Case "Directory"
                    MBMemoryClicked(MnuMBMemory, New System.EventArgs())
                Case "UpgradeMBSoftware"
                    UpgradeMBClicked(MnuUpgradeMB, New System.EventArgs())
            End Select
        End With
    End Sub
#End Region
    ''' <summary>
    ''' Works as a one-shot block. KeyPress enables it after a Korean chat key is sent, and while it
    ''' is enabled neither KeyPress nor the Korean branch of KeyUp sends anything.
    ''' </summary>
    Private Sub KoreanKeyTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles KoreanKeyTimer.Tick
        KoreanKeyTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Fires once when a wait times out. It ends the wait by clearing WaitCmd and disabling itself,
    ''' and it resets the interval to 1000 ms so a shorter interval set for one wait does not carry
    ''' over to the next.
    ''' </summary>
    Private Sub WaitTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WaitTimer.Tick
        WaitTimer.Enabled = False
        WaitTimer.Interval = 1000
        WaitCmd = False
    End Sub

    ''' <summary>
    ''' Fires once after replies stop arriving and disables itself on every path. It ends a
    ''' directory listing or a file display; in any other state it only stops itself.
    ''' </summary>
    Private Sub ReplyEndTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ReplyEndTimer.Tick
        If DoDir = True Then
            'dir command finished
            DoDir = False
            WaitCmd = False
        ElseIf DisplayFile > 1 Or MimicDisplay Then
            'file was displayed

            If SwitchBackwardTranslation Then
                CommunicationHelper.DisableBackwardTranslation()
                SwitchBackwardTranslation = False
            End If

            'Done displaying
            If Not MimicDisplay Then
                ' DisplayFile is reduced by 2 to find out whether embossing has to be switched
                ' back on. For example, 3 becomes 1, which is above zero, so EMBOSSING_ON is sent
                ' and embOff is cleared; 2 becomes 0 and nothing is sent.
                DisplayFile = DisplayFile - CShort(2)
                If DisplayFile > 0 Then
                    SendCommand(Commands.EMBOSSING_ON, 0, False, True)
                    embOff = False
                End If

                'if user want to see commands coming to mb then send mode off
                If Echo Then
                    ' Echo means the terminal was put in mode on, so the display is followed by a
                    ' mode-off command addressed with MBPort.
                    SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
                End If


                ' Cleared in every case, so no count is left over for the next display.
                DisplayFile = 0

                ' embOff decides which Mimic menu item comes back: Disconnect while embossing is
                ' on, Connect while it is off.
                If embOff = False Then
                    MnuMimicDisconnect.Enabled = True
                Else
                    MnuMimicConnect.Enabled = True
                End If

                MainToolbar.Buttons("EmbossFile").Enabled = True
                MainToolbar.Buttons("Directory").Enabled = True
                MnuEmbossFile.Enabled = True
                MnuMBMemory.Enabled = True

                ' A non-zero adapter window handle means the session runs through the network
                ' adapter, so the internet disconnect item is enabled instead of the serial one.
                If mbEmulatorWindow <> IntPtr.Zero Then
                    MnuMBInternetDisconnect.Enabled = True
                Else
                    MnuMBDisconnect.Enabled = True
                End If
            Else
                ' The Mimic stays connected after its display, so it can be disconnected again.
                MnuMimicDisconnect.Enabled = True
            End If

            ' These items come back after both a real display and a Mimic display. The terminal
            ' returns to read-only.
            MainToolbar.Buttons("buttonDisplayFile").Enabled = True
            MainToolbar.Buttons("OpenLogFile").Enabled = True 'open log file button
            MainToolbar.Buttons("TransmitTextFile").Enabled = True 'transmit text file button
            TxtTerm.ReadOnly = True
            MnuDisplayFile.Enabled = True
            MnuReceiveFile.Enabled = True
            MnuSendText.Enabled = True
            MnuFileExit.Enabled = True
            MnuChatMode.Enabled = True
            MnuHelpAbout.Enabled = True

            ' Save and Clear are offered only when the screen holds text.
            If TxtTerm.Text.Length > 0 Then
                MainToolbar.Buttons("SaveFile").Enabled = True
                MnuClearScreen.Enabled = True
                MnuSaveScreen.Enabled = True
            End If

            StartSending = False
            MimicDisplay = False

            ' Moves the caret to the end so later output and typing continue after the displayed
            ' file.
            TxtTerm.SelectionStart = Len(TxtTerm.Text)
            Cursor.Current = Cursors.Default
        End If
        ReplyEndTimer.Enabled = False
    End Sub


    ''' <summary>
    ''' Returns False without sending when Echo is set or no port is valid. Otherwise it converts
    ''' the text from CurrentEncoding to FileHandler.CurrentEncoding and writes only the first byte
    ''' of the result, either to the serial port or to the emulator, depending on mbEmulatorMode.
    ''' </summary>
    Private Function SendChar(ByVal toSend As String) As Boolean

        If Echo Then Return False 'don't send char in the readTimer while we are in mode on

        If ValidPort = False Then
            Return False 'we can not send w/o MB to receive
        End If
        Dim bytesToSend As Byte()
        ' checkIgn is set by the F1/F2 path in KeyUp so that those codes skip ScanScreenString and
        ' reach the port unchanged.
        If (checkIgn = False And (Me.AltCode = 0 Or ValidLanguage = Constants.GreekLanguage)) Then
            toSend = ScanScreenString(toSend, CurrentEncoding)
        End If

        ' In Polish real chat, code 241 goes out as 240 unless polSpecial was set by F1.
        ' polSpecial is cleared after every send, so it affects only one character.
        If Asc(toSend) = 241 And ValidLanguage = Constants.PolishLanguage And realChat = True And polSpecial = False Then
            toSend = Chr(240)
        End If

        'the old code checked for the character > 255
        '    but since I don't know the encoding of the character here,
        '    I can't check for > 255, just send it all out as bytes
        '    And issue a warning if there is an out of bounds filename

        Dim enc As Integer = FileHandler.CurrentEncoding
        Dim bytestemp() As Byte = CurrentEncoding.GetBytes(toSend)
        bytesToSend = FileHandler.ConvertBytes(bytestemp, CurrentEncoding, enc)

        If mbEmulatorMode = 0 Then
            Trace.WriteLine(String.Format("AxMSCom.Write(...,...,{0:d}) - 1", 1))
            AxMSCom.Write(bytesToSend, 0, 1)
        Else
            WriteToEmulator(bytesToSend, 0, 1)
        End If

        polSpecial = False
        ' Gives the drain wait below a 500 ms limit; a WaitTimer tick disables the timer and ends
        ' the loop.
        RestartWaitTimer(500)

        Dim finished As Boolean
        ' Waits until the output buffer drains, and on port "s1" also until CTS is raised; WaitTimer
        ' ticking ends the wait, so True means drained in time and False means it gave up.
        Do
            ' DoEvents keeps the message loop running during the wait, which lets the WaitTimer
            ' tick fire. In emulator mode a single pass ends the loop.
            If mbEmulatorMode = 0 Then
                finished = True ' Force one pass through the data
                Application.DoEvents()
                If MBPort <> "s1" Then
                    Trace.WriteLine(String.Format("DsrHolding = {0:d} | BytesToWrite = {1:d} - 2", AxMSCom.DsrHolding, AxMSCom.BytesToWrite))
                    finished = finished And (AxMSCom.BytesToWrite = 0)
                Else
                    finished = finished And (AxMSCom.BytesToWrite = 0) And AxMSCom.CtsHolding
                End If
            Else
                finished = True 'Force one pass through the data
            End If
        Loop Until finished Or Not WaitTimer.Enabled

        Return WaitTimer.Enabled

    End Function

	''' <summary>
	''' Shows the time elapsed since StartTiming as hh:mm:ss. The hh specifier shows only the hours
	''' part, so a 25-hour session displays 01:00:00.
	''' </summary>
	Private Sub ConnectTimeTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ConnectTimeTimer.Tick
		Dim newTime As TimeSpan = System.DateTime.Now.Subtract(StartTime)
		ConnectTime.Text = newTime.ToString("hh\:mm\:ss") & " "
	End Sub

	''' <summary>
	''' Records the start of the connection, puts focus on the terminal and starts the one-second
	''' label updates. StopTiming stops them and blanks the label.
	''' </summary>
	Friend Sub StartTiming()
		StartTime = Date.Now
		TxtTerm.Focus()

		ConnectTimeTimer.Enabled = True 'start updating the label
	End Sub

	Private Sub StopTiming()
		ConnectTimeTimer.Enabled = False 'stop updating
		ConnectTime.Text = ""

	End Sub


    ''' <summary>
    ''' Keeps Clear and Save in step with whether the terminal holds text. The first character
    ''' enables them and an empty screen disables them again. While a send is running, or in the
    ''' Korean test version, only ScreenSaved is cleared.
    ''' </summary>
    Private Sub TxtTerm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtTerm.TextChanged


        If StartSending Or (ValidLanguage = Constants.KoreanLanguage And TestVer = 1) Then  'Kor
            ScreenSaved = False
            Exit Sub
        End If

        If MnuClearScreen.Enabled = False Then
            If TxtTerm.Text.Length > 0 Then
                MnuClearScreen.Enabled = True
                MnuSaveScreen.Enabled = True
                MainToolbar.Buttons("SaveFile").Enabled = True
                ScreenSaved = False
            End If
        Else
            If TxtTerm.Text = "" Then
                MnuClearScreen.Enabled = False
                MnuSaveScreen.Enabled = False
                MainToolbar.Buttons("SaveFile").Enabled = False
            End If
        End If

    End Sub


    Private Sub TxtTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTerm.KeyDown


        ' Arrow keys and KeyValue 1 are marked handled so the caret cannot be moved inside the
        ' terminal text.
        If e.KeyValue = 1 Or e.KeyValue = Keys.Left Or e.KeyValue = Keys.Right Or e.KeyValue = Keys.Up Or e.KeyValue = Keys.Down Then e.Handled = True
        If e.KeyValue = Keys.Back Then
            ' Backspace is blocked while connected or in Mimic mode, unless the check below allows
            ' it again.
            If Connected > 0 Or mimicOn = True Then e.Handled = True
        End If

        ' Backspace is let through when the text does not end in a space or a line break, with the
        ' caret first moved to the end. For example, "abc" loses its "c", while "abc " stays as it
        ' is.
        If e.KeyValue = Keys.Back And Not TxtTerm.Text.EndsWith(" ") And Not TxtTerm.Text.EndsWith(vbCrLf) And _
                        Not TxtTerm.Text.EndsWith(vbLf) Then
            TxtTerm.SelectionStart = TxtTerm.Text.Length
            e.Handled = False
        End If

        ' Enter is swallowed in real chat when Bluetooth is not supported.
        If e.KeyValue = Keys.Return And realChat And isBluetoothSupported = False Then 'Cr
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' toSend ends up as the first byte of the typed character in CurrentEncoding; the Asc value is
    ''' overwritten. A value of 0 at the end means the key is not shown in the terminal, unless
    ''' Bluetooth is supported.
    ''' </summary>
    Private Sub TxtTerm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtTerm.KeyPress
        Dim toSend As Short = Asc(e.KeyChar)
        Dim Dummy As Boolean
        Dim bytes As Byte() = CurrentEncoding.GetBytes(e.KeyChar)
        toSend = bytes(0)
        ' A boot version outside the test version sends nothing and shows nothing.
        If BootVersion And (TestVer = 0) Then
            toSend = 0
        ElseIf (Connected > 0) Or (mimicOn = True) Then
            ' Escape sends "{", and a second "{" when StartCmd is longer than one character. KeyUp
            ' answers End with the matching "}".
            If (toSend = 27) And (mimicOn = False) Then
                If offset = 18000 Then AlreadySend = True
                SendChar("{")
                If StartCmd.Length > 1 Then
                    SendChar("{")
                End If
            Else
                ' AlreadySend skips exactly one key press and is then cleared. The Korean branch
                ' and Escape with offset 18000 set it, so the key press that follows is not sent a
                ' second time.
                If Not AlreadySend And Not KoreanKeyTimer.Enabled Then

                    ' In Korean chat mode KoreanKeyTimer blocks further sends until its next tick disables
                    ' it.
                    If ValidLanguage = Constants.KoreanLanguage And MnuChatMode.Checked = True Then
                        KorCount = KorCount + 1
                        KoreanKeyTimer.Enabled = True
                        AlreadySend = True
                    End If

                    Dummy = SendChar(Chr(toSend))
                Else
                    AlreadySend = False
                End If
            End If
            ' Setting toSend to 0 hides the echo of a typed key in mode-on chat and whenever
            ' TestVer is 0; otherwise the caret is moved to the end.
            If Echo And MnuChatMode.Checked Then
                toSend = 0 'don't show character when in mode on
            Else
                If TestVer = 0 Then toSend = 0
                TxtTerm.SelectionStart = Len(TxtTerm.Text)
            End If
        End If

        If toSend = 0 And isBluetoothSupported = False Then e.Handled = True
    End Sub

    Private Sub TxtTerm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtTerm.KeyUp
        Dim KeyCode As Keys = e.KeyCode
        ' Shifting KeyData right by 16 bits leaves the modifier flags. For example, Ctrl+End gives
        ' a non-zero value and goes to the Else branch instead of sending "}".
        Dim modifierFlags As Short = CShort(e.KeyData \ &H10000)
        If (KeyCode = Keys.End Or e.KeyValue = Keys.F1 Or e.KeyValue = Keys.F2) And (modifierFlags = 0) Then
            If (Connected > 0) And (mimicOn = False) Then
                If KeyCode = Keys.End Then
                    SendChar("}")
                    If EndCmd.Length > 1 Then
                        SendChar("}")
                    End If
                ElseIf realChat Then
                    ' Held True only while the F1/F2 code is sent, so that SendChar sends it
                    ' without ScanScreenString.
                    checkIgn = True
                    ' For F1 and F2, language 26 wraps the code in StartCmd and EndCmd as a command,
                    ' 20 uses 134/135 and the rest 241/242.
                    If e.KeyValue = Keys.F1 Then 'H
                        If ValidLanguage = Constants.SriLankaLanguage Then
                            SendCommand(StartCmd & Chr(241) & EndCmd, 0, False, False)
                        ElseIf ValidLanguage = Constants.CzechLanguage Then
                            SendChar(Chr(134))
                        ElseIf ValidLanguage = Constants.PolishLanguage Then
                            ' Set so that SendChar does not turn this 241 into 240.
                            polSpecial = True
                            SendChar(Chr(241))
                        Else
                            SendChar(Chr(241))
                        End If
                    Else
                        If ValidLanguage = Constants.SriLankaLanguage Then
                            SendCommand(StartCmd & Chr(242) & EndCmd, 0, False, False)
                        ElseIf ValidLanguage = Constants.CzechLanguage Then
                            SendChar(Chr(135))
                        Else
                            SendChar(Chr(242))
                        End If
                    End If
                    checkIgn = False
                End If
            End If
        Else
            'Kor
            If (ValidLanguage = Constants.KoreanLanguage And TestVer = 1 And KoreanKeyTimer.Enabled = False) Then
                ' KeyPress has already sent this key, so that send is used up here instead of
                ' being repeated.
                If AlreadySend = False Then
                    If e.KeyValue = Keys.OemCloseBrackets Then
                        SendChar("}")
                        KorCount = KorCount + 1
                    ElseIf Not (e.KeyValue = Keys.ProcessKey Or e.KeyValue = Keys.HangulMode Or e.KeyValue = Keys.ShiftKey) Then
                        ' For an unshifted letter, KeyValue is the uppercase code and adding 32
                        ' gives lowercase: Keys.A (65) is sent as "a" (97). The period key's
                        ' KeyValue is not its character code, so it is mapped to "." explicitly.
                        ' Process, Hangul and Shift keys are ignored, and KorCount counts each
                        ' send.
                        If e.KeyValue >= Keys.A And e.KeyValue <= Keys.Z And e.Shift = False Then
                            SendChar(Chr(e.KeyValue + 32))
                        ElseIf e.KeyValue = Keys.OemPeriod Then
                            SendChar(".")
                        Else
                            SendChar(Chr(e.KeyValue))
                        End If
                        KorCount = KorCount + 1
                    End If
                Else
                    AlreadySend = False
                End If
            End If
        End If
    End Sub

    Private Sub SbrStatus_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles SbrStatus.PanelClick
        If StartSending = True Then Exit Sub
        ' The chat-mode panel is recognised by its MinWidth of 13. A click there runs the
        ' chat-mode menu handler, but only when connected or in Mimic mode and not while a send is
        ' running.
        If e.StatusBarPanel.MinWidth = 13 Then
            If Connected <> 0 Or mimicOn Then
                MnuChatMode_Click(MnuChatMode, New System.EventArgs())
            End If
        End If
    End Sub
    Private Sub MnuPortSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPortSettings.Click
        Dim portSettings As New FrmPortProperty()
        ' The dialog reads and changes the rate in the parameters it is given; the rate chosen is
        ' kept as the connect dialog keeps it.
        Dim pp As New PortParameters With {.PortName = AxMSCom.PortName, .BaudRate = AxMSCom.BaudRate}
        portSettings.ShowDialog(Me, pp)
        AxMSCom.BaudRate = pp.BaudRate
        MBUtils.Options.Caltelio.Port.BaudRate = pp.BaudRate
    End Sub

    ''' <summary>
    ''' Keeps the terminal and the port encoding in step with the keyboard language. For example,
    ''' switching to a Greek input culture makes CurrentEncoding code page 1253, so key bytes and
    ''' port text are encoded alike.
    ''' </summary>
    Private Sub LanguageChange(ByVal sender As System.Object, ByVal e As System.Windows.Forms.InputLanguageChangedEventArgs) Handles Me.InputLanguageChanged
        If CurrentEncoding.WindowsCodePage <> e.Culture.TextInfo.ANSICodePage Then
            CurrentEncoding = Encoding.GetEncoding(e.Culture.TextInfo.ANSICodePage)
            AxMSCom.Encoding = CurrentEncoding
        End If
    End Sub

    Private Function GetDefaultCaption() As String

        ' Fills the resource format string with the major, minor and build numbers of the
        ' application version.
        Return System.String.Format(My.Resources.Strings.MBComm, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)


    End Function

    Private Sub MenuSelectFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSelectFont.Click
        Dim fontDlg As New System.Windows.Forms.FontDialog
        fontDlg.Font = TxtTerm.Font
        If fontDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            TxtTerm.Font = fontDlg.Font
            'need to convert to invariant string
            ' saving simple list of comma separated values
            Dim converter As TypeConverter = TypeDescriptor.GetConverter(fontDlg.Font.GetType)
            ' Stored as an invariant-culture string through the Font TypeConverter, so the saved
            ' value reads back the same under any regional settings.
            MBUtils.Options.TerminalFont = converter.ConvertToInvariantString(fontDlg.Font)
        End If
        fontDlg.Dispose()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only where it is attached elsewhere. The sender must be a
    ''' MenuItem whose Text is a font family; the size is kept and the style is reset to Regular.
    ''' </summary>
    Private Sub MenuItemFontName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Update Menu
        'Need to update text box
        Dim menu As System.Windows.Forms.MenuItem = sender
        TxtTerm.Font = New Drawing.Font(menu.Text, TxtTerm.Font.Size, FontStyle.Regular)
        ' saving simple list of comma separated values
        Dim converter As TypeConverter = TypeDescriptor.GetConverter(TxtTerm.Font.GetType)
        MBUtils.Options.TerminalFont = converter.ConvertToInvariantString(TxtTerm.Font)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Each adapter message carries one byte in WParam. An LParam of 5 marks it as control
        ' data; any other LParam sends it on as a one-byte data buffer.
        If m.Msg = mbEmulatorMessage Then

            Dim ba_incomming_data(1) As Byte

            ba_incomming_data(0) = CByte(m.WParam)
            If m.LParam = CType(5, IntPtr) Then
                HandleIncommingCntrlData(ba_incomming_data)
            Else
                HandleIncommingDataBuffer(ba_incomming_data, 1)
            End If
        End If

        ' Always call the base class WndProc - otherwise it does not process mouse, keyboard inputs, etc.
        MyBase.WndProc(m)
    End Sub

	''' <summary>
	''' Launches NetworkAdapter.exe with the server address and port taken from
	''' NetworkAdapterServerData, then finds its window by title. If the window is found, the form
	''' posts its own handle to it so the adapter can send messages back. A missing executable or a
	''' failed start is only traced, and mbEmulatorWindow then stays Zero.
	''' </summary>
	Private Sub ConnectViaInternetClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectViaInternet.Click
		Dim networkAdapterPath As String = "NetworkAdapter.exe"
        Dim serverData As New NetworkAdapterServerData
        Dim arguments As String = "--ip_address " + serverData.GetServerAddress + " --port " + serverData.GetServerPort
        Dim processStartInfo As New ProcessStartInfo With {.FileName = networkAdapterPath, .Arguments = arguments}


        ' Tells any adapter already running to close and clears its handle before a new one is
        ' started.
        CloseNetworkAdapter()
		If My.Computer.FileSystem.FileExists(networkAdapterPath) Then
			Try
                Dim newProcess = Process.Start(processStartInfo)
                ' Waiting for input idle lets the adapter create its window before FindWindow
                ' looks for it.
                ' Mono's WaitForInputIdle returns at once, so there the window is waited for (10 s at most).
                If Not newProcess.WaitForInputIdle() Then
                    Dim waited As Integer = 0
                    Do While waited < 10000 AndAlso Not newProcess.HasExited AndAlso NativeMethods.FindWindow(Nothing, "MB-Comm Network Adapter") = IntPtr.Zero
                        Threading.Thread.Sleep(100)
                        waited += 100
                    Loop
                End If
                newProcess.Dispose()

            Catch ex As Exception
                Trace.WriteLine("ConnectViaInternetClicked ex= " + ex.Message)
            End Try
		Else
			Trace.WriteLine("file networkAdapterPath not exists.")
		End If


		mbEmulatorWindow = NativeMethods.FindWindow(Nothing, "MB-Comm Network Adapter")
        If (mbEmulatorWindow <> IntPtr.Zero) Then

            ' WParam carries this form's window handle and LParam is 100; WndProc receives the
            ' adapter's replies.
            NativeMethods.PostMessage(CUInt(mbEmulatorWindow), mbEmulatorMessage, CType(Me.Handle, UInt32), 100)

        End If


	End Sub

	Private Sub MnuMBInternetDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMBInternetDisconnect.Click
		' A disconnect from the menu passes False; a disconnect started by the server passes True.
		MnuMBDisconnect_Click(sender, e, False)
	End Sub

	Private Sub MBInternetDisconnect_FromSrv(ByVal sender As System.Object, ByVal e As System.EventArgs)


		' Blocks a second call that arrives while this disconnect is still running. The flag is
		' cleared afterwards so a later disconnect from the server is handled again.
		If isMBInternetDisconect_FromSrv_Called Then
			Exit Sub
		Else
			isMBInternetDisconect_FromSrv_Called = True
		End If
		If isConnectedNetworkMB Then
			MnuMBDisconnect_Click(sender, e, True)
		End If
		isMBInternetDisconect_FromSrv_Called = False

	End Sub

    ''' <summary>
    ''' Posts the close message (1, 200) to the adapter window, then clears the handle so other
    ''' code, such as ReplyEndTimer, treats the link as serial. isConnectedNetworkMB is cleared even
    ''' when no window was known.
    ''' </summary>
    Private Sub CloseNetworkAdapter()
		If (mbEmulatorWindow <> IntPtr.Zero) Then
			NativeMethods.PostMessage(CUInt(mbEmulatorWindow), mbEmulatorMessage, 1, 200)
			mbEmulatorWindow = IntPtr.Zero
		End If
		isConnectedNetworkMB = False

	End Sub
	Private Sub ArrangeStatusLabels()
		' The labels are hidden while they are moved and shown again at the end.
		Frame0(0).Visible = False
		CaltelioStatusLabel.Visible = False
		Frame0(1).Visible = False
		EmbosserStatusLabel.Visible = False


		' Lays the labels out right to left, starting from Frame0(0), and estimates 6 pixels per
		' character. For example, 10 characters give a width of 60; with Frame0(0).Left = 500, the
		' label goes to 440, and a Frame0(1) of width 20 goes to 440 − 24 = 416.
		CaltelioStatusLabel.Width = CaltelioStatusLabel.TextLength * 6
		CaltelioStatusLabel.Left = Frame0(0).Left - CaltelioStatusLabel.Width

		Frame0(1).Left = CaltelioStatusLabel.Left - Frame0(1).Width * 1.2
		EmbosserStatusLabel.Left = Frame0(1).Left - EmbosserStatusLabel.Width


		Frame0(0).Visible = True
		CaltelioStatusLabel.Visible = True
		Frame0(1).Visible = True
		EmbosserStatusLabel.Visible = True
	End Sub

End Class
