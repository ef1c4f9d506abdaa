' Runs the terminal form's menu actions for disconnecting the Mimic, receiving files from the
' device, saving the screen and starting an upgrade, and builds the status-bar description of the
' connected device. ReceiveFileClicked prepares FLength, MemFlash and DirRet, then calls
' ReceiveFile. ReceiveFile shows a save dialog and a progress dialog, sends the request, and pumps
' DoEvents until the receive handlers or ReplyEndTimer end the wait. HexToBin turns a hex software
' file into a flat binary and leaves its length and checksum in startadd and flash_cmd. The small
' dialog helpers return Nothing or False on cancel and remember the chosen folder in
' MBUtils.Options.Paths.
Option Strict On
Option Explicit On

Imports System.IO
Imports MB_Comm.Commands
Imports Microsoft.VisualBasic.FileIO
Imports MBUtils
Imports System.Windows.Forms
Partial Friend Class FrmTerminal
	Inherits System.Windows.Forms.Form
	
	
	Sub MnuMimicDisconnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuMimicDisconnect.Click
		
		'Same actions as those in the device status image click event

        If MBOpen Then
            ' While the device link is open, the image click handler does the whole disconnect,
            ' and nothing below runs.
            _ImgNotConnected_1_Click(_imgNotConnected_1, New EventArgs())
            Exit Sub
        End If


		' The offer to save appears only when the screen has text (clear is enabled), the device
		' is not in boot mode and the text is unsaved. Choosing Cancel, or Yes followed by a save
		' that is cancelled or fails, leaves the Mimic connected.
		If MnuClearScreen.Enabled And Not BootVersion And Not ScreenSaved Then
            Dim reply = MsgBox(My.Resources.Strings.SaveDisplayQuestion, 
                               MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, 
                               My.Resources.Strings.DisconnectMimic)

			If reply = MsgBoxResult.Cancel Then
				Exit Sub
			ElseIf reply = MsgBoxResult.Yes Then 
				SaveScreenClicked(MnuSaveScreen, New EventArgs())

				If Not ScreenSaved Then
					Exit Sub
				End If
			End If
		End If
		
		Me.Text = GetDefaultCaption()
		EmbosserStatusLabel.Enabled = True
        EmbosserStatusLabel.Text = My.Resources.Strings.MimicDisconnected
		EmbosserStatusLabel.Enabled = False
		
		' From here on the port is closed, the echo setting held in OldEcho is restored and the
		' menus and toolbar return to their device-mode state.
		ImgNotConnected0(1).BringToFront()
		If AxMSCom.IsOpen Then
			AxMSCom.Close()
		End If
		mimicOn = False
		Echo = OldEcho
		
		' The status controls are laid out right to left from the client edge with a gap of 0.2 of
		' a frame width. For example, a client width of 800 and a frame width of 50 give
		' Frame0(0).Left = 800 - 60 = 740, and the Caltelio label sits just left of that.
		Frame0(0).Left = CInt(Me.ClientRectangle.Width - Frame0(0).Width * 1.2)
		CaltelioStatusLabel.Left = Frame0(0).Left - CaltelioStatusLabel.Width
		Frame0(1).Left = CInt(CaltelioStatusLabel.Left - Frame0(1).Width * 1.2)
        EmbosserStatusLabel.Left = Frame0(1).Left - EmbosserStatusLabel.Width
		CaltelioStatusLabel.Visible = True
		Frame0(0).Visible = True
		
		MnuMimicConnect.Enabled = True
		MnuMimicDisconnect.Enabled = False
        ConnectViaInternet.Enabled = True
		MnuMBConnect.Enabled = True
		
        MnuReceiveFile.Text = My.Resources.Strings.SaveFileFromDeviceDots
        MnuSendText.Text = My.Resources.Strings.SendTextFileToDeviceDots
        MnuDisplayFile.Text = My.Resources.Strings.DisplayFileFromDeviceDots
        MnuReceiveFile.Enabled = False
		MnuDisplayFile.Enabled = False
		MnuSendText.Enabled = False
		MnuEmbossFile.Visible = True
		MnuChatMode.Enabled = False
		MnuChatMode.Checked = False
		Bar1.Visible = True
		
        MnuUpgradeMB.Visible = True
        MnuMBConnect.Visible = True
		MnuMBDisconnect.Visible = True
        MnuMBMemory.Visible = True
		SbrStatus.Visible = False
		
        MainToolbar.Buttons("sepBar3").Visible = True
        MainToolbar.Buttons("Directory").Visible = True
        MainToolbar.Buttons("EmbossFile").Visible = True
        MainToolbar.Buttons("UpgradeMBSoftware").Visible = True
        MainToolbar.Buttons("OpenLogFile").Enabled = False
		
        MainToolbar.Buttons("TransmitTextFile").ToolTipText = My.Resources.Strings.SendTextFileToDevice
		MainToolbar.Buttons("TransmitTextFile").Enabled = False

        MainToolbar.Buttons("OpenLogFile").ToolTipText = My.Resources.Strings.SaveFileFromDevice
        MainToolbar.Buttons("buttonDisplayFile").ToolTipText = My.Resources.Strings.DisplayFileFromDevice
        MainToolbar.Buttons("buttonDisplayFile").Enabled = False
        TxtTerm.Text = ""
        ScreenSaved = True
        MaximizeBox = False
		SbrStatus.Visible = False

    End Sub
	
	''' <summary>
	''' Builds the status-bar description: a model name chosen from MBNewVersion, Option2 and
	''' VerStr, then the firmware build if one is known, then the language name. With an empty
	''' VerStr the model part stays Nothing, which concatenates as an empty string, so the result is
	''' just the language text.
	''' </summary>
	Private Function ComRout() As String
		Dim temp As String
		Dim leng As Integer
		Dim tempver As String
		Dim posDot As Integer
		
		ComRout = Nothing
		
		'Set the flags depending which device is connected
		If VerStr.Length > 0 Then
			
			'Caltelio Writer
			If MBNewVersion Then
				' The search for the dot starts at index 1, and the digit just before the dot is
				' the main version. For example, "9.1" gives "9" > "8", so both flags are set, and
				' "8.1x" sets both from the digit after the dot. A version with no dot sets both
				' flags. This routine only sets V803 and V805 to True and never clears them.
				posDot = VerStr.IndexOf(CStr("."c), 1)
				If posDot > 0 Then
					tempver = CStr(VerStr(posDot - 1))
					If tempver > "8" Then
						V803 = True
						V805 = True
					ElseIf tempver = "8" Then 
						If VerStr.Length >= posDot + 2 Then
							tempver = CStr(VerStr(posDot + 1))
							If tempver > "0" Then
								V803 = True
								V805 = True
							Else
								tempver = VerStr.SubStr(posDot + 2, 1)
								If tempver > "2" Then
									V803 = True
									If tempver > "4" Then
										V805 = True
									End If
								End If
							End If
						End If
					End If
				Else
					V803 = True
					V805 = True
				End If
			End If
			SbrStatus.Visible = True
			
			'Caltelio Writer (+ options) DMW, DMP, DMWP
			If Option2 > 0 Then
				If MBNewVersion Then
					' The extra status bar shows only for firmware with the V805 flag or for
					' Option2 of 2 or more. The older-firmware and no-option paths below hide it.
					SbrStatus.Visible = (V805 Or Option2 >= 2)
					leng = VerStr.Length
					' Option2 = 3 takes priority. A version string longer than nine characters, or
					' Option2 = 2, picks the professional name, and anything else picks the plus
					' name.
					If Option2 = 3 Then
						ComRout = "Caltelio Learning System"
					ElseIf leng > 9 Or Option2 = 2 Then 
						ComRout = "Caltelio Professional"
					Else
						ComRout = "Caltelio Writer Plus"
					End If
	                ComRout = comRout & " " & My.Resources.Strings.VersionLabel & VerStr
				Else
	                ComRout = "Caltelio Option 2 " & My.Resources.Strings.VersionLabel & VerStr
	            SbrStatus.Visible = False
				End If
				
				'Compressed Caltelio Writer (Mini)
			Else
				If MBNewVersion Then
	                ComRout = "Caltelio Writer"
	            Else
	                ComRout = "Caltelio Standard"
				End If
	            comRout = comRout & " " & My.Resources.Strings.VersionLabel & VerStr
	            SbrStatus.Visible = False
			End If
		End If
		
		' Codes 5 and 8 swap meaning with the V803 flag: 5 is Spanish on V803 firmware and German
		' otherwise, and 8 is the reverse. Unknown codes, including 0, fall back to UK English.
		Select Case ValidLanguage
			Case 1
                temp = My.Resources.Strings.EnglishAustralia
			Case 2
                temp = My.Resources.Strings.EnglishUK
			Case 3
                temp = My.Resources.Strings.EnglishUSA
			Case 4
                temp = My.Resources.Strings.French
			Case 5
				If V803 Then
                    temp = My.Resources.Strings.Spanish
                Else
                    temp = My.Resources.Strings.German
				End If
			Case 6
                temp = My.Resources.Strings.Italian
			Case 7
                temp = My.Resources.Strings.Portuguese
			Case 8
				If V803 Then
                    temp = My.Resources.Strings.German
                Else
                    temp = My.Resources.Strings.Spanish
				End If
			Case 9
                temp = My.Resources.Strings.Norwegian
			Case 10
                temp = My.Resources.Strings.Swedish
			Case 11
                temp = My.Resources.Strings.Danish
			Case 12
                temp = My.Resources.Strings.Dutch
			Case 13
                temp = My.Resources.Strings.Finnish
			Case 14
                temp = My.Resources.Strings.Greek
			Case 15
                temp = My.Resources.Strings.Chinese
			Case 16
                temp = My.Resources.Strings.Indonesia
			Case 17
                temp = My.Resources.Strings.Polish
			Case 18
                temp = My.Resources.Strings.Canadian
			Case 19
                temp = My.Resources.Strings.Brazilian
			Case 20
                temp = My.Resources.Strings.Czech
			Case 21
                temp = My.Resources.Strings.Lithuanian
			Case 22
                temp = My.Resources.Strings.Turkish
			Case 23
                temp = My.Resources.Strings.Arabic
            Case 24
                temp = My.Resources.Strings.Korean
			Case 25
                temp = My.Resources.Strings.Russian
			Case 26
                temp = My.Resources.Strings.SriLanka
            Case 27
                temp = My.Resources.Strings.Latvian
            Case 28
                temp = My.Resources.Strings.Slovenian
			Case Else
                temp = My.Resources.Strings.EnglishUK
		End Select
		
		' A positive mbFirmwareBuild, such as 12, adds " (12) " between the version and the
		' language. Otherwise a single space separates them.
		ComRout = ComRout & If(mbFirmwareBuild > 0, " (" & mbFirmwareBuild.ToString & ") ", " ") & temp

	End Function
	
	''' <summary>
	''' Asks for a save path, requests the file from the device or waits for the mimic, then loops
	''' until the receive finishes, is cancelled or ReplyEndTimer stops. DirRet = 0 skips straight to
	''' closing the log.
	''' </summary>
	Private Sub ReceiveFile()
		
		Dim pos As Integer
		Dim BoxTitle As String
		Dim fileFilter As String
		Dim defaultFileName As String
		' A failure, such as an existing file that cannot be deleted, is caught by the Err check
		' below, which shows it and cleans up.
		On Error Resume Next
		
		If DirRet = 0 Then
			GoTo closeLog
		End If
		
		If BootVersion Then
			BoxTitle = My.Resources.Strings.UploadDeviceSoftwareFile
            fileFilter = My.Resources.Strings.BinaryFiles + "(*.Bin)|*.Bin"
            defaultFileName = ".bin"
            pos = 142

		Else 
            If mimicOn Then
                BoxTitle = My.Resources.Strings.ReceiveTextFromMimicFilePC
                pos = 177
            Else

                BoxTitle = My.Resources.Strings.ReceiveTextFromDeviceFilePC
                pos = 141
            End If

			fileFilter = "Text File(*.TXT)|*.txt"
			' LCase and Len read Nothing as "": a receive from the Mimic has no device file name.
			defaultFileName = LCase(ReceiveFileName)
			pos = Len(ReceiveFileName)
			
            ' A name shorter than five characters is too short for a name, a dot and a
            ' three-letter extension, so it always gets ".txt".
            If pos < 5 Then
                defaultFileName = defaultFileName & ".txt"
            Else

                ' The character four places from the end must be the dot, as in "DOC.BRL", where
                ' index 3 of 7 is '.'. A recognised braille extension swaps the filter, and any
                ' other extension keeps the text filter.
                If ReceiveFileName(pos - 4) <> "."c Then
                    defaultFileName = defaultFileName & ".txt"
                Else
                    If SubStr(ReceiveFileName, pos - 4,  0).ToUpper = ".BRL" Then
                        fileFilter = "Braille File(*.BRL)|*.brl"

                    ElseIf SubStr(ReceiveFileName, pos - 4,  0).ToUpper = ".BMF" Then 
                        fileFilter = "Braille Music File(*.BMF)|*.bmf"

                    ElseIf SubStr(ReceiveFileName, pos - 4,  0).ToUpper = ".BRG" Then 
                        fileFilter = "Braille Graphic File(*.BRG)|*.brg"

                    ElseIf SubStr(ReceiveFileName, pos - 4,  0).ToUpper = ".BRF" Then 
                        fileFilter = "Duxbury Braille File(*.BRF)|*.brf"
                    End If
                End If
            End If
		End If
		
		' GetSaveFilename of the file.
		Dim saveFolder As String = MBUtils.Options.Paths.SaveTextPath
        SelectedFileName = Dialogs.GetSaveFilename(Me, fileFilter, BoxTitle, saveFolder, defaultFileName)
		IncomingFileName = SelectedFileName
		' A cancelled dialog skips the receive but still runs the finish block, so embossing can
		' be switched back on and the log is closed.
		If SelectedFileName Is Nothing Then GoTo finish
        If IO.File.Exists(SelectedFileName) Then
            IO.File.Delete(SelectedFileName)
        End If
        ' The chosen folder becomes the next default even if the receive later fails.
        MBUtils.Options.Paths.SaveTextPath = IO.Path.GetDirectoryName(SelectedFileName)

		If Err.Number <> 0 Then
            MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
			GoTo finish
		End If
		
		MnuReceiveFile.Enabled = False
		MainToolbar.Buttons("OpenLogFile").Enabled = False
		MainToolbar.Buttons("buttonDisplayFile").Enabled = False
		CancelSend = False
		
        Dim dialogTitle As String = My.Resources.Strings.ReceivingBinaryFile
        Dim progressCharText As String = My.Resources.Strings.BinaryCodeReceived
        Dim progressText As String = My.Resources.Strings.ReceiveFileFromDevice
        Dim isCancellable As Boolean = True
        Dim hasProgress As Boolean = True
        ' The expected length is copied before FLength is reset to 0 below. The progress dialog
        ' uses it as its maximum, for example the 1 MB set by ReceiveFileClicked for boot or Mimic
        ' receives.
        Dim flen = FLength
		Dim progressValue As Integer = 0
		
		If Not BootVersion Then
            dialogTitle = My.Resources.Strings.ReceivingTextFile
            progressCharText = My.Resources.Strings.CharacterReceived
			MainToolbar.Buttons("TransmitTextFile").Enabled = False 
			If MnuClearScreen.Enabled Then MainToolbar.Buttons("SaveFile").Enabled = False 
			StartSending = True
        End If

        ' A Mimic receive cannot be cancelled from the dialog, and its progress starts at 0
        ' instead of 1. The user is told to press send on the Mimic, because no request is sent to
        ' it.
        If mimicOn Then
            BoxTitle = My.Resources.Strings.SaveFileFromMimic
            isCancellable = False
            alertResponse = CType(MsgBox(My.Resources.Strings.PressSendOnMimicAlert,
                                   MsgBoxStyle.OkOnly,
                                   My.Resources.Strings.ReceiveFileFromMimic), DialogResult)
        Else
            If BootVersion Then
                hasProgress = False
                BoxTitle = My.Resources.Strings.UploadDeviceSoftware
            Else
				MainToolbar.Buttons("EmbossFile").Enabled = False
				MainToolbar.Buttons("Directory").Enabled = False
            End If
			progressValue = 1
		End If
		ReceiveNoEcho = True
		FLength = 0
		SentCharactersCount = 0

		' The boot flags are raised only around this one send and cleared at once afterwards.
		If BootVersion Then
			BootIgnored = True
			MBFile = True
			SendCommand(MR, 0, False, True)
			BootIgnored = False
		End If
		
		
		ProgressDisplay.Display(BoxTitle, dialogTitle, IncomingFileName, progressCharText, flen, Me, hasProgress, isCancellable, progressValue)
		
		DoProcessShow = True
		' The Mimic is given 30 seconds before the timer runs out, against 5 for the device,
		' because its transfer starts only when the user presses send by hand.
		If mimicOn Then
			ReplyEndTimer.Interval = 30000
		Else
			ReplyEndTimer.Interval = 5000
		End If
		
		ReplyEndTimer.Enabled = True
		ReceiveFinished = False
		
		If Not BootVersion Then
			If SwitchBackwardTranslation Then
                CommunicationHelper.EnableBackwardTranslation()
			End If
			' For a device receive, the request is the PRINT command followed by the file name
			' chosen in the directory dialog. Backward translation is switched on first so it is
			' already active when the data arrives.
			SendCommand(PRINT & " " & ReceiveFileName, 0, False, True)
		End If
		
		StartTiming()
		' DoEvents lets the serial and timer handlers run. The wait ends on CancelSend,
		' ReceiveFinished, or ReplyEndTimer no longer being enabled.
		Do 
			System.Windows.Forms.Application.DoEvents()
			If Not BootVersion Then
				ProgressDisplay.SetProgress(SentCharactersCount)
				ProgressDisplay.ShowCancelButton(Not mimicOn)
			End If
		Loop Until CancelSend Or ReceiveFinished Or Not ReplyEndTimer.Enabled
		ReceiveNoEcho = False
		' CancelSend is set once the wait is over, whatever ended it.
		CancelSend = True
		ProgressDisplay.Close()
		
		
finish: 
		DoProcessShow = False
		' After a device receive on newer firmware with embossing not turned off, embossing is
		' switched back on and the status images show the Mimic link as connected.
		If Not BootVersion And Not embOff And MBNewVersion Then
            SendCommand(EMBOSSING_ON, 0, False, True)
            EmbosserStatusLabel.Enabled = True
            EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOn
            EmbosserStatusLabel.Enabled = False
			
            MnuMimicConnect.Enabled = False
            MnuMimicDisconnect.Enabled = True
            ImgConnected0(1).BringToFront()
		End If
		
		MemFlash = False
		' DirRet is cleared so a later call without a fresh directory choice goes straight to
		' closing the log.
		DirRet = 0
		
closeLog:
		MnuCloseLog_Click()
		
		If Not BootVersion Then
            MainToolbar.Buttons("TransmitTextFile").Enabled = True
			If MnuClearScreen.Enabled Then MainToolbar.Buttons("SaveFile").Enabled = True
			StartSending = False
			If Not mimicOn Then
                MainToolbar.Buttons("EmbossFile").Enabled = True
                MainToolbar.Buttons("Directory").Enabled = True
			End If
		End If
		
		
		' Backward translation is switched off and its request flag cleared on every path,
		' including a cancelled save dialog.
		If SwitchBackwardTranslation Then
            CommunicationHelper.DisableBackwardTranslation()
			SwitchBackwardTranslation = False
		End If
		
		
		If Echo Then
			SendCommand(MBPort & " " & MODE_OFF, 0, False, True)
		End If
		
	End Sub

    Sub ReceiveFileClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuReceiveFile.Click

        On Error Resume Next
        MnuCloseLog_Click()
        If BootVersion Or mimicOn Then
            ' Boot and Mimic receives skip the directory dialog. FLength sets the progress
            ' maximum, and DirRet = 2 keeps ReceiveFile from skipping to the log close.
            FLength = 1048576 ' 2 ^ 20 = 1MB
            MemFlash = True
            DirRet = 2
            ReceiveFile()
            Exit Sub
        End If

        If MBOpen Then
            ' For a device receive, the directory dialog is shown with the receive flag set. The
            ' DirRet it leaves decides whether ReceiveFile runs at all: 0 makes it only close the
            ' log.
            Module1.ReceiveFile = True
            MBDirView.Instance.ShowDialog()

            If embOff = False Then
                ' With DirRet = 2 the embosser is shown as off, and older firmware records that in
                ' embOff. Any other DirRet on older firmware turns embossing back on before the
                ' receive.
                If DirRet <> 2 Then
                    If MBNewVersion = False Then
                        SendCommand(EMBOSSING_ON, 0, False, True)
                    End If
                Else
                    EmbosserStatusLabel.Enabled = True
                    EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOff
                    EmbosserStatusLabel.Enabled = False
                    MnuMimicConnect.Enabled = True
                    MnuMimicDisconnect.Enabled = False
                    ImgNotConnected0(1).BringToFront()
                    If MBNewVersion = False Then
                        embOff = True
                    End If
                End If
            End If
        Else
            Exit Sub

        End If

        ReceiveFile()
    End Sub

    ''' <summary>
    ''' Returns Cancelled when no file is chosen, IOError after showing the exception message, and
    ''' OK once the screen text is written. Only OK marks the screen as saved in SaveScreenClicked.
    ''' </summary>
    Private Function SaveScreen() As SaveScreenResult
        'Display a file dialog(reports whether the user presses cancel or not).
        Dim fileFilter As String = My.Resources.Strings.TextFiles + "(*.Txt)|*.Txt"

        Dim Boxtitle As String = My.Resources.Strings.SaveScreenTextToFile
        Dim fileName = MBUtils.Dialogs.GetSaveFilename(Me, fileFilter, Boxtitle, MBUtils.Options.Paths.SaveTextPath, Nothing)
        If fileName Is Nothing Then
            Return SaveScreenResult.Cancelled
        End If

        ' The folder is remembered before the write, so a failed write still changes the default
        ' save folder.
        MBUtils.Options.Paths.SaveTextPath = IO.Path.GetDirectoryName(fileName)
        Try
            FileHandler.SaveTextFile(fileName, TxtTerm.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return SaveScreenResult.IOError
        End Try
        Return SaveScreenResult.OK
    End Function

    Sub SaveScreenClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuSaveScreen.Click
        If SaveScreen() = SaveScreenResult.OK Then ScreenSaved = True
    End Sub

    Sub UpgradeMBClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuUpgradeMB.Click
        ' The toolbar upgrade button stays disabled for the whole send started by
        ' TransmitTextFileClicked.
        MainToolbar.Buttons("UpgradeMBSoftware").Enabled = False
        TransmitTextFileClicked(MnuSendText, New System.EventArgs())
        MainToolbar.Buttons("UpgradeMBSoftware").Enabled = True
    End Sub

    ''' <summary>
    ''' Each step keeps the running sum below 256. Because both the sum and the byte are at most
    ''' 255, one subtraction is enough. For example, bytes 01 and FF give 256, then 0, so the check
    ''' passes. An empty array also returns True.
    ''' </summary>
    Public Function CheckLineChecksum(ByVal bytes() As Byte) As Boolean
        ' Returns true if the checksum of the bytes is good i.e. sums to 0 mod 256
        Dim length As Integer = bytes.GetLength(0)
        Dim sum As Integer = 0

        For i As Integer = 0 To length - 1
            sum += bytes(i)
            If sum > 255 Then
                sum -= 256
            End If
        Next
        Return sum = 0
    End Function

    ''' <summary>
    ''' Converts an Intel HEX file into a flat binary image. Gaps between records are filled with
    ''' 255, and extended linear address records (type 4) set the upper part of the address. It
    ''' returns False on a bad line or on cancel. On success, startadd holds the image length and
    ''' flash_cmd holds the length followed by the image checksum and "0".
    ''' </summary>
    Private Function HexToBin(ByVal inputFileName As String, ByVal outputFileName As String) As Boolean
        Dim i, recordAddress, CheckSum, Count As Integer
        Dim HighByteAddress As Integer
        startadd = 0
        ' OpenOrCreate does not truncate, so bytes past the new image length can remain from an
        ' earlier, longer output file, although startadd counts only what is written now.
        Dim outputStream As New FileStream(outputFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite)
        Dim inputStream As New FileStream(inputFileName, FileMode.Open)
        Dim textStream As New StreamReader(inputStream)
        Dim ldlen As Int64

        CancelSend = False
        Dim BoxTitle As String = My.Resources.Strings.DownloadDeviceSoftware
        Dim FromText As String = "Convert "
        Dim ToText As String = SelectedFileName + " to dumphex.bin"
        Dim progressText As String = "Formatting ..."

        ProgressDisplay.Display(BoxTitle, FromText, ToText, progressText,
                                CInt(inputStream.Length), Me, True, True, 1)
        DoProcessShow = True
        System.Windows.Forms.Application.DoEvents()

        Dim text As String = textStream.ReadLine
        Dim errorOccurred As Boolean = False
        Dim bytecount As Integer = 0
        Dim lastcycle As Int64 = 0
        Dim fillByte As Byte = 255
        Dim progressStep As Integer = CInt(inputStream.Length \ 12)

        Do While text <> vbNullString
            text = SubStr(text, 1, 0)
            ' The parse treats bytes(0) as the byte count, bytes(1..2) as the address, bytes(3) as
            ' the record type and the last byte as the line checksum, so the line must no longer
            ' start with the record mark.
            Dim bytes(text.Length \ 2 - 1) As Byte
            For i = 0 To text.Length - 1 Step 2
                Dim str As String = SubStr(text, i, 2)
                ' A non-hex character fails the line as a bad checksum does.
                Dim val As Byte
                If Not Byte.TryParse(str, Globalization.NumberStyles.AllowHexSpecifier, Nothing, val) Then errorOccurred = True
                bytes.SetValue(val, i \ 2)
            Next
            If errorOccurred OrElse Not CheckLineChecksum(bytes) Then
                errorOccurred = True
                Exit Do
            End If

            ' The upper address is reduced modulo 16, which keeps each address below 1 MB. For
            ' example, an upper address of 0x0001 places a record at 0x10000 plus its 16-bit
            ' offset.
            If bytes(3) = 4 Then
                HighByteAddress = (CInt(bytes(4)) << 8) + bytes(5)
                If HighByteAddress >= 16 Then HighByteAddress = HighByteAddress Mod 16
            Else
                recordAddress = (HighByteAddress << 16) + (CInt(bytes(1)) << 8) + bytes(2)
                ' Missing addresses are padded with 255 up to the record's start. For example, a
                ' record at 0x0010 after 0x0008 bytes writes eight fill bytes first. Count always
                ' equals the number of bytes written.
                Do While recordAddress > Count
                    outputStream.WriteByte(fillByte)
                    Count += 1
                Loop
                ' The trailing line checksum is not copied. Only data bytes add to ldlen and
                ' CheckSum, and fill bytes are accounted for after the loop.
                For i = 4 To bytes.GetLength(0) - 2
                    outputStream.WriteByte(bytes(i))
                    ldlen += 1
                    CheckSum += bytes(i)
                    If CheckSum > 255 Then
                        CheckSum -= 256
                    End If
                    Count += 1
                Next
            End If
            ' Progress is refreshed only after about a twelfth of the input length has been
            ' written since the last update, which limits redraws and DoEvents calls.
            If lastcycle + progressStep < Count Then
                ProgressDisplay.SetProgress(CInt(inputStream.Position))
                System.Windows.Forms.Application.DoEvents()
                lastcycle = Count
            End If
            text = textStream.ReadLine
        Loop
        textStream.Close()
        inputStream.Close()

        ' Error checks
        If errorOccurred Then CancelSend = True

        ProgressDisplay.SetProgress(SentCharactersCount)
        System.Windows.Forms.Application.DoEvents()
        ProgressDisplay.Close()

        ' The output position equals Count, so startadd is the image length including fill bytes.
        startadd = outputStream.Position
        outputStream.Close()

        If CancelSend Then
            Return False
        End If
        CancelSend = True
        DoProcessShow = False

        ' Each fill byte adds 255 to the checksum, so it becomes the sum modulo 256 of every image
        ' byte. For example, two fill bytes followed by 01 and 02 give 3, then 2, then 1, which
        ' matches (255+255+1+2) mod 256.
        Do While ldlen < startadd
            CheckSum += 255
            If CheckSum > 255 Then CheckSum -= 256
            ldlen += 1
        Loop

        ' The numbers are joined as decimal text with no separator. For example, a length of 4 and
        ' a checksum of 1 give "410".
        flash_cmd = startadd.ToString() + CheckSum.ToString + "0"
        Return True

    End Function

    '...............Version Conflict


    Private Function VersionConflict() As Boolean
        ' Convert.ToInt32 throws if the version text taken from either string is not a number.
        Dim newVersion As Integer = Convert.ToInt32(If(SendFileName.ToUpper()(0) = "V"c, SubStr(SendFileName, 1, 2), SubStr(SendFileName, 0, 3)))
        Dim oldVersion As Integer = Convert.ToInt32(If(VersionOld.ToUpper()(0) = "V"c, SubStr(VersionOld, 1, 2), SubStr(VersionOld, 0, 3)))
        ' The minor parts are compared as strings, so "9" sorts after "10" unless both have the
        ' same width. They count only when the main versions are equal.
        If ((newVersion = oldVersion) And (SubStr(SendFileName, 5, 2) = SubStr(VersionOld, 5, 2))) Then
            If MsgBox(My.Resources.Strings.UpgradeToSameVersionConfirmation, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.Strings.DeviceSoftwareUpgrade) = MsgBoxResult.No Then
                VersionConflict = True
                Exit Function
            End If
            Return False
        End If

        If ((newVersion < oldVersion) Or ((newVersion = oldVersion) And (SubStr(SendFileName, 5, 2) < SubStr(VersionOld, 5, 2)))) Then
            If MsgBox(My.Resources.Strings.UpgradeToOlderVersionConfirmation, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.Strings.DeviceSoftwareUpgrade) = MsgBoxResult.No Then
                VersionConflict = True
                Exit Function
            End If
        End If
        VersionConflict = False

    End Function

    ''' <summary>
    ''' Returns the chosen file path, or Nothing on cancel. Only a confirmed choice updates the
    ''' remembered send folder.
    ''' </summary>
    Friend Function AskForSendFilename() As String
        Dim functionReturnValue As String = Nothing
        Dim ofile As New OpenFileDialog

        ofile.Title = My.Resources.Strings.SendTextFile
        ofile.Filter = "Text File(*.TXT)|*.txt|Braille File(*.BRL)|*.brl|Braille Music File(*.BMF)|*.bmf|Braille Graphic File(*.BRG)|*.brg|Duxbury Braille File(*.BRF)|*.brf"
        ofile.FilterIndex = 1
        ofile.InitialDirectory = MBUtils.Options.Paths.SendFilePath
        ofile.FileName = ""

        If ofile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            functionReturnValue = ofile.FileName
            MBUtils.Options.Paths.SendFilePath = IO.Path.GetDirectoryName(ofile.FileName)
        End If

        ofile.Dispose()
        ofile = Nothing
        Return functionReturnValue

    End Function

    ''' <summary>
    ''' The caller's serial is replaced with the edited value only when the dialog ends with OK. On
    ''' cancel it keeps its old value.
    ''' </summary>
    Private Function ShowSerialAndVersionDialog(ByRef serial As String, ByVal version As String) As Boolean
        Dim frmL As New LineSpace
        Dim result As DialogResult
        Dim result_bool As Boolean

        frmL.SerialNumber = serial
        frmL.Version = version
        result = frmL.ShowDialog(Me)
        result_bool = (result = System.Windows.Forms.DialogResult.OK)
        If result_bool Then serial = frmL.SerialNumber
        frmL.Dispose()
        frmL = Nothing
        Return result_bool
    End Function

    ''' <summary>
    ''' model_upgrade is copied from the form even when the dialog is cancelled, so callers must
    ''' check the return value first.
    ''' </summary>
    Private Function ShowUpdateUpgradeDialog(ByRef model_upgrade As Boolean) As Boolean
        Dim frmUpdUpg As New FrmUpdate
        Dim result As DialogResult
        Dim result_bool As Boolean

        result = frmUpdUpg.ShowDialog(Me)
        result_bool = (result = System.Windows.Forms.DialogResult.OK)
        model_upgrade = frmUpdUpg.ModelUpgrade
        frmUpdUpg.Dispose()
        frmUpdUpg = Nothing
        Return result_bool
    End Function

    ''' <summary>
    ''' The form is filled from the stored SerialOld and VersionOld, and only OK returns True.
    ''' </summary>
    Private Function ShowLicenceNumberDialog() As Boolean
        Dim frmMB As New FrmModel
        Dim result As DialogResult
        Dim result_bool As Boolean

        frmMB.SerialNo = SerialOld
        frmMB.Version = VersionOld
        result = frmMB.ShowDialog(Me)
        result_bool = (result = System.Windows.Forms.DialogResult.OK)
        frmMB.Dispose()
        frmMB = Nothing
        Return result_bool
    End Function

    ''' <summary>
    ''' Like the other file pickers here, it returns Nothing on cancel and remembers the folder only
    ''' when the user confirms.
    ''' </summary>
    Private Function AskForSoftwareFile() As String
        Dim functionReturnValue As String = Nothing
        Dim ofile As New OpenFileDialog

        ofile.Filter = My.Resources.Strings.HexFiles + "(*.HEX)|*.hex"
        ofile.Title = My.Resources.Strings.DownloadDeviceSoftware
        ofile.InitialDirectory = MBUtils.Options.Paths.SoftwarePath

        If ofile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            functionReturnValue = ofile.FileName
            MBUtils.Options.Paths.SoftwarePath = IO.Path.GetDirectoryName(ofile.FileName)

        End If

        ofile.Dispose()
        ofile = Nothing
        Return functionReturnValue

    End Function

    Private Function AskForBootloaderFile() As String
        Dim functionReturnValue As String = Nothing
        Dim ofile As New OpenFileDialog

        ofile.Filter = My.Resources.Strings.HexFiles + "(*.HEX)|*.hex"
        ofile.Title = My.Resources.Strings.DownloadBootSoftware
        ofile.InitialDirectory = MBUtils.Options.Paths.BootloaderPath

        If ofile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            functionReturnValue = ofile.FileName
            MBUtils.Options.Paths.BootloaderPath = IO.Path.GetDirectoryName(ofile.FileName)

        End If

        ofile.Dispose()
        ofile = Nothing
        Return functionReturnValue

    End Function

    Private Function AskForSoundFile() As String
        Dim functionReturnValue As String = Nothing
        Dim ofile As New OpenFileDialog

        ' The dialog offers two filters, sound libraries first and exception dictionaries second.
        ' Either kind returns a path.
        ofile.Filter = My.Resources.Strings.SoundLibraries + "(*.SFX)|*.sfx|" +
                       My.Resources.Strings.ExceptionDictionaries + "(*.DIX)|*.dix"
        ofile.Title = My.Resources.Strings.DownloadSoundFiles
        ofile.InitialDirectory = MBUtils.Options.Paths.SoundsPath
        If ofile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            functionReturnValue = ofile.FileName
            MBUtils.Options.Paths.SoundsPath = IO.Path.GetDirectoryName(ofile.FileName)
        End If

        ofile.Dispose()
        ofile = Nothing
        Return functionReturnValue

    End Function
End Class
