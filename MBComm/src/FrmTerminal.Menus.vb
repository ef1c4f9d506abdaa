' Runs the terminal form's menus, toolbar, status icons and window events. It loads localized
' captions, turns Alt+keypad digit sequences into single characters sent to the device, switches
' chat mode and embossing through SendCommand, and runs the display and emboss file flows. The
' handlers share form-wide flags such as MBOpen, embOff, StartSending, DoProcessShow, CancelSend
' and ScreenSaved, so the order in which these are set and cleared decides which commands stay
' usable. Long operations first call DisableButtons and DisableMnuButtons and set StartSending,
' then restore the controls later with EnableButtons and EnableMnuButtons. Send_PCON_Command opens
' a session with the PC mode command, retries once at the other baud rate, and reads the command
' delimiters and connection type from the reply.
Option Strict Off
Option Explicit On

Imports Utils
Imports Utils.Constants
Imports MB_Comm.Engine

Partial Friend Class FrmTerminal
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Sets every menu caption, toolbar tooltip and status label again from My.Resources.Strings,
	''' so it can run again after the interface language changes. The status texts that depend on
	''' state are taken from the current MBOpen value and the chat-mode check mark.
	''' </summary>
	Private Sub ReloadResources()

        MnuFile.Text = My.Resources.Strings.File
		MnuReceiveFile.Text = My.Resources.Strings.SaveFileFromDeviceDots
		MnuDisplayFile.Text = My.Resources.Strings.DisplayFileFromDeviceDots
		MnuSendText.Text = My.Resources.Strings.SendTextFileToDeviceDots
		MnuEmbossFile.Text = My.Resources.Strings.EmbossFileDots
		MnuChatMode.Text = My.Resources.Strings.ChatMode
		MnuUpgradeMB.Text = My.Resources.Strings.UpgradeDeviceSoftwareDots
		MnuSaveScreen.Text = My.Resources.Strings.SaveDisplayDots
		MnuClearScreen.Text = My.Resources.Strings.ClearDisplayDots
		MnuFileExit.Text = My.Resources.Strings.ExitApp
		
		MnuCalteLio.Text = My.Resources.Strings.Device
		MnuMBConnect.Text = My.Resources.Strings.ConnectDevice
		MnuMBDisconnect.Text = My.Resources.Strings.DisconnectDevice
		ConnectViaInternet.Text = My.Resources.Strings.ConnectRemoteDevice
		MnuMBInternetDisconnect.Text = My.Resources.Strings.DisconnectRemoteDevice
		MnuMimicConnect.Text = My.Resources.Strings.ConnectMimic
		MnuMimicDisconnect.Text = My.Resources.Strings.DisconnectMimic
		MnuMBMemory.Text = My.Resources.Strings.DeviceMemoryManagement
		
		MnuHelp.Text = My.Resources.Strings.Help
		MnuHelpAbout.Text = My.Resources.Strings.About
		MnuHelpTopics.Text = My.Resources.Strings.HelpTopics
		
		MainToolbar.Buttons.Item("TransmitTextFile").ToolTipText = My.Resources.Strings.SendTextFileToDevice
		MainToolbar.Buttons.Item("OpenLogFile").ToolTipText = My.Resources.Strings.SaveFileFromDevice
		ButtonDisplayFile.ToolTipText = My.Resources.Strings.DisplayFileFromDevice
		MainToolbar.Buttons.Item("EmbossFile").ToolTipText = My.Resources.Strings.EmbossFileOnDevice
		MainToolbar.Buttons.Item("SaveFile").ToolTipText = My.Resources.Strings.SaveDisplayToFile
		MainToolbar.Buttons.Item("Directory").ToolTipText = My.Resources.Strings.DeviceMemoryManagement

		ToolTip1.SetToolTip(ImgNotConnected0(0), My.Resources.Strings.DeviceConnected)
		ToolTip1.SetToolTip(ImgConnected0(0), My.Resources.Strings.DeviceConnected)
		
		ConnectTime.ToolTipText = My.Resources.Strings.ConnectTime
		
		' The upgrade toolbar button is hidden on each reload, while EmbOpen only changes its
		' Enabled state.
		MainToolbar.Buttons.Item("UpgradeMBSoftware").Visible = False
		
		ToolTip1.SetToolTip(ImgNotConnected0(1), My.Resources.Strings.TogglesMimicHint)
		
		' The embosser label is reset to the mimic-disconnected text, and only the device label
		' follows MBOpen.
		EmbosserStatusLabel.Text = My.Resources.Strings.MimicDisconnected
		If MBOpen Then
			CaltelioStatusLabel.Text = My.Resources.Strings.DeviceConnected
		Else
			CaltelioStatusLabel.Text = My.Resources.Strings.DeviceDisconnected
		End If
		
		' The labels are arranged after their new texts are in place, since Resize also positions
		' them by their widths.
		ArrangeStatusLabels()
        SbrStatus.Panels.Item(0).ToolTipText = My.Resources.Strings.StatusLabel
        ' The chat-mode panel text follows the menu check mark, so a reload keeps the current mode
        ' shown.
        SbrStatus.Panels.Item(0).Text = If(MnuChatMode.Checked, My.Resources.Strings.ChatModeOn, My.Resources.Strings.ChatModeOff)
		Settings.ToolTipText = My.Resources.Strings.SoftwareVersion
		
        MenuTools.Text = My.Resources.Strings.Tools
		MenuLanguage.Text = My.Resources.Strings.InterfaceLanguage
		MenuFonts.Text = My.Resources.Strings.Fonts
		MenuSelectFont.Text = My.Resources.Strings.SelectI
        Me.Text = GetDefaultCaption()

        ' Each language menu item keeps a numeric language tag in Tag, and its caption is rebuilt
        ' from that tag through Utils.LanguageTagToName.
        For Each item As MenuItem In MenuLanguage.MenuItems
                item.Text = Utils.LanguageTagToName(CInt(item.Tag))
            Next
        End Sub

        ''' <summary>
        ''' Builds AltCode from keypad digits released while Alt is held. At the first key-up
        ''' without Alt, once digits were collected, it sends the resulting character through
        ''' SendChar.
        ''' </summary>
        Private Sub FrmTerminal_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles Me.KeyUp
            Dim keyCode As Keys = eventArgs.KeyCode
            ' Dividing KeyData by 65536 moves the modifier flags into the low bits (Shift is 1,
            ' Control 2 and Alt 4), so the test below checks whether Alt is held.
            Dim shift As Short = CShort(eventArgs.KeyData \ 65536)
            Dim digit As Short
            If (shift And 4) <> 0 Then
                Dim code As Short
                ' The low bit of GetKeyState is the toggle state of VK_NUMLOCK. When it is set,
                ' keypad digits arrive as NumPad0-NumPad9. Otherwise they arrive as the navigation
                ' keys mapped below.
                If (NativeMethods.GetKeyState(VK_NUMLOCK) And 1) <> 0 Then
                    If keyCode >= Keys.NumPad0 And keyCode <= Keys.NumPad9 Then
                        ' Subtracting Keys.NumPad0 (96) gives the digit. Typing 1, 6, 5
                        ' while Alt is held builds AltCode 0 → 1 → 16 → 165.
                        code = CShort(AltCode * 10 + CInt(keyCode) - Keys.NumPad0)
                        ' The value is kept below 256 by taking 256 away once. For example, digits
                        ' 3, 0, 0 give 3, then 30, then 300, which becomes 44.
                        If Not (code < 256) Then code = CShort(code - 256)
                        AltCode = code
                    End If
                Else
                    ' Without Num Lock the keypad reports navigation keys. Each one is mapped to
                    ' the digit that shares its key: Insert is 0, End 1, Clear 5 and PageUp 9.
                    Dim isDigitKey As Boolean = True
                    Select Case keyCode
                        Case Keys.Insert
                            digit = 0
                        Case Keys.End
                            digit = 1
                        Case Keys.Down
                            digit = 2
                        Case Keys.PageDown
                            digit = 3
                        Case Keys.Left
                            digit = 4
                        Case Keys.Clear
                            digit = 5
                        Case Keys.Right
                            digit = 6
                        Case Keys.Home
                            digit = 7
                        Case Keys.Up
                            digit = 8
                        Case Keys.PageUp
                            digit = 9
                        Case Else
                            isDigitKey = False
                    End Select
                    If isDigitKey Then
                        ' This is the same accumulation as with Num Lock on. For example, Alt with
                        ' End and then Clear gives 1, then 15.
                        code = CShort(AltCode * 10 + digit)
                        If Not (code < 256) Then code = CShort(code - 256)
                        AltCode = code
                    End If
                End If
            ElseIf AltCode > 0 Then
                ' Any key-up without Alt ends a sequence once digits were collected. Mod 256 keeps
                ' the sent value to a single byte, and AltCode goes back to 0 so the next sequence
                ' starts fresh.
                AlreadySend = True
                SendChar(CStr(Chr(AltCode Mod 256)))
                AltCode = 0
            End If
        End Sub

        ''' <summary>
        ''' Offers to save unsaved display text, then ends chat mode, any running transfer, the
        ''' device and serial connections and the network adapter before the form closes. ProClosed
        ''' is True while this runs and is cleared on every exit path.
        ''' </summary>
        Private Sub FrmTerminal_Closing(ByVal eventSender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
            ' The incoming Cancel value is kept and written back after the teardown.
            Dim cancel As Boolean = eventArgs.Cancel
            ProClosed = True
            ' The prompt appears only when there is text to clear, the device is not in boot mode
            ' and the text is unsaved. Cancel, or a Yes where SaveScreen returns nonzero, keeps
            ' the form open.
            If MnuClearScreen.Enabled And Not BootVersion And Not ScreenSaved Then
                Dim answer As MsgBoxResult = MsgBox(My.Resources.Strings.SaveDisplayBeforeExit, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, My.Resources.Strings.ExitProgram)
                If answer = MsgBoxResult.Cancel Then
                    ProClosed = False
                    eventArgs.Cancel = True
                    Exit Sub
                End If
                If answer = MsgBoxResult.Yes Then
                    If SaveScreen() <> 0 Then
                        ProClosed = False
                        eventArgs.Cancel = True
                        Exit Sub
                    End If
                End If
            End If
            ' Calling the chat-mode handler while the item is checked takes its leave-chat branch,
            ' which sends the mode-off commands to the device.
            If MnuChatMode.Checked Then MnuChatMode_Click(eventSender, eventArgs)
            ' A running transfer is told to stop through CancelSend and ProFinished before its
            ' progress window closes.
            If DoProcessShow Then
                CancelSend = True
                ProFinished = True
                ProgressDisplay.Close()
                DoProcessShow = False
            End If
            If MBOpen Then Do_mbDisconnect(False)
            If AxMSCom.IsOpen Then AxMSCom.Close()
            CloseNetworkAdapter()
            InitTerminal(False)
            ProClosed = False
            eventArgs.Cancel = cancel
        End Sub

        ''' <summary>
        ''' Fits the terminal text box between the toolbar and the status bar, then right-aligns the
        ''' two icon frames and their labels. Each frame sits 1.2 of its own width left of the edge
        ''' before it. For example, with a width of 800, frames 20 wide and labels 100 wide, the
        ''' positions are 776, 676, 652 and 552.
        ''' </summary>
        Private Sub FrmTerminal_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Resize
            Dim editRect As RECT
            Dim result As Integer
            ' The text box is resized only while the client area is nonzero in both directions.
            If DefInstance.ClientRectangle.Width > 0 And DefInstance.ClientRectangle.Height > 0 Then
                TxtTerm.SetBounds(0, MainToolbar.Height, DefInstance.ClientRectangle.Width, DefInstance.ClientRectangle.Height - SbrStatus.Height - MainToolbar.Height)
                result = NativeMethods.SendMessage(TxtTerm.Handle.ToInt32(), 178, 0, editRect)
            End If
            Frame0(0).Left = CInt(Me.ClientRectangle.Width - Frame0(0).Width * 1.2)
            CaltelioStatusLabel.Left = Frame0(0).Left - CaltelioStatusLabel.Width
            Frame0(1).Left = CInt(CaltelioStatusLabel.Left - Frame0(1).Width * 1.2)
            EmbosserStatusLabel.Left = Frame0(1).Left - EmbosserStatusLabel.Width
        End Sub

        ''' <summary>
        ''' Clicking the connected device icon closes the network adapter and then disconnects. Like
        ''' the other icon handlers, it does nothing while StartSending is set.
        ''' </summary>
        Private Sub _imgConnected_0_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _imgConnected_0.Click
            If StartSending Then Exit Sub
            CloseNetworkAdapter()
            MnuMBDisconnect_Click(MnuMBDisconnect, New EventArgs(), False)
        End Sub

        ''' <summary>
        ''' While the device is open, the mimic icon switches embossing through EmbOpen; otherwise
        ''' it runs the mimic disconnect handler.
        ''' </summary>
        Private Sub _imgConnected_1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _imgConnected_1.Click
            If StartSending Then Exit Sub
            If MBOpen Then
                EmbOpen()
            Else
                MnuMimicDisconnect_Click(MnuMimicDisconnect, New EventArgs())
            End If
        End Sub

        Private Sub _ImgNotConnected_0_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _imgNotConnected_0.Click
            If StartSending Then Exit Sub
            MnuMBConnect_Click(MnuMBConnect, New EventArgs(), False)
        End Sub

        ''' <summary>
        ''' While the device is open, this icon also switches embossing through EmbOpen; otherwise
        ''' it runs the mimic connect handler.
        ''' </summary>
        Private Sub _ImgNotConnected_1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _imgNotConnected_1.Click
            If StartSending Then Exit Sub
            If MBOpen Then
                EmbOpen()
            Else
                MnuMimicConnect_Click(MnuMimicConnect, New EventArgs())
            End If
        End Sub

        ''' <summary>
        ''' Switches embossing on the device, using embOff as the current state, and changes the
        ''' mimic icon, mimic menu items and embosser label to match. Nothing happens when DirRet is
        ''' 2 or the device runs its boot version.
        ''' </summary>
        Private Sub EmbOpen()
            If DirRet = 2 Or BootVersion Then Exit Sub
            If embOff Then
                If MBOpen Then
                    ' Turning embossing on needs an open device; with no open device, neither the
                    ' state nor the interface changes.
                    SendCommand(Commands.EMBOSSING_ON, 0, False, True)
                    EmbosserStatusLabel.Enabled = True
                    EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOn
                    EmbosserStatusLabel.Enabled = False
                    MnuMimicConnect.Enabled = False
                    MnuMimicDisconnect.Enabled = True
                    ImgConnected0(1).BringToFront()
                    embOff = False
                    If MBNewVersion And BootVersion Then
                        MnuUpgradeMB.Enabled = False
                        MainToolbar.Buttons.Item("UpgradeMBSoftware").Enabled = False
                    End If
                End If
            Else
                ' Turning embossing off sends the command only when the device is open, but the
                ' interface switches to the off state either way.
                If MBOpen Then SendCommand(Commands.EMBOSSING_OFF, 0, False, True)
                EmbosserStatusLabel.Enabled = True
                EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOff
                EmbosserStatusLabel.Enabled = False
                MnuMimicConnect.Enabled = True
                MnuMimicDisconnect.Enabled = False
                ImgNotConnected0(1).BringToFront()
                embOff = True
                If MBNewVersion And MBOpen And BootVersion Then
                    MnuUpgradeMB.Enabled = True
                    MainToolbar.Buttons.Item("UpgradeMBSoftware").Enabled = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Switches chat mode on or off. Leaving sends the mode-off commands and word wrap on,
        ''' makes the screen read-only and turns Echo back on. Entering first asks for an encoding;
        ''' only after OK does it send word wrap off and the mode-on commands, make the screen
        ''' writable and turn Echo off. No device command is sent while mimicOn is set.
        ''' </summary>
        Public Sub MnuChatMode_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MnuChatMode.Click
            If MnuChatMode.Checked Then
                If Not mimicOn Then
                    If VerStr.Length > 0 Then
                        ' This branch applies when VerStr is longer than one character, starts
                        ' with M or V (or the main firmware version is nonzero), and Option2 is
                        ' above 0. Such devices get the board or chat command, chosen by
                        ' isBluetoothSupported, and a usb port also gets the port mode command.
                        ' All others get only the port mode command.
                        If VerStr.Length > 1 And (VerStr(0) = "M" Or VerStr(0) = "V" Or mbFirmwareVersionMain > 0) And Option2 > 0 Then
                            If MBPort = "usb" Then SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
                            SendCommand(If(isBluetoothSupported, Commands.BOARD_MODE, Commands.CHAT_MODE), 0, False, True)
                            ' realChat records whether chat mode went through the board or chat
                            ' command; it is cleared here and set when entering.
                            realChat = False
                        Else
                            SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
                        End If
                    Else
                        SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
                    End If
                    SendCommand(Commands.WORD_WRAP_ON, 0, False, True)
                End If
                MnuChatMode.Checked = False
                TxtTerm.ReadOnly = True
                SbrStatus.Panels.Item(0).Text = My.Resources.Strings.ChatModeOff
                TestVer = 0
                Echo = True
            Else
                SelectEncoding.Instance.ShowDialog()
                If SelectEncoding.Instance.DialogResult = DialogResult.OK Then
                    If Not mimicOn Then
                        SendCommand(Commands.WORD_WRAP_OFF, 0, False, True)
                        If VerStr.Length > 1 Then
                            If (VerStr(0) = "M" Or VerStr(0) = "V" Or mbFirmwareVersionMain > 0) And Option2 > 0 Then
                                SendCommand(If(isBluetoothSupported, Commands.BOARD_MODE, Commands.CHAT_MODE), 0, False, True)
                                realChat = True
                                ' On entry the usb port command comes after the board or chat
                                ' command; on leaving it came before.
                                If MBPort = "usb" Then SendCommand(MBPort & " " & Commands.MODE_ON, 0, False, True)
                            Else
                                SendCommand(MBPort & " " & Commands.MODE_ON, 0, False, True)
                            End If
                        Else
                            SendCommand(MBPort & " " & Commands.MODE_ON, 0, False, True)
                        End If
                    End If
                    ' TestVer becomes 1 for Korean while chat mode is on and is reset to 0 on
                    ' leaving.
                    If ValidLanguage = Constants.KoreanLanguage Then TestVer = 1
                    MnuChatMode.Checked = True
                    TxtTerm.ReadOnly = False
                    SbrStatus.Panels.Item(0).Text = My.Resources.Strings.ChatModeOn
                    Echo = False
                End If
            End If
        End Sub

        Public Sub MnuClearScreen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MnuClearScreen.Click
            If Not ScreenSaved Then
                Dim answer As MsgBoxResult = MsgBox(My.Resources.Strings.SaveDisplayQuestion, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, My.Resources.Strings.ClearDisplayWindow)
                ' Yes saves first and clears once saved; a save that is cancelled or fails keeps
                ' the text. No clears without saving. Cancel keeps the text.
                If answer = MsgBoxResult.Yes Then
                    SaveScreenClicked(MnuSaveScreen, New EventArgs())
                    If Not ScreenSaved Then Exit Sub
                ElseIf answer = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
            ' A cleared screen counts as saved. The clear and save items and the SaveFile button
            ' are disabled, and EnableMnuButtons brings them back only when passed True.
            TxtTerm.Text = ""
            TxtTerm.SelectionStart = 0
            ScreenSaved = True
            MnuClearScreen.Enabled = False
            MnuSaveScreen.Enabled = False
            MainToolbar.Buttons.Item("SaveFile").Enabled = False
        End Sub

        ''' <summary>
        ''' During a transfer, this asks the transfer to stop; if the receive runs without echo, it
        ''' first sends StartCmd followed by "a". Otherwise it drops the incoming file name and
        ''' re-enables the receive and display commands.
        ''' </summary>
        Friend Sub MnuCloseLog_Click()
            If DoProcessShow Then
                If ReceiveNoEcho Then SendCommand(StartCmd & "a", 0, False, False)
                CancelSend = True
            Else
                IncomingFileName = Nothing
                MnuReceiveFile.Enabled = True
                MainToolbar.Buttons.Item("OpenLogFile").Enabled = True
                TxtTerm.ReadOnly = True
                MnuDisplayFile.Enabled = True
                MainToolbar.Buttons.Item("buttonDisplayFile").Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Disables the file, chat, exit and about menu items for a long operation. Clear and save
        ''' are disabled only if clear was enabled, so callers must capture that state first to pass
        ''' to EnableMnuButtons.
        ''' </summary>
        Friend Sub DisableMnuButtons()
            MnuDisplayFile.Enabled = False
            MnuReceiveFile.Enabled = False
            MnuSendText.Enabled = False
            MnuFileExit.Enabled = False
            MnuChatMode.Enabled = False
            MnuHelpAbout.Enabled = False
            If MnuClearScreen.Enabled Then
                MnuClearScreen.Enabled = False
                MnuSaveScreen.Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Shows a device file in the terminal. With the mimic, the user starts the send on the
        ''' mimic and ReplyEndTimer limits the wait. With the device, embossing is paused if it was
        ''' on, and the memory view is shown through MnuMBDirectory_Click. When DirRet is 0, the
        ''' earlier state comes back at once; any other DirRet leaves the controls disabled and
        ''' starts timing.
        ''' </summary>
        Public Sub DisplayFileClicked(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MnuDisplayFile.Click
            ' This is read before DisableMnuButtons clears it, so EnableMnuButtons can bring clear
            ' and save back only if they were enabled.
            Dim clearEnabled As Boolean = MnuClearScreen.Enabled
            DisableButtons()
            DisableMnuButtons()
            StartSending = True
            If mimicOn Then
                alertResponse = MsgBox(My.Resources.Strings.PressSendOnMimicAlert, MsgBoxStyle.OkOnly, My.Resources.Strings.DisplayFileFromMimic)
                MimicDisplay = True
                ' As MBDirView does for a device file: the screen takes the text only when writable.
                TxtTerm.ReadOnly = False
                MnuMimicDisconnect.Enabled = False
                ' In mimic mode the transfer is started on the mimic, and ReplyEndTimer gives it 30000
                ' ms.
                ReplyEndTimer.Interval = 30000
                ReplyEndTimer.Enabled = True
            Else
                MnuEmbossFile.Enabled = False
                MnuMBMemory.Enabled = False
                MnuMBInternetDisconnect.Enabled = False
                MnuMBDisconnect.Enabled = False
                If Not embOff Then
                    SendCommand(Commands.EMBOSSING_OFF, 0, False, True)
                    embOff = True
                    ' DisplayFile 1 records that embossing was on and must be turned back on after
                    ' the listing; 0 means it was already off.
                    DisplayFile = 1
                    MnuMimicDisconnect.Enabled = False
                Else
                    DisplayFile = 0
                    MnuMimicConnect.Enabled = False
                End If
                MnuMBDirectory_Click()
                If DirRet = 0 Then
                    If DisplayFile > 0 Then
                        SendCommand(Commands.EMBOSSING_ON, 0, False, True)
                        embOff = False
                    End If
                    ' With Echo set, the port mode-off command is sent once the listing returns.
                    If Echo Then SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
                    DisplayFile = 0
                    If Not embOff Then
                        MnuMimicDisconnect.Enabled = True
                    Else
                        MnuMimicConnect.Enabled = True
                    End If
                    EnableButtons()
                    EnableMnuButtons(clearEnabled)
                    ' A nonzero mbEmulatorWindow re-enables the remote disconnect item instead of
                    ' the local one.
                    If mbEmulatorWindow <> IntPtr.Zero Then
                        MnuMBInternetDisconnect.Enabled = True
                    Else
                        MnuMBDisconnect.Enabled = True
                    End If
                    If clearEnabled Then MainToolbar.Buttons.Item("SaveFile").Enabled = True
                    MnuEmbossFile.Enabled = True
                    MnuMBMemory.Enabled = True
                    StartSending = False
                Else
                    StartTiming()
                End If
            End If
            TxtTerm.Focus()
        End Sub

        ''' <summary>
        ''' Counterpart of DisableMnuButtons. It always re-enables the six main items, and clear and
        ''' save only when clearchange is True.
        ''' </summary>
        Friend Sub EnableMnuButtons(ByVal clearchange As Boolean)
            MnuDisplayFile.Enabled = True
            MnuReceiveFile.Enabled = True
            MnuSendText.Enabled = True
            MnuFileExit.Enabled = True
            MnuChatMode.Enabled = True
            MnuHelpAbout.Enabled = True
            If clearchange Then
                MnuClearScreen.Enabled = True
                MnuSaveScreen.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Lets the user pick a text or braille file, starting in the last emboss folder. On OK it
        ''' returns the path through filename and stores its folder as the new EmbossPath. Otherwise
        ''' filename keeps its incoming value. The dialog result is returned in every case.
        ''' </summary>
        Private Function GetFileToEmboss(ByRef filename As String) As DialogResult
            Dim dialog As New OpenFileDialog() With {
                .Title = My.Resources.Strings.SendTextFile,
                .Filter = "Text File(*.TXT)|*.txt|Braille File(*.BRL)|*.brl|Braille Music File(*.BMF)|*.bmf|Braille Graphic File(*.BRG)|*.brg|Duxbury Braille File(*.BRF)|*.brf",
                .FilterIndex = 1,
                .CheckFileExists = True
            }
            Dim embossPath As String = MBUtils.Options.Paths.EmbossPath
            If embossPath IsNot Nothing Then dialog.InitialDirectory = embossPath
            Dim result As DialogResult = dialog.ShowDialog(Me)
            If result = DialogResult.OK Then
                filename = dialog.FileName
                MBUtils.Options.Paths.EmbossPath = IO.Path.GetDirectoryName(filename)
            End If
            dialog.Dispose()
            Return result
        End Function

        ''' <summary>
        ''' Runs the message loop until the serial output buffer is empty or CancelSend is set; port
        ''' s1 also waits for CTS to be held. While ValidPort is False, allSent stays True, so the
        ''' loop ends after one pass.
        ''' </summary>
        Friend Sub WaitForAllDataSentOrCancel()
            Dim allSent As Boolean = True
            Do
                Application.DoEvents()
                If ValidPort Then
                    If MBPort <> "s1" Then
                        allSent = AxMSCom.BytesToWrite = 0
                    Else
                        ' Comparison binds tighter than And here: the buffer must be empty and
                        ' CtsHolding must be True.
                        allSent = AxMSCom.BytesToWrite = 0 And AxMSCom.CtsHolding
                    End If
                End If
            Loop Until allSent Or CancelSend
        End Sub

        ''' <summary>
        ''' Embosses a chosen file. After the file dialog it disables the emboss controls and turns
        ''' embossing on through the mimic icon handler if embOff is set. It then marks a transfer
        ''' as running and passes the file, the serial port and the form to FileHandler.FakeSaveFile
        ''' before re-enabling the buttons.
        ''' </summary>
        Public Sub PerformEmboss()
            Dim fileName As String = Nothing
            ' With On Error Resume Next, any statement that raises an error is skipped and
            ' execution goes on, so EnableButtons and the StartSending reset still run.
            On Error Resume Next
            If GetFileToEmboss(fileName) = DialogResult.Cancel Then
                Exit Sub
            End If
            Trace.WriteLine(fileName)
            DisableButtons()
            MnuEmbossFile.Enabled = False
            MainToolbar.Buttons.Item("EmbossFile").Enabled = False
            If embOff Then
                _ImgNotConnected_1_Click(_imgNotConnected_1, New EventArgs())
            End If
            ' CancelSend is cleared before the running flags are set, so a stop request left over
            ' from an earlier transfer does not end this one.
            CancelSend = False
            StartSending = True
            DoProcessShow = True
            StartTiming()
            FileHandler.FakeSaveFile(fileName, AxMSCom, Me)
            EnableButtons()
            StartSending = False
        End Sub

        ''' <summary>
        ''' Both the translation options and the encoding must be confirmed with OK before embossing
        ''' starts.
        ''' </summary>
        Public Sub EmbossFileClicked(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MnuEmbossFile.Click
            ForwardTranslationOptions.Instance.ShowDialog()
            If ForwardTranslationOptions.Instance.DialogResult = DialogResult.OK Then
                SelectEncoding.Instance.ShowDialog()
                If SelectEncoding.Instance.DialogResult = DialogResult.OK Then PerformEmboss()
            End If
        End Sub

        ''' <summary>
        ''' Disables the transfer toolbar buttons. SaveFile is changed only while clear is enabled,
        ''' the same test that EnableButtons uses.
        ''' </summary>
        Public Sub DisableButtons()
            MainToolbar.Buttons.Item("OpenLogFile").Enabled = False
            MainToolbar.Buttons.Item("buttonDisplayFile").Enabled = False
            MainToolbar.Buttons.Item("EmbossFile").Enabled = False
            MainToolbar.Buttons.Item("TransmitTextFile").Enabled = False
            MainToolbar.Buttons.Item("Directory").Enabled = False
            If MnuClearScreen.Enabled Then MainToolbar.Buttons.Item("SaveFile").Enabled = False
        End Sub

        ''' <summary>
        ''' Also re-enables the emboss menu item, which DisableButtons does not change;
        ''' PerformEmboss disables it separately.
        ''' </summary>
        Public Sub EnableButtons()
            MnuEmbossFile.Enabled = True
            MainToolbar.Buttons.Item("EmbossFile").Enabled = True
            MainToolbar.Buttons.Item("OpenLogFile").Enabled = True
            MainToolbar.Buttons.Item("buttonDisplayFile").Enabled = True
            MainToolbar.Buttons.Item("TransmitTextFile").Enabled = True
            MainToolbar.Buttons.Item("Directory").Enabled = True
            If MnuClearScreen.Enabled Then MainToolbar.Buttons.Item("SaveFile").Enabled = True
        End Sub

        Public Sub MnuFileExit_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MnuFileExit.Click
            Close()
        End Sub

        Public Sub MnuHelpAbout_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MnuHelpAbout.Click
            Dim message As String
            Dim answer As Short
            Dim version As String = String.Format(" {0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
            message = My.Resources.Strings.MBCommVersion
            message = message & version & vbCrLf
            message &= My.Resources.Strings.CopyrightCalvania
            answer = MsgBox(message, MsgBoxStyle.Information)
        End Sub

        ''' <summary>
        ''' Shows the memory dialog only when Connected is above 0; otherwise it asks the user to
        ''' open the port. For an older device with embossing on, DirRet 0 after the dialog turns
        ''' embossing back on, and DirRet 2 switches the interface to embossing off, as EmbOpen
        ''' does.
        ''' </summary>
        Private Sub MnuMBDirectory_Click()
            If Connected > 0 Then
                MBDirView.Instance.ShowDialog()
                If Not MBNewVersion And Not embOff Then
                    If DirRet = 0 Then
                        SendCommand(Commands.EMBOSSING_ON, 0, False, True)
                    ElseIf DirRet = 2 Then
                        EmbosserStatusLabel.Enabled = True
                        EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOff
                        EmbosserStatusLabel.Enabled = False
                        MnuMimicConnect.Enabled = True
                        MnuMimicDisconnect.Enabled = False
                        ImgNotConnected0(1).BringToFront()
                        embOff = True
                    End If
                End If
            Else
                alertResponse = MsgBox(My.Resources.Strings.OpenCommunicationPortAlert, MsgBoxStyle.Exclamation, My.Resources.Strings.DeviceMemoryManagement)
            End If
        End Sub

        ''' <summary>
        ''' Builds a settings string such as "9600,n,8,1": the current baud rate, no parity, 8 data
        ''' bits and 1 stop bit.
        ''' </summary>
        Private Function COMSettings() As String
            Return String.Format("{0},n,8,1", AxMSCom.BaudRate)
        End Function

        ''' <summary>
        ''' Switches the port speed: from 9600 it moves to 115200, and from any other rate to 9600.
        ''' The port is closed before the rate changes and reopened after; a closed port is left as
        ''' it is.
        ''' </summary>
        Private Sub Baud_try()
            Dim newBaudRate As Integer = If(AxMSCom.BaudRate = 9600, 115200, 9600)
            If AxMSCom.IsOpen Then
                AxMSCom.DiscardOutBuffer()
                AxMSCom.Close()
                AxMSCom.BaudRate = newBaudRate
                AxMSCom.Open()
            End If
        End Sub

        ''' <summary>
        ''' Sends the PC mode command for the given port with a 2000 ms wait and reads the reply
        ''' from TmpStr. A failure or a reply shorter than 5 characters leads to one retry at the
        ''' other baud rate, and a second failure closes the port. On success it sets ValidPort and
        ''' Connected, and picks StartCmd and EndCmd, ConnectionType and DevInfo(4) from the
        ''' character after the first "PC" in the reply.
        ''' </summary>
        Private Function Send_PCON_Command(ByVal port As String) As Boolean
            Dim specialMode As Boolean
            Dim position As Integer = 0
            Dim code As Integer = 0
            SendCommand(Commands.PC & " " & port & " " & Commands.MODE_ON, 2000, True, True)
            If ConnectFailure Or TmpStr.Length < 5 Then
                Baud_try()
                SendCommand(Commands.PC & " " & port & " " & Commands.MODE_ON, 2000, True, True)
                If ConnectFailure Or TmpStr.Length < 5 Then
                    If AxMSCom.IsOpen Then AxMSCom.Close()
                    Exit Function
                End If
            End If
            If Not ConnectFailure Then
                ValidPort = True
                ' Scans TmpStr one 1-based position at a time for "PC". The character code after
                ' it decides the mode, and the scan stops at the first match.
                While position < Len(TmpStr)
                    position += 1
                    code = Asc(Mid(TmpStr, position, 1))
                    If Mid(TmpStr, position, 2) = "PC" Then
                        code = Asc(Mid(TmpStr, position + 2, 1))
                        ' A code of 63 is treated as 0. Codes 0, 17 and 26 use the double
                        ' delimiters {{ and }}, and all others use single braces.
                        If code = 63 Then code = 0
                        If code = 0 Or code = 17 Or code = 26 Then
                            StartCmd = "{{"
                            EndCmd = "}}"
                        Else
                            StartCmd = "{"
                            EndCmd = "}"
                            ' Codes 32 to 35 and 42 to 47 set specialMode and a ConnectionType.
                            ' Codes 46 and 47 also set BootLoad, and 47 switches back to double
                            ' delimiters.
                            If code = 32 Or code = 42 Then
                                specialMode = True
                                TestVer = 1
                                ConnectionType = MBConnectionType.TestSounds
                            ElseIf code = 33 Or code = 43 Or code = 46 Or code = 47 Then
                                specialMode = True
                                If code = 33 Or code = 43 Then
                                    ConnectionType = MBConnectionType.TestSoftware
                                Else
                                    ConnectionType = MBConnectionType.Bload
                                End If
                                If code = 46 Or code = 47 Then
                                    BootLoad = True
                                    If code = 47 Then
                                        StartCmd = "{{"
                                        EndCmd = "}}"
                                    End If
                                End If
                            ElseIf code = 34 Or code = 44 Then
                                specialMode = True
                                ConnectionType = MBConnectionType.ProgramSoftware
                            ElseIf code = 35 Or code = 45 Then
                                specialMode = True
                                TestVer = 2
                                ConnectionType = MBConnectionType.ProgramSounds
                            End If
                            ' MB25C is set only for a special code above 40: for example, 44 gives
                            ' True and 34 gives False.
                            MB25C = specialMode And code > 40
                        End If
                        ' Code 17 sets TaiwanSpecial and stores 1 in DevInfo(4); any other code is
                        ' stored as it is.
                        If code = 17 Then
                            TaiwanSpecial = True
                            DevInfo(4) = 1
                        Else
                            TaiwanSpecial = False
                            DevInfo(4) = CShort(code)
                        End If
                        ' With Polish selected, DevInfo(4) becomes 1 for code 10 and 0 for
                        ' anything else.
                        If ValidLanguage = Constants.PolishLanguage Then
                            If DevInfo(4) = 10 Then
                                DevInfo(4) = 1
                            Else
                                DevInfo(4) = 0
                            End If
                        End If
                        Exit While
                    End If
                End While
                ' Connected becomes 1 even when the reply has no "PC"; the delimiters and
                ' DevInfo(4) then keep their earlier values.
                Connected = 1
            End If
        End Function
    End Class
