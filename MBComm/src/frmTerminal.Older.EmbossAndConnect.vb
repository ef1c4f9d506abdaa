' Handles file embossing, device connection and the help and about menus for the terminal form.
' Connecting starts in mnuMBConnect_Click, which asks for a port and a confirmation and then calls
' devConnection. devConnection tries up to four port names through devDetective, and devDetective
' hands a reply off to Send_PCON_Command. Send_PCON_Command parses the device reply to choose the
' command delimiters (StartCmd/EndCmd) and the ConnectionType, which then decide how the menus and
' toolbar are set up. Embossing streams a file in chunks to the port or the emulator, waiting
' after each chunk in WaitForAllDataSentOrCancel until the CancelSend flag or the port handshake
' lets it continue. The routines share form-level state such as Connected, MBPort, TmpStr,
' ConnectFailure, MBNewVersion and CancelSend, so the order in which they run matters.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Busy-waits until the port's output buffer is empty and the handshake line is asserted, or
	''' until CancelSend is True. Port "s1" checks CTS and every other port checks DSR. When
	''' ValidPort is False, allSent stays True, so the loop ends after one pass.
	''' </summary>
	Private Sub WaitForAllDataSentOrCancel()
		
		Dim allSent As Boolean
		Do 
			allSent = True
			
			' Pumping messages here lets other UI code run while waiting, including whatever sets
			' CancelSend. Without it the loop could spin forever when the handshake line never
			' comes up.
			System.Windows.Forms.Application.DoEvents()
			If ValidPort = True Then
				If MBPort <> "s1" Then
					allSent = allSent And (AxMSCom.BytesToWrite = 0) And AxMSCom.DsrHolding
				Else
					allSent = allSent And (AxMSCom.BytesToWrite = 0) And AxMSCom.CtsHolding
				End If
			End If
		Loop Until allSent Or (CancelSend = True)
	End Sub

	
	Public Sub mnuEmbossFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEmbossFile.Click
		 
		Const NumWords As Short = 28
		Dim DataSize, x As Short
		Dim LongData, Count, CountTot As Integer
		Dim OutBuffer() As Byte
		Dim Fname As String = vbNullString
        ' With Resume Next, failures do not throw. Errors are caught only by the Err.Number checks
        ' after the file open and after each write.
        On Error Resume Next

        If (GetFileToEmboss(Fname) = DialogResult.Cancel) Then
            Exit Sub
        End If

		Dim rdr As BinaryReader
        Dim fs As New FileStream(Fname, FileMode.Open, FileAccess.Read)
        ' A failed open leaves the menus and toolbar untouched, because this exit happens before
        ' anything is disabled.
        If Err.Number Then
            MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        rdr = New BinaryReader(fs)

		mnuEmbossFile.Enabled = False
        tbrToolbar.Buttons("EmbossFile").Enabled = False
        ' Runs the same handler as a click on imgNotConnected(1) before sending starts.
        If embOff Then
            imgNotConnected_Click(imgNotConnected(1), New System.EventArgs())
        End If

        ' The byte length sets both the size check below and the progress bar maximum.
        LongData = Convert.ToInt32(fs.Length)
		' Files longer than 16330 bytes get an "epd" command first, wrapped in whichever
		' delimiters detection selected.
		If LongData > 16330 Then
            SendCommand2(StartCmd & "epd" & EndCmd, 0, False)
		End If
		' Sets the bytes per write: 28 on a "usb" form with the reliable-transfer option off,
		' otherwise 1. For example, a 100-byte file in 28-byte mode is read as 28, 28, 28 and then
		' 16, because ReadBytes returns what is left at the end.
		If (Me.AccessibleName = "usb") And MBUtils.Options.Caltelio.Port.USBReliableTransfer = False Then
			DataSize = NumWords
		Else
			DataSize = 1
		End If
		' Closing and reopening the real port, which is skipped in emulator mode, resets it before
		' the transfer.
		If validPort Then
			If (mbEmulatorMode = 0) Then
				AxMSCom.Close()
				AxMSCom.Open()
			End If
		End If
        ' Both the send loop and WaitForAllDataSentOrCancel stop once CancelSend becomes True, so
        ' it must be cleared before sending starts.
        CancelSend = False
        tbrToolbar.Buttons("OpenLogFile").Enabled = False
        tbrToolbar.Buttons("buttonDisplayFile").Enabled = False
        tbrToolbar.Buttons("TransmitTextFile").Enabled = False
        tbrToolbar.Buttons("Directory").Enabled = False
        If mnuClearScreen.Enabled = True Then tbrToolbar.Buttons("SaveFile").Enabled = False
		StartSending = True
        frmCancelSend.DefInstance.Text = LoadString(89)
        frmCancelSend.DefInstance.Command1.Text = LoadString(26)
        frmCancelSend.DefInstance.Label1.Text = LoadString(119) & Fname
        frmCancelSend.DefInstance.Label2.Text = LoadString(120)
        frmCancelSend.DefInstance.ProgressBar1.Maximum = LongData
        frmCancelSend.DefInstance.ProgressBar1.Value = 1
        frmCancelSend.DefInstance.Show(Me)

        DoProcessShow = True
		
		If validPort Then
			' Drops DTR and raises it again before the first chunk is written.
			AxMSCom.DtrEnable = 0
			AxMSCom.DtrEnable = 1
		End If

		StartTiming()

		SCount = 0
		
		Count = 0
		' Each pass reports the current position, reads one chunk, passes it to scan_screen_string
		' and then writes it.
		Do Until (fs.Position >= fs.Length) Or CancelSend
            frmCancelSend.DefInstance.Label3.Text = fs.Position.ToString
            frmCancelSend.DefInstance.ProgressBar1.Value = Convert.ToInt32(fs.Position)
			If (DataSize > 0) Then
				OutBuffer = rdr.ReadBytes(DataSize)
			Else
				Exit Do
			End If
			scan_screen_string(OutBuffer)

			' In emulator mode the chunk goes to WriteToEmulator and the handshake wait below is
			' skipped.
			If mbEmulatorMode > 0 Then
				WriteToEmulator(OutBuffer, 0, OutBuffer.Length)
			Else
                Trace.WriteLine(String.Format("AxMSCom.Write(...,...,{0:d}) - 1", OutBuffer.Length))
                AxMSCom.Write(OutBuffer, 0, OutBuffer.Length)
			End If

			' A write error shows its message and leaves the loop, but the cleanup after the loop
			' still runs and re-enables the controls.
			If Err.Number Then
				MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
				Exit Do
			End If
			If (mbEmulatorMode = 0) Then
				WaitForAllDataSentOrCancel()
			End If
            ' When both CancelSend and ProFinished are set, the handler closes the file and the
            ' form and returns at once, skipping the control restore below.
            If CancelSend And ProFinished Then
                fs.Close()
                Me.Close()
                Exit Sub
            End If
		Loop 
		' Marks the transfer as ended whether the loop stopped at end of file, on cancel or on an
		' error.
		CancelSend = True
		
		frmCancelSend.DefInstance.Label3.Text = Str(SCount)
        frmCancelSend.DefInstance.Close()
        DoProcessShow = False
        fs.Close()
        ' Resets the send-related fields and restores the menu and toolbar items disabled before
        ' the transfer, in the same order.
        hSend = 0
		mnuEmbossFile.Enabled = True
        tbrToolbar.Buttons("EmbossFile").Enabled = True
        tbrToolbar.Buttons("OpenLogFile").Enabled = True
        tbrToolbar.Buttons("buttonDisplayFile").Enabled = True
        tbrToolbar.Buttons("TransmitTextFile").Enabled = True
        tbrToolbar.Buttons("Directory").Enabled = True
        If mnuClearScreen.Enabled = True Then tbrToolbar.Buttons("SaveFile").Enabled = True
		StartSending = False
		DirRet = 0
	End Sub
	
	Public Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
		Me.Close()
	End Sub
	
	Public Sub mnuHelpAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Click
        ' The version text has a leading space and looks like " 2.5.310", built from Major, Minor
        ' and Build. It is placed between resource strings 121 and 122.
        Dim VerStr As String = String.Format(" {0}.{1}.{2}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
		Dim Date1, message As String
		Dim answer As Short
        message = LoadString(121)
        message = message & VerStr & vbCrLf
        message = message & LoadString(122)
        answer = MsgBox(message, MsgBoxStyle.Information)
    End Sub
    ''' <summary>
    ''' Works only while Connected &gt; 0. After the modal directory view closes, an older device
    ''' with embossing still on is handled by DirRet. A DirRet of 0 sends "em on", and 2 switches
    ''' the display to the not-connected state and sets embOff.
    ''' </summary>
    Private Sub mnuMBDirectory_Click()
        If Connected > 0 Then
            MBDirView.DefInstance.ShowDialog()
            If MBNewVersion Or embOff Then
            Else
                If DirRet = 0 Then
                    SendCommand2(StartCmd & "em on" & EndCmd, 0, False)
                Else
                    If DirRet = 2 Then
                        Text1.Enabled = True
                        Text1.Text = LoadString(110)
                        Text1.Enabled = False
                        mnuMimicConnect.Enabled = True
                        mnuMimicDisconnect.Enabled = False
                        imgNotConnected(1).BringToFront()
                        embOff = True
                    End If
                End If
            End If
        Else
            ret = MsgBox(LoadString(124), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, LoadString(70))
        End If
    End Sub

    Private Function COMSettings() As String
        ' Produces a settings string such as "9600,n,8,1": the current baud rate, no parity, 8
        ' data bits and 1 stop bit.
        COMSettings = AxMSCom.BaudRate & ",n,8,1"
    End Function
    ''' <summary>
    ''' Flips the rate between 9600 and 115200: 9600 becomes 115200 and any other rate becomes 9600.
    ''' The change is applied only to an open port, which is closed and reopened around the change
    ''' after pending output is discarded.
    ''' </summary>
    Private Sub Baud_try()
        Dim BaudTry As Integer
        If AxMSCom.BaudRate = 9600 Then
            BaudTry = 115200
        Else
            BaudTry = 9600
        End If
        If AxMSCom.IsOpen Then
            AxMSCom.DiscardOutBuffer()
            AxMSCom.Close()
            AxMSCom.BaudRate = BaudTry
            AxMSCom.Open()
        End If
    End Sub
    ''' <summary>
    ''' The outcome reaches callers through Connected, ValidPort, StartCmd/EndCmd, ConnectionType
    ''' and related fields. The shown callers ignore the Boolean return value.
    ''' </summary>
    Private Function Send_PCON_Command(ByVal port As String) As Boolean
        Dim StartPos, code As Integer
        Dim specialMode As Boolean
        StartPos = 0
        code = 0
        SendCommand3(StartCmd & "pc " & port & " on" & EndCmd, 2000, 1)
        ' A failure, or a reply shorter than 5 characters, triggers one retry at the other baud
        ' rate. A second failure closes the port and leaves Connected unchanged.
        If ConnectFailure Or Len(TmpStr) < 5 Then
            Baud_try()
            SendCommand3(StartCmd & "pc " & port & " on" & EndCmd, 2000, 1)
            If ConnectFailure Or Len(TmpStr) < 5 Then
                If AxMSCom.IsOpen = True Then
                    AxMSCom.Close()
                End If
                Exit Function
            End If
        End If
        If ConnectFailure = False Then
            ValidPort = True
            ' Scans the reply for the first "PC". The character right after it is the code that
            ' sets the delimiters and the mode.
            Do While StartPos < Len(TmpStr)
                StartPos = StartPos + 1
                code = Asc(Mid(TmpStr, StartPos, 1))
                If Mid(TmpStr, StartPos, 2) = "PC" Then
                    code = Asc(Mid(TmpStr, StartPos + 2, 1))
                    ' A code of 63 is handled exactly like 0.
                    If code = 63 Then
                        code = 0
                    End If
                    ' Codes 0, 17 and 26 select double-brace delimiters. All other codes select
                    ' single braces and may set a special mode.
                    If code = 0 Or code = 17 Or code = 26 Then
                        StartCmd = "{{"
                        EndCmd = "}}"
                    Else
                        StartCmd = "{"
                        EndCmd = "}"
                        ' 32/42 select TestSounds with TestVer 1. 33/43 select TestSoftware. 46/47
                        ' select Bload with BootLoad, and 47 switches back to double braces. 34/44
                        ' select ProgramSoftware. 35/45 select ProgramSounds with TestVer 2.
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
                        ' MB25C is True only for a special-mode code above 40. For example, 42
                        ' gives True while 32 gives False. Codes outside the list leave
                        ' specialMode False and ConnectionType unchanged.
                        MB25C = specialMode And code > 40
                    End If
                    ' DevInfo(4) normally takes the code, except that 17 stores 1 and sets
                    ' TaiwanSpecial.
                    If code = 17 Then
                        TaiwanSpecial = True
                        DevInfo(4) = 1
                    Else
                        TaiwanSpecial = False
                        DevInfo(4) = code
                    End If
                    ' When ValidLanguage is 17, DevInfo(4) collapses to a flag. For example, code
                    ' 10 becomes 1 and code 0 becomes 0.
                    If ValidLanguage = 17 Then
                        If DevInfo(4) = 10 Then
                            DevInfo(4) = 1
                        Else
                            DevInfo(4) = 0
                        End If
                    End If
                    Exit Do
                End If
            Loop
            ' Connected is set whenever the command did not fail, even if no "PC" was found. In
            ' that case the delimiters keep their earlier values.
            Connected = 1
        End If
    End Function
    ''' <summary>
    ''' Probes one port name. "usb", "s1" and "s2" use the newer protocol, which goes straight to
    ''' the PCON exchange. Other names first get "&lt;port&gt; on", "em off" and an "abc" probe.
    ''' Returns True and records MBPort only when Connected ends above 0.
    ''' </summary>
    Private Function devDetective(ByVal port As String) As Boolean
        MBNewVersion = port = "usb" Or _
            port = "s1" Or _
            port = "s2"

        ' These are reset on every probe so that values from an earlier port attempt do not carry
        ' over.
        Connected = 0
        BootLoad = False
        MB25C = False

        If mbEmulatorMode = 0 AndAlso Not AxMSCom.IsOpen Then
            Try
                AxMSCom.Open()
            Catch
                ConnectionType = MBConnectionType.No
                Return False
            End Try
        End If

        WaitCmd = True
        If MBNewVersion = False Then
            SendCommand3(StartCmd & port & " on" & EndCmd, 0, False)
            If Not ConnectFailure Then
                SendCommand3(StartCmd & "em off" & EndCmd, 0, False)
                ' MBTest is set only for the duration of the probe. MBOk is cleared before the
                ' probe and read after it, and only if MBOk is then True does the PCON step run.
                MBTest = True
                MBOk = False
                SendCommand3("abc" & vbCr + vbCr, 1000, 1)
                MBTest = False
                If Not MBOk Then
                    If AxMSCom.IsOpen = True Then
                        AxMSCom.Close()
                    End If
                Else
                    Send_PCON_Command(port)
                End If
            Else
                If AxMSCom.IsOpen = True Then
                    AxMSCom.Close()
                End If
            End If
        Else
            Send_PCON_Command(port)
        End If
        If Connected > 0 Then
            If ConnectionType = MBConnectionType.No Then ConnectionType = MBConnectionType.Normal
            ' BootVersion is True for any of the five non-normal connection types. Only a
            ' new-protocol device in normal mode gets RepAllCmd.
            BootVersion = ConnectionType = MBConnectionType.TestSounds Or _
                        ConnectionType = MBConnectionType.TestSoftware Or _
                        ConnectionType = MBConnectionType.ProgramSoftware Or _
                        ConnectionType = MBConnectionType.ProgramSounds Or _
                        ConnectionType = MBConnectionType.Bload
            If MBNewVersion And Not BootVersion Then
                RepAllCmd()
            End If
            MBOk = True
            MBPort = port
            Return True
        Else
            ConnectionType = MBConnectionType.No
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds four candidate ports and tries them in order. AndAlso stops at the first one that
    ''' devDetective accepts. On success the wait form is left open for the caller to hide.
    ''' </summary>
    Private Sub devConnection()
        Dim dev1, devstd1, devstd2 As String
        Dim olddev As Boolean

        Connected = 0
        olddev = MBNewVersion
        ' With the newer protocol on a "usb" form, the order is "usb", "s1", "cs", "ss". The older
        ' protocol tries MBPort, its partner ("cs"/"ss"), then "s1" and "s2". Emulator modes 1 and
        ' 2 force both of the first two candidates to "s1" or "s2".
        If MBNewVersion = True Then
            If Me.AccessibleName = "usb" Then
                MBPort = "usb"
            End If
            If MBPort = "s1" Then
                dev1 = "s2"
            Else
                dev1 = "s1"
            End If
            If mbEmulatorMode = 1 Then dev1 = "s1"
            If mbEmulatorMode = 1 Then MBPort = "s1"
            If mbEmulatorMode = 2 Then dev1 = "s2"
            If mbEmulatorMode = 2 Then MBPort = "s2"
            devstd1 = "cs"
            devstd2 = "ss"
        Else
            If MBPort = "cs" Then
                dev1 = "ss"
            Else
                dev1 = "cs"
            End If
            devstd1 = "s1"
            devstd2 = "s2"
        End If
        frmWait.DefInstance.WaitImage.Visible = True
        frmWait.DefInstance.MessageLabel.Text = LoadString(125)

        frmWait.DefInstance.Show(Me)
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ValidPort = False
        TestVer = 0

        If _
            (Not devDetective(MBPort)) AndAlso _
            (Not devDetective(dev1)) AndAlso _
            (Not devDetective(devstd1)) AndAlso _
            (Not devDetective(devstd2)) _
        Then
            ' Each devDetective call overwrites MBNewVersion, so the value from before the
            ' attempts is restored when every port fails.
            MBOpen = False
            MBNewVersion = olddev
            frmWait.DefInstance.Close()
            MessageBox.Show(Me, LoadString(126), LoadString(127), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.MaximizeBox = False
        End If
    End Sub

    ''' <summary>
    ''' Looks for &lt;app path&gt;\Languages\&lt;language&gt;\MBCommHelp.chm; for example, 1033
    ''' gives ...\Languages\1033\MBCommHelp.chm. Returns False when the file is missing or
    ''' Process.Start throws.
    ''' </summary>
    Private Function LaunchNewHelpFile(ByVal language As Integer) As Boolean
        Dim help_file_path As String
        Dim help_file_app As System.Diagnostics.Process
        help_file_path = Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath()
        help_file_path = help_file_path & String.Format("\Languages\{0}", language) & "\MBCommHelp.chm"
        If Not System.IO.File.Exists(help_file_path) Then
            Return False
        End If

        Try
            help_file_app = System.Diagnostics.Process.Start(help_file_path)
        Catch
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Fallback order: the .chm for the interface language, then the .hlp for that language through
    ''' winhlp32.exe in the app folder. If the .hlp is missing too, the handler tries the 1033 .chm
    ''' and ignores the result.
    ''' </summary>
    Public Sub mnuHelpTopics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpTopics.Click
        Dim help_file_fullname As String
        Dim help_app_fullname As String
        Dim app_handle As Integer

        If LaunchNewHelpFile(InterfaceLanguage) Then
            Return
        End If

        help_file_fullname = String.Format("{0}\Languages\{1}\MBCommHelp.hlp", Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath(), InterfaceLanguage)
        If Not System.IO.File.Exists(help_file_fullname) Then
            LaunchNewHelpFile(1033)
            Return
        End If
        help_app_fullname = String.Format("""{0}\winhlp32.exe"" ""{1}""", Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath(), help_file_fullname)

        ' Shell is called with Wait True, so the handler blocks until the help viewer exits.
        app_handle = Shell(help_app_fullname, AppWinStyle.NormalFocus, True)
    End Sub

    ''' <summary>
    ''' The dialog gets pparams and may change it; the caller reads PortName and BaudRate afterward.
    ''' Only Cancel returns False, and the dialog is disposed on both paths.
    ''' </summary>
    Private Function AskForPort(ByRef pparams As PortParameters, ByVal enable_settings As Boolean) As Boolean
        Dim dialog As PortSelect
        Dim rc As System.Windows.Forms.DialogResult

        dialog = New PortSelect
        dialog.SettingsButtonEnabled = enable_settings
        rc = dialog.ShowDialog(Me, pparams)
        If rc = System.Windows.Forms.DialogResult.Cancel Then
            dialog.Dispose()
            Return False
        End If
        dialog.Dispose()
        Return True
    End Function
    ''' <summary>
    ''' Any result other than OK, including closing the dialog, counts as a refusal.
    ''' </summary>
    Private Function ShowCheckDialogBeforeConnection() As Boolean
        Dim dialog As frmCheck
        Dim rc As System.Windows.Forms.DialogResult

        dialog = New frmCheck
        dialog.Text = LoadString(127)
        dialog.AlertText.Text = LoadString(128)
        dialog.Command1.Text = LoadString(34)
        dialog.Command2.Text = LoadString(26)
        rc = dialog.ShowDialog(Me)

        If rc = System.Windows.Forms.DialogResult.OK Then
            ShowCheckDialogBeforeConnection = True
        Else
            ShowCheckDialogBeforeConnection = False
        End If

        dialog.Dispose()
        dialog = Nothing
    End Function

	Public Sub mnuMBConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBConnect.Click
		Dim pport As PortParameters
		Dim LpStr, Seq As String
		Dim Count As Short
		Dim a As Object
        On Error Resume Next

		pport = New PortParameters
		pport.PortName = MBUtils.Options.Caltelio.Port.Name
		pport.BaudRate = MBUtils.Options.Caltelio.Port.BaudRate
        ' A stored rate of 0 falls back to 115200 before the dialog is shown.
        If pport.BaudRate = 0 Then
            pport.BaudRate = 115200
        End If
		If AskForPort(pport, True) = False Then Exit Sub
		' The chosen port and rate are saved here, so they are kept even if the confirmation
		' dialog below is refused.
		MBUtils.Options.Caltelio.Port.Name = pport.PortName
		MBUtils.Options.Caltelio.Port.BaudRate = pport.BaudRate
		AxMSCom.PortName = pport.PortName
		AxMSCom.BaudRate = pport.BaudRate
		pport = Nothing
        mbFirmwareVersionMain = 0
        isBluetoothSupported = False
        If ShowCheckDialogBeforeConnection() = False Then
            Exit Sub
        End If
        DirRet = 0
        MBOpen = True
        If MBOpen = True Then
            If mbEmulatorWindow <> 0 Then
                PostMessage(mbEmulatorWindow, mbEmulatorMessage, Me.Handle.ToInt32, 100)
            End If

            devConnection()
            ' On failure devConnection has already shown its message. Here only the cursor is
            ' restored and the wait form closed.
            If Connected = 0 Then
                System.Windows.Forms.Cursor.Current = Cursors.Default
                frmWait.DefInstance.Close()
                Exit Sub
            End If
            ' Detection may have switched rates through Baud_try, so the saved rate is the one
            ' that answered. For example, a stored 9600 against a device at 115200 saves 115200.
            MBUtils.Options.Caltelio.Port.BaudRate = AxMSCom.BaudRate
            If MBOk = True Then
                VerStr = ""
                V803 = False
                V805 = False
                txtTerm.Text = ""
                txtTerm.SelectionStart = 0
                If (BootVersion = False) Or (ConnectionType = MBConnectionType.ProgramSoftware) Then VerCmd()
                ' mbFirmwareVersionMain was reset to 0 at the start, so "build" is sent only if
                ' something during connection raised it to 90 or more. A trailing "b" is stripped
                ' and a numeric reply is stored; for example, "1234b" gives 1234.
                If MBFirmwareVersionMain >= 90 And ConnectionType = MBConnectionType.Normal Then
                    SendCommand3(StartCmd & "build" & EndCmd, 2000, True)
                    If TmpStr.Length Then
                        If Microsoft.VisualBasic.Right(TmpStr, 1) = "b" Then
                            TmpStr = Microsoft.VisualBasic.Left(TmpStr, TmpStr.Length - 1)
                        End If
                        If IsNumeric(TmpStr) Then
                            mbFirmwareBuild = Convert.ToInt32(TmpStr)
                        End If
                    End If
                End If
                ' An older device gets "blit on" when Option2 > 0 and enables the mimic menu. A
                ' newer device only gets the status text.
                If MBNewVersion = False Then
                    If Option2 > 0 Then
                        Seq = StartCmd & "blit on" & EndCmd
                        SendCommand2(Seq, 0, False)
                    End If
                    Text1.Enabled = True
                    Text1.Text = LoadString(110)
                    Text1.Enabled = False
                    mnuMimicConnect.Enabled = True
                    mnuMimicDisconnect.Enabled = False
                Else
                    Text1.Enabled = True
                    Text1.Text = LoadString(109)
                    Text1.Enabled = False
                End If

                mnuHelpTopics.Enabled = Not BootVersion
                If (BootVersion = False) Then
                    Seq = StartCmd & "nw on" & EndCmd
                    SendCommand3(Seq, 0, False)
                End If
                If offset = 18000 Then
                    Me.Text = LoadString(121)
                Else
                    Me.Text = LoadString(129)
                End If
                mnuMBConnect.Enabled = False
                mnuMBDisconnect.Enabled = True
                mnuPortSettings.Text = LoadString(250)
                mnuMimicConnect.Text = LoadString(78)
                mnuMimicDisconnect.Text = LoadString(79)
                ToolTip1.SetToolTip(imgConnected(1), LoadString(106))
                ToolTip1.SetToolTip(imgNotConnected(1), LoadString(106))
                ' A newer device in a boot mode gets a reduced interface: most file functions are
                ' hidden and only the upgrade button and menu stay active. TestVer chooses the
                ' labels.
                If MBNewVersion = True And BootVersion = True Then
                    Text1.Visible = False
                    Frame1(1).Visible = False
                    mnuMimicConnect.Enabled = False
                    mnuUpgradeMB.Enabled = True
                    mnuReceiveFile.Enabled = False

                    mnuPortSettings.Visible = Not BootLoad
                    If TestVer > 0 Then
                        mnuUpgradeMB.Text = LoadString(269)
                    Else
                        mnuUpgradeMB.Text = LoadString(6)
                    End If
                    mnuDisplayFile.Visible = False
                    mnuEmbossFile.Visible = False
                    mnuChatMode.Visible = False
                    If TestVer > 0 Then
                        tbrToolbar.Buttons("UpgradeMBSoftware").ToolTipText = LoadString(269)
                    Else
                        tbrToolbar.Buttons("UpgradeMBSoftware").ToolTipText = LoadString(268)
                    End If
                    tbrToolbar.Buttons("OpenLogFile").Visible = False
                    tbrToolbar.Buttons("UpgradeMBSoftware").Visible = True
                    tbrToolbar.Buttons("UpgradeMBSoftware").Enabled = True
                    tbrToolbar.Buttons("sepBar3").Visible = False
                    tbrToolbar.Buttons("sepBar4").Visible = False
                    tbrToolbar.Buttons("buttonDisplayFile").Visible = False
                    tbrToolbar.Buttons("Directory").Visible = False
                    tbrToolbar.Buttons("SaveFile").Visible = False
                    tbrToolbar.Buttons("EmbossFile").Visible = False
                    tbrToolbar.Buttons("TransmitTextFile").Visible = False
                    If TestVer = 1 Then
                        Seq = LoadString(266)
                    Else
                        Seq = LoadString(131)
                    End If
                Else
                    ' Normal mode shows and enables the file, emboss and chat functions. It then
                    ' sends "<MBPort> off" after taking the status text from comRout.
                    mnuReceiveFile.Text = LoadString(1)
                    tbrToolbar.Buttons("OpenLogFile").ToolTipText = LoadString(84)
                    mnuDisplayFile.Visible = True
                    mnuEmbossFile.Visible = True
                    mnuChatMode.Visible = True
                    mnuSendText.Enabled = True
                    mnuEmbossFile.Enabled = True
                    mnuMBMemory.Enabled = True
                    mnuChatMode.Enabled = True
                    mnuChatMode.Checked = False

                    mnuPortSettings.Visible = False
                    Echo = True
                    sbrStatus.Panels(0).Text = LoadString(111)
                    tbrToolbar.Buttons("Directory").Visible = True
                    tbrToolbar.Buttons("Directory").Enabled = True
                    tbrToolbar.Buttons("TransmitTextFile").Visible = True
                    tbrToolbar.Buttons("TransmitTextFile").Enabled = True
                    mnuReceiveFile.Enabled = True
                    mnuDisplayFile.Visible = True
                    mnuDisplayFile.Enabled = True
                    tbrToolbar.Buttons("OpenLogFile").Visible = True
                    tbrToolbar.Buttons("OpenLogFile").Enabled = True
                    tbrToolbar.Buttons("buttonDisplayFile").Visible = True
                    tbrToolbar.Buttons("buttonDisplayFile").Enabled = True
                    tbrToolbar.Buttons("EmbossFile").Visible = True
                    tbrToolbar.Buttons("EmbossFile").Enabled = True
                    tbrToolbar.Buttons("SaveFile").Visible = True
                    Seq = comRout()
                    SendCommand3(StartCmd & MBPort & " off" & EndCmd, 0, False)
                End If
                Settings.Text = Seq
                Settings.ToolTipText = LoadString(88)
                Text0.Enabled = True
                Text0.Text = LoadString(132)
                Text0.Enabled = False
                imgConnected(0).BringToFront()
                sbrStatus.Visible = True
                ScreenSaved = False
                Me.MaximizeBox = True

                StartTiming()
                ' The terminal font changes only for these locale checks, and in the second case
                ' only if the braille font is installed.
                If isKorean() Then
                    txtTerm.Font = New System.Drawing.Font("Batang", 19, System.Drawing.FontStyle.Regular)
                ElseIf isSriLanka() Then
                    If BrlFontInstalled = True Then
                        txtTerm.Font = New System.Drawing.Font("AMILA_SP", 14, System.Drawing.FontStyle.Regular)
                    End If
                End If
            Else
                MBOpen = False
                If Connected > 0 Then
                    Text0.Enabled = True
                    Text0.Text = LoadString(133)
                    Text0.Enabled = False
                    imgNotConnected(0).BringToFront()
                    Connected = 0
                End If
                ret = MsgBox(LoadString(126), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, LoadString(127))
            End If
            ' Hides the wait form shown by devConnection, which stays open on a successful
            ' connection.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            frmWait.DefInstance.Hide()
        End If
    End Sub

End Class
