' Connects the terminal form to the device or the mimic over the AxMSCom serial port, disconnects
' it, and opens the help file. MnuMBConnect_Click gets port settings through AskForPort and asks
' for confirmation. It then calls DevConnection, which tries up to four port names through
' DevDetective. Each probe rewrites shared form state (Connected, ConnectionType, BootVersion,
' MBOk, MBPort, MBNewVersion), and the click handler reads that state to choose between a
' boot/test layout and a normal terminal layout. Disconnection runs in a fixed order:
' MnuMBDisconnect_Click checks the port, then Do_mbDisconnect sends its mode-off commands while
' the port is still open, and only then resets the UI and closes the port.
Imports MB_Comm.Utils
Imports Microsoft.Win32

Partial Friend Class FrmTerminal
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Probes one port name and returns True only if Connected ends above zero. This method only
	''' resets Connected, so success depends on it being raised while the commands below are
	''' handled.
	''' </summary>
	Private Function DevDetective(ByVal port As String) As Boolean
		
		' Only "usb", "s1" and "s2" are treated as the newer protocol. For example, "cs" makes
		' this False, so the MODE_ON and "abc" handshake below runs first.
		MBNewVersion = (port = "usb") Or (port = "s1") Or (port = "s2")
		
		Connected = 0
		BootLoad = False
		MB25C = False
		
		' The physical port is opened only when mbEmulatorMode is 0. If opening throws, the probe
		' fails at once with ConnectionType set to No.
		If mbEmulatorMode = 0 Then
			If Not AxMSCom.IsOpen Then
				Try
					AxMSCom.Open()
				Catch
					ConnectionType = MBConnectionType.No
					DevDetective = False
					Exit Function
				End Try
			End If
		End If
		
		WaitCmd = True
		
		' The older protocol needs mode on and embossing off, then a test string. MBOk is cleared
		' first, so the probe passes only if MBOk turns True during the 1000 ms wait while MBTest
		' is set.
		If Not MBNewVersion Then
			SendCommand(port & " " & Commands.MODE_ON, 0, False, True)
			' The port is closed before leaving so that the next candidate in DevConnection can
			' open it again.
			If ConnectFailure Then
				If AxMSCom.IsOpen Then AxMSCom.Close()
				GoTo LabelExit
			End If
			SendCommand(Commands.EMBOSSING_OFF, 0, False, True)
			MBTest = True
			MBOk = False
			SendCommand("abc" & vbCr & vbCr, 1000, True, False)
			MBTest = False
			
			If Not MBOk Then
				If AxMSCom.IsOpen Then AxMSCom.Close()
				GoTo LabelExit
			End If
		End If
		
		' Both protocols end with this call. The older one reaches it only after its handshake
		' succeeded.
		Send_PCON_Command(port)
		
LabelExit: 
		
		DevDetective = (Connected > 0)
		
		If DevDetective Then
			' If nothing set a more specific type during the probe, a successful probe counts as a
			' Normal connection.
			If ConnectionType = MBConnectionType.No Then ConnectionType = MBConnectionType.Normal
			' Five connection types (the two test types, the two programming types and Bload)
			' count as boot mode. Later menu layout and disconnect behaviour depend on this flag.
			BootVersion = (ConnectionType = MBConnectionType.TestSounds Or ConnectionType = MBConnectionType.TestSoftware Or ConnectionType = MBConnectionType.ProgramSoftware Or ConnectionType = MBConnectionType.ProgramSounds Or ConnectionType = MBConnectionType.Bload)
			' RepAllCmd runs only for newer-protocol devices that are not in boot mode.
			If (MBNewVersion And Not BootVersion) Then
				RepAllCmd()
			End If
			
			MBOk = True
			' The port that answered is stored, so DevConnection tries it first on the next
			' connect.
			MBPort = port
		Else
			ConnectionType = MBConnectionType.No
		End If
		
	End Function
	
	''' <summary>
	''' Tries candidate ports in order until DevDetective succeeds: MBPort, then the other port of
	''' the same family, then both ports of the other family. For example, newer protocol with
	''' MBPort "s1" tries s1, s2, cs, ss, and older protocol with MBPort "cs" tries cs, ss, s1, s2.
	''' </summary>
	Private Sub DevConnection()
		
		Dim olddev As Boolean
		Dim devstd1 As String
		Dim devstd2 As String
		Dim dev1 As String
		
		Connected = 0
		
		' Each DevDetective call overwrites MBNewVersion, so the value from before probing is kept
		' and restored only when every candidate fails.
		olddev = MBNewVersion
		If MBNewVersion Then
			' When AccessibleName is "usb", the first try is "usb" and dev1 becomes "s1", because
			' MBPort is not "s1".
			If Me.AccessibleName = "usb" Then MBPort = "usb"
			dev1 = If(MBPort = "s1", "s2", "s1")
			' Emulator mode 1 gives the order s2, s1, cs, ss. Mode 2 tries s2 twice before cs and
			' ss.
			If mbEmulatorMode = 1 Then
				dev1 = "s1"
				MBPort = "s2"
			ElseIf mbEmulatorMode = 2 Then
				dev1 = "s2"
				MBPort = "s2"
			End If
			devstd1 = "cs"
			devstd2 = "ss"
		Else
			dev1 = If(MBPort = "cs", "ss", "cs")
			devstd1 = "s1"
			devstd2 = "s2"
		End If
		
		' The wait form stays up during probing. This method closes it on total failure, and the
		' caller hides or closes it otherwise.
		With FrmWait.DefInstance
			.WaitImage.Visible = True
			.MessageLabel.Text = My.Resources.Strings.WaitForDetectingDevicePortAlert
			.Show(Me)
		End With
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		ValidPort = False
		TestVer = 0
		
		' The nested calls stop at the first candidate that succeeds, so later candidates are
		' never probed after a hit.
		If (Not DevDetective(MBPort)) Then
			If (Not DevDetective(dev1)) Then
				If (Not DevDetective(devstd1)) Then
					If (Not DevDetective(devstd2)) Then
						' After all four candidates fail, MBOpen is cleared and the failure
						' message is shown here. The caller sees Connected = 0 and just tidies up.
						MBOpen = False
						MBNewVersion = olddev
						FrmWait.DefInstance.Close()
						System.Windows.Forms.MessageBox.Show(Me, My.Resources.Strings.ConnectionFailedAlert, My.Resources.Strings.DeviceConnection, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
						Me.MaximizeBox = False
					End If
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' Builds the path from the application folder, the language number and MBCommHelp.chm. For
	''' example, language 3 gives "...\Languages\3\MBCommHelp.chm". Returns False if the file is
	''' missing or Process.Start throws.
	''' </summary>
	Private Function LaunchNewHelpFile(ByVal language As Integer) As Boolean
		
		Dim help_file_path As String = My.Application.Info.DirectoryPath
		
		help_file_path += $"\Languages\{language}" + "\MBCommHelp.chm"
		
		If (Not System.IO.File.Exists(help_file_path)) Then
			LaunchNewHelpFile = False
			
		Else
			Try
				Dim openhelp As System.Diagnostics.Process
				openhelp = Process.Start(help_file_path)
				LaunchNewHelpFile = True
			Catch
				LaunchNewHelpFile = False
			End Try
		End If
	End Function
	
    ''' <summary>
    ''' Tries in this order: the .chm for the interface language, then that language's .hlp through
    ''' the winhlp32.exe in the application folder, then the English .chm. If the .hlp exists, the
    ''' English fallback is never tried.
    ''' </summary>
    Public Sub MnuHelpTopics_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles MnuHelpTopics.Click
		
		Dim cmdline As String

        Dim taskid As Integer

        If (LaunchNewHelpFile(InterfaceLanguage)) Then Exit Sub
		
		Dim filename As String = $"{My.Application.Info.DirectoryPath}\Languages\{InterfaceLanguage}\MBCommHelp.hlp"
		
		If (Not System.IO.File.Exists(filename)) Then
			If (Not LaunchNewHelpFile(Constants.LanguageCodeEnglish)) Then Exit Sub
			
		Else
			cmdline = $"""{My.Application.Info.DirectoryPath}\winhlp32.exe"" ""{filename}"""
			
			' With the wait argument set to True, Shell blocks this handler until the help viewer
			' exits.
			taskid = Shell(cmdline, vbNormalFocus, True)
		End If
	End Sub
	
	''' <summary>
	''' Fills pparams through ByRef and returns False only when the dialog is cancelled. On the
	''' InternetMBComm path, no dialog is shown and the emulator USB selection is written straight
	''' into pparams. The dialog is disposed on every path.
	''' </summary>
	Private Function AskForPort(ByRef pparams As PortParameters, enable_settings As Boolean, Optional calledFromInternetMBComm As Boolean = False) As Boolean
		Dim dialog = New PortSelect()

		If calledFromInternetMBComm Then
			dialog.SetSelectedTextToEmulatorUSB(pparams)
			dialog.Dispose()
			Return True
		End If

		dialog.SettingsButtonEnabled = enable_settings
		If dialog.ShowDialog(Me, pparams) = Windows.Forms.DialogResult.Cancel Then
				dialog.Dispose()
				Return False 
		End If

		dialog.Dispose()
		Return True
	End Function

	''' <summary>
	''' Returns True only when the user confirms with OK. The dialog is disposed before returning
	''' either way.
	''' </summary>
	Private Function ShowCheckDialogBeforeConnection() As Boolean
		Dim d = New FrmCheck With {.Text = My.Resources.Strings.DeviceConnection}
		
		d.AlertText.Text = My.Resources.Strings.CheckDeviceAlert
		d.ConfirmButton.Text = My.Resources.Strings.ContinueText
		d.CancellButton.Text = My.Resources.Strings.Cancel

		Dim result As Boolean = d.ShowDialog(Me) = Windows.Forms.DialogResult.OK
		d.Dispose()
		d = Nothing
		Return result
	End Function

	''' <summary>
	''' Because of On Error Resume Next, any exception in this handler moves on to the next
	''' statement instead of stopping the connect sequence.
	''' </summary>
	Public Sub MnuMBConnect_Click(eventSender As System.Object, eventArgs As System.EventArgs,
								  Optional calledFromInternetMBComm As Boolean = False) Handles MnuMBConnect.Click
		On Error Resume Next

		Dim result As String

		Dim pp As PortParameters = New PortParameters With {.PortName = MBUtils.Options.Caltelio.Port.Name,
															 .BaudRate = MBUtils.Options.Caltelio.Port.BaudRate}
		' A stored baud rate of 0 means none was saved, so 115200 is used.
		If pp.BaudRate = 0 Then
			pp.BaudRate = 115200
		End If

		'do not display the dialog if called from InternetMBComm
		If (Not AskForPort(pp, True, calledFromInternetMBComm)) Then Exit Sub

		' The chosen name and rate are saved to the options and applied to AxMSCom before any
		' probe, so DevDetective opens the port with them.
		MBUtils.Options.Caltelio.Port.Name = pp.PortName
		MBUtils.Options.Caltelio.Port.BaudRate = pp.BaudRate
		AxMSCom.PortName = pp.PortName
		AxMSCom.BaudRate = pp.BaudRate
		pp = Nothing

		' Cleared so that the firmware check below sees only a value set during this connection.
		mbFirmwareVersionMain = 0
		isBluetoothSupported = False

		If Not ShowCheckDialogBeforeConnection() Then
			Exit Sub
		End If

		DirRet = 0

		' MBOpen is set just before it is tested, so the block below is always entered.
		MBOpen = True
		
		If MBOpen Then
			DevConnection()
			' Connected = 0 means every candidate failed. DevConnection has already shown the
			' failure message and closed the wait form.
			If Connected = 0 Then
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				FrmWait.DefInstance.Close()
				Exit Sub
			End If

			MBUtils.Options.Caltelio.Port.BaudRate = AxMSCom.BaudRate

			If MBOk Then
				
				VerStr = ""
				V803 = False
				V805 = False
				
				TxtTerm.Text = ""
				
				TxtTerm.SelectionStart = 0
				
				' The version query runs for non-boot connections and for the ProgramSoftware boot
				' type.
				If Not BootVersion Or ConnectionType = MBConnectionType.ProgramSoftware Then
					VerCmd()
				End If

				' The build number is queried only when the firmware main version is 90 or more on
				' a Normal connection. One trailing "b" is dropped from the reply, so "1234b"
				' becomes 1234. A non-numeric reply leaves mbFirmwareBuild unchanged.
				If (mbFirmwareVersionMain >= 90) And (ConnectionType = MBConnectionType.Normal) Then
					SendCommand(Commands.BUILD, 2000, True, True)
					If TmpStr.Length <> 0 Then
						If TmpStr(TmpStr.Length - 1) = "b" Then
							TmpStr = TmpStr.SubStr(0, TmpStr.Length - 1)
						End If
						If IsNumeric(TmpStr) Then mbFirmwareBuild = System.Convert.ToUInt32(TmpStr)
					End If
				End If

				' Older-protocol devices get BLIT_ON only when Option2 is positive, and the mimic
				' menu becomes available. Newer ones show the embosser as on.
				If Not MBNewVersion Then
					If (Option2 > 0) Then SendCommand(Commands.BLIT_ON, 0, False, True)
					
					EmbosserStatusLabel.Enabled = True
					EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOff
					EmbosserStatusLabel.Enabled = False
					
					MnuMimicConnect.Enabled = True
					MnuMimicDisconnect.Enabled = False
				Else
					EmbosserStatusLabel.Enabled = True
					EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOn
					EmbosserStatusLabel.Enabled = False
				End If
				
				MnuHelpTopics.Enabled = Not(BootVersion)
				
				If Not BootVersion Then SendCommand(Commands.NETWORK_ON, 0, False, True)
				
				' The caption is chosen by whether offset equals 18000.
				Me.Text = If(offset = 18000, My.Resources.Strings.MBCommVersion, My.Resources.Strings.AppTitleDeviceConnected)
				
				MnuMBConnect.Enabled = False
				
				ConnectViaInternet.Enabled = False
				' The disconnect item that gets enabled matches the way the connection was
				' started.
				If calledFromInternetMBComm Then
					MnuMBInternetDisconnect.Enabled = True
				Else
					MnuMBDisconnect.Enabled = True
				End If
				
				MnuPortSettings.Text = My.Resources.Strings.CommunicationPortSettings
				MnuMimicConnect.Text = My.Resources.Strings.EmbosserOn
				MnuMimicDisconnect.Text = My.Resources.Strings.EmbosserOff
				
				ToolTip1.SetToolTip(ImgConnected0(1), My.Resources.Strings.TogglesEmbosserHint)
				ToolTip1.SetToolTip(ImgNotConnected0(1), My.Resources.Strings.TogglesEmbosserHint)
				
				' In boot or test mode on a newer device, the file and terminal features are
				' hidden and only the upgrade action stays. TestVer picks the labels: 2, for
				' example, gives the sound-library upgrade text but the boot-version status text,
				' because only 1 gives the test text.
				If (MBNewVersion And BootVersion) Then 
						EmbosserStatusLabel.Visible = False
					
						Frame0(1).Visible = False
						MnuMimicConnect.Enabled = False
					
						MnuUpgradeMB.Enabled = True
					
						MnuReceiveFile.Enabled = False
					
						MnuPortSettings.Visible = (Not(BootLoad))
					
						MnuUpgradeMB.Text = If(TestVer > 0, My.Resources.Strings.UpgradeSoundLibraryDots, My.Resources.Strings.UpgradeDeviceSoftwareDots)
					
						MnuDisplayFile.Visible = False
					
						MnuEmbossFile.Visible = False
					
						MnuChatMode.Visible = False
					
						MainToolbar.Buttons.Item("UpgradeMBSoftware").ToolTipText = If(TestVer > 0, My.Resources.Strings.UpgradeSoundLibraryDots, My.Resources.Strings.UpgradeDeviceSoftwareShortDots)
					
						MainToolbar.Buttons.Item("OpenLogFile").Visible = False
					
						MainToolbar.Buttons.Item("UpgradeMBSoftware").Visible = True
					
						MainToolbar.Buttons.Item("UpgradeMBSoftware").Enabled = True
					
						MainToolbar.Buttons.Item("sepBar3").Visible = False
					
						MainToolbar.Buttons.Item("sepBar4").Visible = False
					
						MainToolbar.Buttons.Item("buttonDisplayFile").Visible = False
					
						MainToolbar.Buttons.Item("Directory").Visible = False
					
						MainToolbar.Buttons.Item("SaveFile").Visible = False
					
						MainToolbar.Buttons.Item("EmbossFile").Visible = False
					
						MainToolbar.Buttons.Item("TransmitTextFile").Visible = False
					
						result = If(TestVer = 1, My.Resources.Strings.DeviceTestVersionShort, My.Resources.Strings.DeviceBootVersion)
					
					Else
						' For a normal connection, the file, emboss and chat features are enabled
						' with chat mode off and echo on. The status text comes from ComRout, and
						' the device is then sent MODE_OFF for its port.
						MnuReceiveFile.Text = My.Resources.Strings.SaveFileFromDeviceDots
					
						MainToolbar.Buttons.Item("OpenLogFile").ToolTipText = My.Resources.Strings.SaveFileFromDevice
					
						MnuDisplayFile.Visible = True
					
						MnuEmbossFile.Visible = True
					
						MnuChatMode.Visible = True
					
						MnuSendText.Enabled = True
					
						MnuEmbossFile.Enabled = True

						MnuMBMemory.Enabled = True

						MnuChatMode.Enabled = True
					
						MnuChatMode.Checked = False
					
						MnuPortSettings.Visible = False
					
						Echo = True
					
						SbrStatus.Panels.Item(0).Text = My.Resources.Strings.ChatModeOff
					
						MainToolbar.Buttons.Item("Directory").Visible = True
					
						MainToolbar.Buttons.Item("TransmitTextFile").Visible = True
					
						MnuReceiveFile.Enabled = True
					
						MnuDisplayFile.Visible = True
					
						MnuDisplayFile.Enabled = True
					
						MainToolbar.Buttons.Item("OpenLogFile").Visible = True
					
						MainToolbar.Buttons.Item("buttonDisplayFile").Visible = True
					
						MainToolbar.Buttons.Item("EmbossFile").Visible = True
					
						MainToolbar.Buttons.Item("SaveFile").Visible = True

						EnableButtons()
					
						result = ComRout()
					
						SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
				End If
					
				' result holds either the boot/test label or the ComRout reply, depending on the
				' branch above.
				Settings.Text = result
					
				Settings.ToolTipText = My.Resources.Strings.SoftwareVersion
					
				CaltelioStatusLabel.Enabled = True
					
				CaltelioStatusLabel.Text = My.Resources.Strings.DeviceConnected
					
				ArrangeStatusLabels()
					
				isConnectedNetworkMB = True
					
				CaltelioStatusLabel.Enabled = False
					
				ImgConnected0(0).BringToFront()
					
				SbrStatus.Visible = True
					
				ScreenSaved = False
					
				MaximizeBox = True

				StartTiming()
				

				' Korean uses Batang 19. Sri Lanka language uses AMILA_SP 14 only when
				' BrlFontInstalled is set. Every other language keeps the current font.
				If ValidLanguage = Constants.KoreanLanguage Then TxtTerm.Font = New System.Drawing.Font("Batang", 19, FontStyle.Regular) : GoTo LabelEndFontChange
				If ValidLanguage <> Constants.SriLankaLanguage Then GoTo LabelEndFontChange
				If Not BrlFontInstalled Then GoTo LabelEndFontChange
				TxtTerm.Font = New System.Drawing.Font("AMILA_SP", 14, FontStyle.Regular)
				
LabelEndFontChange: 
			Else
				' Reached when a port answered but MBOk is False. Any partial connection state is
				' reset before the alert.
				MBOpen = False
				If Connected > 0 Then
					CaltelioStatusLabel.Enabled = True
					CaltelioStatusLabel.Text = My.Resources.Strings.DeviceDisconnected
					ArrangeStatusLabels()
					CaltelioStatusLabel.Enabled = False
					ImgNotConnected0(0).BringToFront()
					Connected = 0
				End If

				alertResponse = MsgBox(My.Resources.Strings.ConnectionFailedAlert, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, My.Resources.Strings.DeviceConnection)
			End If

		' This runs on both the success path and the MBOk failure path. The Connected = 0 path has
		' already reset the cursor and wait form before exiting.
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		FrmWait.DefInstance.Hide()
		End If
	End Sub
	
	''' <summary>
	''' When port_error is True, no commands are sent because the port is unusable, but the UI reset
	''' and port close still run. Newer devices in boot mode only clear BootVersion and skip
	''' NETWORK_OFF. Both protocols finish with a PC mode-off command.
	''' </summary>
	Private Sub Do_mbDisconnect(ByVal port_error As Boolean)
		
		If (Not port_error) Then
			If MBNewVersion Then
				If BootVersion Then
					BootVersion = False
				Else
					SendCommand(Commands.NETWORK_OFF, 0, False, True)
				End If
				
				SendCommand(Commands.PC & " " & MBPort & " " & Commands.MODE_OFF, 1000, True, True)
			Else
				SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
				SendCommand(Commands.EMBOSSING_ON, 0, False, True)
				
				SendCommand(Commands.NETWORK_OFF, 0, False, True)
                    SendCommand(Commands.PC & " " & Commands.MODE_OFF, 0, False, True)
			End If
		End If
		
		ConnectViaInternet.Enabled = True
		
		MnuMBInternetDisconnect.Enabled = False
		
		MnuMBConnect.Enabled = True
		
		MnuMBDisconnect.Enabled = False
		
		MnuMBMemory.Enabled = False
		
		MainToolbar.Buttons.Item("Directory").Enabled = False
		MnuSendText.Enabled = False
		MnuEmbossFile.Enabled = False
		MainToolbar.Buttons.Item("EmbossFile").Enabled = False
		
		MainToolbar.Buttons.Item("TransmitTextFile").Enabled = False
		MnuChatMode.Enabled = False
		MnuChatMode.Checked = False
		
		MnuUpgradeMB.Enabled = False
		MainToolbar.Buttons.Item("UpgradeMBSoftware").Enabled = False
		
		MnuReceiveFile.Enabled = False
		MnuDisplayFile.Enabled = False
		MainToolbar.Buttons.Item("OpenLogFile").Enabled = False
		MainToolbar.Buttons.Item("buttonDisplayFile").Enabled = False
		
		MBOpen = False

        If Not embOff Then EmbOpen()

		VerStr = ""
		V803 = False
		V805 = False
		
		CaltelioStatusLabel.Enabled = True
		CaltelioStatusLabel.Text = My.Resources.Strings.DeviceDisconnected
		ArrangeStatusLabels()
		CaltelioStatusLabel.Enabled = False
		
		EmbosserStatusLabel.Enabled = True
		EmbosserStatusLabel.Text = My.Resources.Strings.MimicDisconnected
		ArrangeStatusLabels()
		EmbosserStatusLabel.Enabled = False
		
		EmbosserStatusLabel.Visible = True
		
		Frame0(1).Visible = True
		
		MnuMimicConnect.Enabled = True
		
		MnuMimicConnect.Text = My.Resources.Strings.ConnectMimic
		
		MnuMimicDisconnect.Text = My.Resources.Strings.DisconnectMimic
		ToolTip1.SetToolTip(ImgNotConnected0(1), My.Resources.Strings.MimicConnected)
		ToolTip1.SetToolTip(ImgConnected0(1), My.Resources.Strings.MimicConnected)
		
		ImgNotConnected0(0).BringToFront()
		
		SbrStatus.Visible = False
		
		' Exceptions on close are swallowed so that the state reset below always finishes.
		If AxMSCom.IsOpen Then
			Try
				AxMSCom.Close()
			Catch e As Exception
			End Try
		End If
		
		' Connected and ConnectionType are cleared last, after everything above has run.
		Connected = 0
        ConnectionType = MBConnectionType.No
    End Sub
	
    ''' <summary>
    ''' Offers to save the screen only when Clear Screen is enabled, the device is not in boot mode,
    ''' and the screen is unsaved. ignoreCancelButton removes the Cancel choice. If the user picks
    ''' Yes but cancels the save, the disconnect is abandoned.
    ''' </summary>
    Public Sub MnuMBDisconnect_Click(eventSender As System.Object, eventArgs As System.EventArgs,
									Optional ignoreCancelButton As Boolean = False) Handles MnuMBDisconnect.Click

		Dim response As Short
		If MnuClearScreen.Enabled And Not BootVersion And Not ScreenSaved Then
			If ignoreCancelButton = True Then
				response = MsgBox(My.Resources.Strings.SaveDisplayQuestion, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Strings.DisconnectDevice)
			Else
				response = MsgBox(My.Resources.Strings.SaveDisplayQuestion, MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, My.Resources.Strings.DisconnectDevice)
			End If
			If response = MsgBoxResult.Cancel Then Exit Sub
			If response = MsgBoxResult.Yes Then
				SaveScreenClicked(MnuSaveScreen, New EventArgs())
				If alertResponse = Windows.Forms.DialogResult.Cancel Then Exit Sub
			End If
		End If
		
		ScreenSaved = True
		' Chat mode is switched off through its own click handler before the link is torn down.
		If MnuChatMode.Checked Then
			MnuChatMode_Click(eventSender, eventArgs)
		End If
		
		Dim port_error As Boolean = False
		
		' Discarding the output buffer doubles as a port check. If it throws, port_error makes
		' Do_mbDisconnect skip all commands to the device.
		If AxMSCom.IsOpen Then
			Try
				AxMSCom.DiscardOutBuffer()
			Catch e As Exception
				port_error = True
			End Try
		End If
		
		CloseNetworkAdapter()
		
		Do_mbDisconnect(port_error)
		
		If AxMSCom.IsOpen Then
			Try
				AxMSCom.Close()
			Catch e As Exception
			End Try
		End If
		
		StartCmd = "{{"
		EndCmd = "}}"
		
		Connected = 0
		
		MnuHelpTopics.Enabled = True
		
		Me.Text = GetDefaultCaption()
		TxtTerm.Text = ""
		
		Me.MaximizeBox = False
		
		SbrStatus.Visible = False
		
		BufferSize = 0
		
		MnuPortSettings.Visible = False
		
	End Sub
	
    ''' <summary>
    ''' MBManagement is set only for the duration of the directory call. Afterwards, the device is
    ''' sent MODE_OFF only when Echo is set.
    ''' </summary>
    Public Sub MBMemoryClicked(eventSender As System.Object, eventArgs As System.EventArgs) Handles MnuMBMemory.Click
		
		MBManagement = True
		
		MnuMBDirectory_Click()
		
		MBManagement = False
		
		If Echo Then SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
		
		TxtTerm.Focus()
	End Sub
	
	''' <summary>
	''' Saves the mimic port name as the "Port" value of a key under the current user's registry
	''' hive, creating the key if needed.
	''' </summary>
	Private Sub SaveMimicPort(ByVal portname As String)
		Dim key = Registry.CurrentUser.CreateSubKey("Software\MB-Comm\Mimic")
		key.SetValue("Port", portname)
		key.Close()
	End Sub

	''' <summary>
	''' Returns Nothing when the key does not exist.
	''' </summary>
	Private Function ReadMimicPortFromRegistry() As String
		Dim key = Registry.CurrentUser.OpenSubKey("Software\MB-Comm\Mimic")
		If key Is Nothing Then
			Return Nothing
		End If

		Dim port As String = key.GetValue("Port").ToString()
		key.Close()
		Return port
	End Function

	''' <summary>
	''' Mimic ports always use 9600 baud, and the settings button is hidden in the port dialog. The
	''' result is True only if this call opens the port and SendChar succeeds; if the port was
	''' already open, it stays False. A failed attempt sets DirRet to 1, while the early cancel
	''' returns leave DirRet as it was.
	''' </summary>
	Private Function Mimic_connected() As Boolean
		Dim pp = New PortParameters With {.PortName = MBUtils.Options.Mimic.PortName}
		If Not AskForPort(pp, False, False) Then
			Return False
		End If

		MBUtils.Options.Mimic.PortName = pp.PortName
		AxMSCom.PortName = pp.PortName
		AxMSCom.BaudRate = 9600
		pp = Nothing


		With FrmCheck.DefInstance
			.Text = My.Resources.Strings.MimicConnection
			.AlertText.Text = My.Resources.Strings.CheckMimicAlert
			.ConfirmButton.Text = My.Resources.Strings.ContinueText
			.CancellButton.Text = My.Resources.Strings.Cancel
		End With

		If FrmCheck.DefInstance.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
			Return False
		End If

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		System.Windows.Forms.Application.DoEvents()

		Dim Result As Boolean = False
		
		If Not AxMSCom.IsOpen Then
			Try
				AxMSCom.Open()
				ValidPort = True
				' If the first character cannot be sent, the port is closed so that a later
				' attempt can reopen it.
				If (Not SendChar(Chr(3))) Then
					ValidPort = False
					If AxMSCom.IsOpen Then
						AxMSCom.Close()
					End If
				Else
					Result = True
				End If
			Catch e As Exception
				Result = False
			End Try
		End If
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		If Not Result Then DirRet = 1
		
		Mimic_connected = Result
	End Function
	
    Public Sub MnuMimicConnect_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles MnuMimicConnect.Click
		
		' While the device is connected, this item delegates to the connected-image click handler
		' instead of connecting the mimic.
		If MBOpen Then
			_imgConnected_1_Click(_imgConnected_1, New System.EventArgs())
			Exit Sub
		End If
		
		' The user's echo setting is kept for the disconnect to restore.
		OldEcho = Echo
		Echo = False
		' On success, the device-only menus and toolbar buttons are hidden and the terminal
		' becomes editable.
		If Mimic_connected Then 
				Me.Text = My.Resources.Strings.AppTitleMimicConnected
					
				Settings.Text = AxMSCom.Settings & " - " & AxMSCom.PortName
				
				Settings.ToolTipText = My.Resources.Strings.CommunicationPortSettings
					
				EmbosserStatusLabel.Enabled = True
					
				EmbosserStatusLabel.Text = My.Resources.Strings.MimicConnected
					
				EmbosserStatusLabel.Enabled = False
					
				ImgConnected0(1).BringToFront()
					
				mimicOn = True
					
				CaltelioStatusLabel.Visible = False
					
				Frame0(0).Visible = False
					
				TxtTerm.ReadOnly = False
					
				TxtTerm.Text = ""
					
				TxtTerm.SelectionStart = 0
					
				MnuMimicConnect.Enabled = False
					
				MnuMimicDisconnect.Enabled = True
					
				ConnectViaInternet.Enabled = False
				
				MnuMBConnect.Enabled = False
					
				Bar1.Visible = False
					
				MnuUpgradeMB.Visible = False
					
				MnuMBConnect.Visible = False
					
				MnuMBDisconnect.Visible = False
				
				MnuMBMemory.Visible = False
					
				MnuChatMode.Enabled = False
				
				MnuChatMode.Checked = False

				MnuEmbossFile.Visible = False
					
				SbrStatus.Panels.Item(0).Text = My.Resources.Strings.Settings & ":"
					
				MainToolbar.Buttons.Item("sepBar3").Visible = False
					
				MainToolbar.Buttons.Item("Directory").Visible = False
					
				MainToolbar.Buttons.Item("EmbossFile").Visible = False
					
				MainToolbar.Buttons.Item("UpgradeMBSoftware").Visible = False
					
				ToolTip1.SetToolTip(ImgNotConnected0(1), My.Resources.Strings.TogglesMimicHint)
				ToolTip1.SetToolTip(ImgConnected0(1), My.Resources.Strings.TogglesMimicHint)
				
				
				' At any rate other than 115200, echo is turned on and file send, receive and
				' display are enabled for the mimic. At 115200, only checkIgn is set.
				If AxMSCom.BaudRate <> 115200 Then
					Echo = True
					
					MnuReceiveFile.Text = My.Resources.Strings.SaveFileFromMimicDots
					
					MnuDisplayFile.Text = My.Resources.Strings.DisplayFileFromMimicDots
					
					MnuSendText.Text = My.Resources.Strings.SendTextFileToMimicDots
					
					MnuReceiveFile.Enabled = True
					
					MnuSendText.Enabled = True
					
					SbrStatus.Visible = True
					
					MainToolbar.Buttons.Item("OpenLogFile").Enabled = True
					
					MainToolbar.Buttons.Item("OpenLogFile").ToolTipText = My.Resources.Strings.SaveFileFromMimic
					
					MainToolbar.Buttons.Item("TransmitTextFile").ToolTipText = My.Resources.Strings.SendTextFileToMimic
					
					MainToolbar.Buttons.Item("TransmitTextFile").Enabled = True
					
					MainToolbar.Buttons.Item("buttonDisplayFile").ToolTipText = My.Resources.Strings.DisplayFileFromMimic
					
					ButtonDisplayFile.Enabled = True
					
					MnuDisplayFile.Enabled = True
				Else  
				checkIgn = True
				End If
				
				' The frame is placed 2.2 frame widths from the right edge, with the label just to
				' its left. For example, a client width of 800 and a frame width of 40 give 800 -
				' 88 = 712.
				Frame0(1).Left = Me.ClientRectangle.Width - Frame0(1).Width * 2.2
				
				EmbosserStatusLabel.Left = Frame0(1).Left - EmbosserStatusLabel.Width
				
				SbrStatus.Visible = True
				
				ScreenSaved = False
				
				MaximizeBox = True
				
				' For Korean, TestVer is set to 1 and the selection font is switched to Batang 19.
				If ValidLanguage = Constants.KoreanLanguage Then
					TestVer = 1
					TxtTerm.SelectionFont = New System.Drawing.Font("Batang", 19, FontStyle.Regular)
				End If
				
				StartTiming()
			Else 
				' A DirRet of 0 means no failed attempt was recorded, for example after a cancel,
				' so no alert is shown. A failed open or send shows the mimic failure alert.
				If DirRet = 0 Then
				Else
					alertResponse = System.Windows.Forms.MessageBox.Show(Me, My.Resources.Strings.ConnectionFailedMimicAlert, My.Resources.Strings.MimicConnection, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
				End If
			End If
	End Sub
End Class
