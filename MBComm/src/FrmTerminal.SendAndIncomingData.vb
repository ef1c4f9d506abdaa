' Drives file transfers from the terminal form to the device over the serial port, and routes the
' data that comes back. A send starts in TransmitTextFileClicked, which either hands a text file
' to FileHandler or, in boot mode, runs a command handshake, converts a hex file to binary and
' writes it in chunks. The shared flash_wait field holds the handshake state: this code sets it
' before each step, device replies overwrite it in HandleIncommingDataBuffer, and the send loops
' pump Application.DoEvents until it moves on. HandleFileSentOrCancelled is the common exit: it
' reports the outcome from flash_wait, deletes the temporary binary and restores embossing.
' Incoming bytes go from the DataReceived handler through HandleIncommingDataBuffer, then through
' Invoke to ShowData and HandleIncomingData, which display, collect or save them.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Friend Class FrmTerminal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends the sound file's headers in two writes from one open stream: the first 9 bytes, then,
    ''' after a pause of at least 250 ms and a drained port, the next 5 bytes (offsets 9 to 13). The
    ''' second read continues from where the stream position was left.
    ''' </summary>
    Private Sub UploadSoundHeaders(ByVal filename As String)
        Dim sound_headers_length As Integer = 9
        Dim sound_headers() As Byte
        Dim snd_header_file As FileStream
        Trace.WriteLine("UploadSoundHeaders")
        ReDim sound_headers(sound_headers_length - 1)
        snd_header_file = File.OpenRead(filename)
        snd_header_file.Read(sound_headers, 0, sound_headers.Length)
        Trace.WriteLine(String.Format("AxMSCom.Write(...,...,{0:d}) - 2", sound_headers.Length))
        AxMSCom.Write(sound_headers, 0, sound_headers.Length)
        RestartWaitTimer(250)
        ' DoEvents keeps the message loop running during the pause, so the cancel button and the
        ' invoked display updates can still run.
        While WaitTimer.Enabled
            Application.DoEvents()
        End While
        WaitForAllDataSentOrCancel()
        If CancelSend Then
            ' A cancel aborts here only while a handshake is active (flash_wait above 0). It
            ' clears flash_wait and skips the second header write.
            If flash_wait > 0 Then
                flash_wait = 0
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 1", flash_wait))
                snd_header_file.Close()
                Exit Sub
            End If
        End If
        sound_headers_length = 5
        ReDim sound_headers(sound_headers_length - 1)
        snd_header_file.Read(sound_headers, 0, sound_headers.Length)
        snd_header_file.Close()
        Trace.WriteLine(String.Format("AxMSCom.Write(...,...,{0:d}) - 3", sound_headers.Length))
        AxMSCom.Write(sound_headers, 0, sound_headers.Length)
        ' Waits until a device reply moves flash_wait off 1 or 4. PrepareForSoundFileSending then
        ' accepts only the value 2.
        While (flash_wait = 1 Or flash_wait = 4) And Not CancelSend
            Application.DoEvents()
        End While
    End Sub
    ''' <summary>
    ''' Runs a model update instead of a file send. For MB25C the user first picks a language, and
    ''' NoChange cancels. flash_wait is set to 1 before the command, and the method then waits with
    ''' no timeout until a reply puts flash_wait at 4 or above. The value 5 shows the upgrade error.
    ''' </summary>
    Private Sub HandleModelUpdate()
        Trace.WriteLine("HandleModelUpdate()")
        If MB25C Then
            SelLanguage.DefInstance.ShowDialog()
            If NoChange Then Exit Sub
        End If
        flash_wait = 1
        Trace.WriteLine(String.Format("flash_wait = {0:d} - 2", flash_wait))
        ' BootIgnored is held True only for the duration of the handshake command call, as it is
        ' around every FLASH, VCH and FOFF command in this file.
        BootIgnored = True
        If ConnectionType = MBConnectionType.ProgramSoftware And ModelUpdate Then
            ' The command is VCH1 for MB25C and VCH otherwise, followed by a space and then the
            ' file name, serial, hardware version and, for MB25C, a language digit. Chr(SLanguage
            ' + 48) gives the ASCII digit, so SLanguage 2 becomes "2".
            SendCommand((If(MB25C, Commands.VCH1, Commands.VCH)) + " " & SendFileName & SerialTxt & HVersion & If(MB25C, Chr(SLanguage + 48), ""), 1000, True, True)
        End If
        BootIgnored = False
        While flash_wait < 4
            Application.DoEvents()
        End While
        If flash_wait = 5 Then
            MsgBox(My.Resources.Strings.UpgradeErrorAlert + vbCrLf + My.Resources.Strings.RestartApplicationAlert, MsgBoxStyle.Exclamation)
        End If
    End Sub
    ' Updates embosser status indicators to reflect newly disabled state
    Private Sub DisplayEmbosserDisabled()
        ' Leaves the label disabled and showing EmbosserOff, makes Connect available and
        ' Disconnect unavailable, and raises the not-connected image.
        EmbosserStatusLabel.Enabled = True
        EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOff
        EmbosserStatusLabel.Enabled = False
        MnuMimicConnect.Enabled = True
        MnuMimicDisconnect.Enabled = False
        ImgNotConnected0(1).BringToFront()
    End Sub

    ''' <summary>
    ''' Has two paths. When BootVersion is off, a text file goes to FileHandler after the
    ''' translation options and an optional directory dialog. When it is on, device software, a boot
    ''' loader or sounds are flashed through the flash_wait handshake. On Error Resume Next means
    ''' failures do not throw, so the explicit Err.Number checks are the only error exits.
    ''' </summary>
    Public Sub TransmitTextFileClicked(eventSender As Object, eventArgs As EventArgs) Handles MnuSendText.Click
        Dim CurrentBufferSize As Short
        Dim progressStep As Integer
        Dim CurrentProgressPercents As Integer
        Dim CurrentByteCount As Integer
        Dim CurrentPosition As Integer
        Dim NoFile As Boolean = False
        ' This section used when sending text from terminal window

        On Error Resume Next

        ' Every exit from the text path re-enables the send menu item and toolbar button, except
        ' the hand-off to SendTextFile, which leaves them disabled here.
        If Not BootVersion Then
            MnuSendText.Enabled = False
            MainToolbar.Buttons("TransmitTextFile").Enabled = False

            ForwardTranslationOptions.Instance.ShowDialog()
            If ForwardTranslationOptions.Instance.DialogResult = System.Windows.Forms.DialogResult.OK Then
                SelectedFileName = AskForSendFilename()
                If SelectedFileName Is Nothing Then
                    MnuSendText.Enabled = True
                    MainToolbar.Buttons("TransmitTextFile").Enabled = True
                    Exit Sub
                End If
                SendFileName = Path.GetFileName(SelectedFileName).ToUpper()
                If MBOpen Then
                    ' We know an embosser is attached so disable if necessary
                    FromReceive = False
                    ' DirRet is preset to 2 before MBDirView, which may change it. After the
                    ' dialog, 2 means embossing is switched off for the transfer, and
                    ' HandleFileSentOrCancelled switches it back on. 0 means the user cancelled.
                    DirRet = 2
                    SendFile = True
                    MBDirView.Instance.ShowDialog()
                    If Not embOff Then
                        If DirRet <> 2 Then
                            ' EMBOSSING_OFF is sent only to devices flagged MBNewVersion, but the
                            ' display shows embossing off either way.
                            SendCommand(Commands.EMBOSSING_ON, 0, False, True)
                        Else
                            If MBNewVersion Then
                                SendCommand(Commands.EMBOSSING_OFF, 0, False, True)
                            End If
                            DisplayEmbosserDisabled()
                        End If
                    End If
                    ' A cancelled directory dialog runs the common cleanup with no temporary file.
                    ' That cleanup also resets DirRet to 0.
                    If DirRet = 0 Then
                        HandleFileSentOrCancelled()
                        MnuSendText.Enabled = True
                        MainToolbar.Buttons("TransmitTextFile").Enabled = True
                        Exit Sub
                    End If
                End If
                FileHandler.SendTextFile(SelectedFileName, SendFileName, Me, AxMSCom)
            Else
                MnuSendText.Enabled = True
                MainToolbar.Buttons("TransmitTextFile").Enabled = True
            End If
            Exit Sub
        End If

        ' This section used for sending text from VCH menu
        Trace.WriteLine("mnuSendText_Click(...)")
        ' Clearing flash_wait first means that an early exit through HandleFileSentOrCancelled
        ' shows no upgrade message and sends no FOFF.
        ModelUpdate = False
        flash_wait = 0
        Trace.WriteLine(String.Format("flash_wait = {0:d} - 3", flash_wait))

        ' HandleFileSentOrCancelled deletes this file when its name is passed in. Only HexToBin
        ' creates it, so a send that ends before leaves no file behind.
        Dim HexTempFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim IsSoundFileBeingSent As Boolean = ConnectionType = MBConnectionType.ProgramSounds Or ConnectionType = MBConnectionType.TestSounds
        If BootVersion Then
            If IsSoundFileBeingSent Then
                SelectedFileName = AskForSoundFile()
            ElseIf ConnectionType = MBConnectionType.TestSoftware Then
                If PagingSet.DefInstance.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
                SelectedFileName = AskForSoftwareFile()
            ElseIf ConnectionType <> MBConnectionType.Bload Then
                ' VersionOld(1) is the second character of the version, compared as a string, so
                ' "2" < "3". An older major version with hardware F, or version 3 and up with
                ' hardware L, goes straight to the serial and version dialog. Any other
                ' combination asks whether this is a model update or an upgrade.
                If (VersionOld(1) < "3" And HVersion = "F") Or (VersionOld(1) >= "3" And HVersion = "L") Then
                    If Not ShowSerialAndVersionDialog(SerialOld, VersionOld) Then Exit Sub
                    SerialTxt = SerialOld
                Else
                    If Not ShowUpdateUpgradeDialog(ModelUpdate) Then Exit Sub
                    If ModelUpdate Then
                        If Not ShowLicenceNumberDialog() Then Exit Sub
                        ' A model update sends no file. The old version string becomes the name
                        ' carried by the VCH command, and the method ends once HandleModelUpdate
                        ' returns.
                        SendFileName = VersionOld
                        HandleModelUpdate()
                        Exit Sub
                    Else
                        If Not ShowSerialAndVersionDialog(SerialOld, VersionOld) Then Exit Sub
                    End If
                End If
                SelectedFileName = AskForSoftwareFile()
            Else
                SelectedFileName = AskForBootloaderFile()
            End If
        Else
            SelectedFileName = AskForSendFilename()
        End If
        ' If the user cancels any of the file dialogs (Nothing), the method ends with no message
        ' and no device command.
        If SelectedFileName Is Nothing Then Exit Sub
        SendFileName = Path.GetFileName(SelectedFileName).ToUpper()
        Dim fileBeingSent As String = SelectedFileName
        ' Because errors are resumed, this check catches a failure raised by the dialogs or the
        ' path handling above.
        If Err.Number <> 0 Then
            MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
            HandleFileSentOrCancelled(HexTempFile)
            Exit Sub
        End If

        progressStep = 5000
        SendFileName = SendFileName.SubStr(0, 7)
        ' Sound transfer (TestVer above 0) skips hex conversion and sends the file's raw bytes
        ' after a single FLASH command.
        If TestVer > 0 Then
            BootIgnored = True
            SendCommand(Commands.FLASH, 100, True, True)
            BootIgnored = False
            flash_wait = 1
            Trace.WriteLine(String.Format("flash_wait = {0:d} - 4", flash_wait))
            ' A BufferSize of 0 means the default: 4-byte chunks when USBReliableTransfer is on,
            ' otherwise 128.
            CurrentBufferSize = If(BufferSize = 0, If(MBUtils.Options.Caltelio.Port.USBReliableTransfer, 4, 128), BufferSize) 'Special kludge if USBReliableTransfer is on
        Else
            ' A version conflict for program software ends the send before any command reaches the
            ' device.
            If ConnectionType = MBConnectionType.ProgramSoftware AndAlso VersionConflict() Then
                Exit Sub
            End If
            If Not BootLoad Then
                If MB25C Then
                    SelLanguage.DefInstance.ShowDialog()
                    If NoChange Then Exit Sub
                End If
                flash_wait = 1
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 5", flash_wait))
                BootIgnored = True
                ' Hardware L is downgraded to F in the shared HVersion field when the file's
                ' version character is below "3". For example, "L" with file "X2..." becomes "F".
                If HVersion = "L" And SendFileName(1) < "3" Then HVersion = "F"
                SendCommand(Commands.VCH + " " & SendFileName & SerialTxt & HVersion & If(MB25C, Chr(SLanguage + 48), ""), 1000, True, True)
                BootIgnored = False
                ' No answer within 15 seconds is taken as the refusal (5) is.
                RestartWaitTimer(15000)
                While flash_wait < 4 And WaitTimer.Enabled
                    Application.DoEvents()
                End While
                If flash_wait = 5 Or flash_wait < 4 Then
                    MsgBox(My.Resources.Strings.UpgradeErrorAlert + vbCrLf + My.Resources.Strings.RestartApplicationAlert, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If
            ' The second FLASH command opens the flash sequence whether or not the VCH step ran.
            ' Boot-load files go in 14-byte chunks with progress every 100 bytes, and other files
            ' in 512-byte chunks unless BufferSize overrides that.
            BootIgnored = True
            flash_wait = 1
            Trace.WriteLine(String.Format("flash_wait = {0:d} - 6", flash_wait))
            SendCommand(Commands.FLASH, 100, True, True)
            BootIgnored = False
            StartTiming()
            If HexToBin(SelectedFileName, HexTempFile) Then
                fileBeingSent = HexTempFile
                If BootLoad Then
                    progressStep = 100
                    CurrentBufferSize = 14
                Else
                    CurrentBufferSize = If(BufferSize = 0, 512, BufferSize)
                End If
            Else
                ' A failed conversion is not reported yet. The flag is acted on only after the
                ' device has reached flash_wait 2, below.
                NoFile = True
            End If
        End If
        CancelSend = False
        Dim FINFO As New FileInfo(fileBeingSent)
        ' This is the file length. On the flash path it is replaced by startadd after the device
        ' handshake, so the amount sent there is startadd bytes.
        CurrentByteCount = FINFO.Length

        Dim progressLabelText As String = My.Resources.Strings.DownloadDeviceSoftware
        Dim progressFileNameLabelText As String = My.Resources.Strings.TransmittingBinaryFile
        Dim eraseStatusText As String = My.Resources.Strings.FlashBufferErasing
        ' The erase progress starts from startadd for flash transfers and from the file length for
        ' sound transfers.
        Dim eraseCount As Integer = CInt(startadd)
        Dim eraseProgress As Boolean = False
        Dim progressValue As Integer = 1

        If mimicOn Then
            progressLabelText = My.Resources.Strings.SendFileToMimic
        ElseIf TestVer > 0 Then
            progressLabelText = My.Resources.Strings.DownloadSoundFiles
        ElseIf BootLoad Then
            progressLabelText = My.Resources.Strings.DownloadBootSoftware
        End If

        If TestVer > 0 Then
            progressFileNameLabelText = My.Resources.Strings.TransmittingSoundLibraries
            eraseStatusText = My.Resources.Strings.RCBufferErasing
            eraseCount = CurrentByteCount
        End If

        ProgressDisplay.Display(progressLabelText, progressFileNameLabelText, SelectedFileName, eraseStatusText, eraseCount, Me, eraseProgress, True, progressValue)
        DoProcessShow = True
        ' With a valid port, DTR is pulsed low and then high before the transfer begins.
        If ValidPort Then AxMSCom.DtrEnable = False : AxMSCom.DtrEnable = True
        ' The VZ80 file-transfer announcement is sent once, and the flag is cleared.
        If VZ80 Then SendCommand(Commands.BEGIN_FILE_TRANSFER & " " & VZ80File, 1000, False, True) : VZ80 = False

        SentCharactersCount = 0
        CurrentPosition = 0
        ' On the flash path the code waits, with no timeout or cancel, for flash_wait to reach 2.
        ' It then sends FLASH plus flash_cmd with the cancel button hidden, and waits for
        ' flash_wait 3 unless the user cancels.
        If TestVer = 0 Then
            Cursor.Current = Cursors.WaitCursor
            While flash_wait < 2
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            End While
            Cursor.Current = Cursors.Default
            If NoFile Then
                HandleFileSentOrCancelled(HexTempFile)
                Exit Sub
            End If
            ProgressWindow.Instance.CancellButton.Visible = False
            BootIgnored = True
            SendCommand(Commands.FLASH + flash_cmd, 1000, True, True)
            BootIgnored = False
            While flash_wait < 3 And Not CancelSend
                Application.DoEvents()
            End While
            If CancelSend Then
                flash_wait = 0
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 8", flash_wait))
                HandleFileSentOrCancelled(HexTempFile)
                Exit Sub
            End If
            ProgressDisplay.TransmissionProgressLabel.Text = My.Resources.Strings.BinaryCodeSend
            CurrentByteCount = CInt(startadd)
            StartTiming()
        Else
            ' On the sound path startadd is set to the file length plus one, and no handshake wait
            ' takes place.
            startadd = CurrentByteCount + 1
        End If

        ProgressDisplay.ShowCancelButton(True)

        Dim outbuf() As Byte

        ReDim outbuf(CurrentBufferSize - 1)

        ' For sound files the headers go out first. The send continues only if the device answered
        ' with flash_wait 2, which is then set to 10 for the data stream.
        If IsSoundFileBeingSent AndAlso Not PrepareForSoundFileSending(fileBeingSent, HexTempFile) Then
            Exit Sub
        End If

        Dim inbuf(CurrentByteCount) As Byte

        ' The array from ReadAllBytes replaces the one sized on the line above, so inbuf holds
        ' exactly the file's bytes.
        inbuf = File.ReadAllBytes(fileBeingSent)

        While CurrentPosition < CurrentByteCount And Not CancelSend

            ' The last chunk shrinks to what remains. For example, 1300 bytes with a 512-byte
            ' buffer go as 512, 512 and then 276.
            If CurrentByteCount - CurrentPosition > CurrentBufferSize Then
            Else
                CurrentBufferSize = CurrentByteCount - CurrentPosition
                ReDim outbuf(CurrentBufferSize - 1)
            End If

            ' Progress is pushed only once progressStep bytes (5000, or 100 for boot software) have gone
            ' since the last update.
            If CurrentPosition - SentCharactersCount < progressStep Then
            Else
                ProgressDisplay.SetProgress(CurrentPosition)
                SentCharactersCount = CurrentPosition
            End If


            ' A zero-sized chunk, which happens when nothing remains, ends the loop.
            If CurrentBufferSize > 0 Then
                For CurrentByteIndex As Integer = 0 To CurrentBufferSize - 1
                    outbuf(CurrentByteIndex) = inbuf(CurrentPosition + CurrentByteIndex)
                Next
            Else
                Exit While
            End If
            CurrentPosition += CurrentBufferSize
            CurrentProgressPercents = 0


            ' Chunks go to the serial port unless emulator mode is set, in which case they go to
            ' WriteToEmulator.
            If mbEmulatorMode = 0 Then
                Trace.WriteLine(String.Format("AxMSCom.Write(...,...,{0:d}) - 4", outbuf.Length))
                AxMSCom.Write(outbuf, 0, outbuf.Length)
            Else
                WriteToEmulator(outbuf, 0, outbuf.Length)
            End If

            If Err.Number <> 0 Then
                MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                Exit While
            End If

            ' Each chunk is fully transmitted before the next one is built. A cancel while
            ' ProFinished is set closes the whole form.
            WaitForAllDataSentOrCancel()
            If CancelSend And ProFinished Then
                Me.Close()
                Exit Sub
            End If

            If CancelSend Then
                If flash_wait > 0 Then
                    flash_wait = 0
                    Trace.WriteLine(String.Format("flash_wait = {0:d} - 10", flash_wait))
                    HandleFileSentOrCancelled(HexTempFile)
                    Exit Sub
                End If
            End If
            ' In sound mode any reply that changes flash_wait away from 10 stops the stream after
            ' the current chunk, and the cleanup below reports that value.
            If TestVer > 0 And flash_wait <> 10 Then
                Exit While
            End If
        End While
        ' Gives the device up to 15 s to confirm with flash_wait 4 before the result is reported.
        RestartWaitTimer(15000)
        While WaitTimer.Enabled
            Application.DoEvents()
            If flash_wait = 4 Then Exit While
        End While
        HandleFileSentOrCancelled(HexTempFile)
    End Sub

    ''' <summary>
    ''' Returns False after running the common cleanup when the header upload was cancelled or the
    ''' device did not reply with 2. On success, flash_wait 10 marks the data stream as active.
    ''' </summary>
    Private Function PrepareForSoundFileSending(ByVal filename As String, ByVal tempHexFileName As String) As Boolean
        UploadSoundHeaders(filename)
        If CancelSend Or flash_wait <> 2 Then
            HandleFileSentOrCancelled(tempHexFileName)
            Return False
        End If
        flash_wait = 10
        Trace.WriteLine(String.Format("flash_wait = {0:d} - 9", flash_wait))
        ProgressDisplay.TransmissionProgressLabel.Text = My.Resources.Strings.SoundLibraryCodeSend
        StartTiming()
        Return True
    End Function


    ''' <summary>
    ''' Ends a transfer. It sets CancelSend so that any loop still polling stops. When a handshake
    ''' was active it shows success for flash_wait 4, or otherwise a failure reason chosen from
    ''' flash_wait. It then resets flash_wait to 0 and restores embossing.
    ''' </summary>
    Private Sub HandleFileSentOrCancelled(Optional ByVal tempHexFileName As String = Nothing)
        Trace.WriteLine("HandleFileSentOrCancelled()")
        ' Comparing with Nothing also treats an empty string as no file. And evaluates both sides,
        ' but File.Exists returns False for Nothing, so the check does not throw.
        If tempHexFileName <> Nothing And File.Exists(tempHexFileName) Then File.Delete(tempHexFileName)

        ProgressDisplay.SetProgress(SentCharactersCount)

        CancelSend = True

        ProgressDisplay.Close()
        If flash_wait > 0 Then
            If flash_wait = 4 Then
                System.Windows.Forms.MessageBox.Show(Me, My.Resources.Strings.UpgradedSuccessfullyAlert, My.Resources.Strings.DeviceSoftwareUpgrade, MessageBoxButtons.OK)
            Else
                Dim UpgradeFailureText As String = My.Resources.Strings.UpgradeFailureAlert + vbCrLf + My.Resources.Strings.RestartApplicationAlert + vbCrLf + My.Resources.Strings.ErrorStatusLabel


                ' Sound transfers and software transfers read the same codes differently. For
                ' example, 7 is a memory write error for sound but an EEPROM write error for
                ' software, and 6 falls to the generic communications error for sound only.
                If TestVer > 0 Then
                    Select Case flash_wait
                        Case 3
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.CommunicationTimeoutAlert
                        Case 7
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.MemoryWriteErrorAlert
                        Case 8
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.OutOfMemoryAlert
                        Case 9
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.DataChecksumErrorAlert
                        Case 11
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.CommunicationTimeoutAlert
                        Case 12
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.IncomaptibleSoundLibraryAlert
                        Case 13
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.DuplicateTagInMemoryAlert
                        Case Else
                            UpgradeFailureText &= My.Resources.Strings.CommunicationsErrorAlert
                    End Select
                Else
                    Select Case flash_wait
                        Case 5
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.DataChecksumErrorAlert
                        Case 6
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.FlashMemoryWritingErrorAlert
                        Case 7
                            UpgradeFailureText = UpgradeFailureText & My.Resources.Strings.EepromWritingErrorAlert

                        Case Else
                            UpgradeFailureText &= My.Resources.Strings.CommunicationsErrorAlert
                    End Select
                End If

                MsgBox(UpgradeFailureText, MsgBoxStyle.Exclamation, My.Resources.Strings.DeviceSoftwareUpgrade)
            End If

            ' FOFF is sent when the handshake stopped before completion (below 4) or in the middle
            ' of a sound stream (10). After success or a reported device error, flash_wait is only
            ' cleared.
            If flash_wait < 4 Or flash_wait = 10 Then
                flash_wait = 0
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 11", flash_wait))
                BootIgnored = True
                SendCommand(Commands.FOFF, 100, True, True)
                BootIgnored = False
            Else
                flash_wait = 0
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 12", flash_wait))
            End If
        End If
        ' Turns embossing back on when the directory dialog had switched it off (DirRet 2) and
        ' embossing is not disabled overall.
        If Not embOff And DirRet = 2 Then
            SendCommand(Commands.EMBOSSING_ON, 0, False, True)
            EmbosserStatusLabel.Enabled = True
            EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOn
            EmbosserStatusLabel.Enabled = False
            MnuMimicConnect.Enabled = False
            MnuMimicDisconnect.Enabled = True
            ImgConnected0(1).BringToFront()
        End If
        DirRet = 0
        ProgressDisplay.ShowCancelButton(True)
        DoProcessShow = False
    End Sub

    ''' <summary>
    ''' Disabling the timer first restarts the countdown from zero even if it is already running.
    ''' The waits in this file end when Enabled becomes False.
    ''' </summary>
    Friend Sub RestartWaitTimer(ByVal interval As Integer)
        WaitTimer.Enabled = False
        WaitTimer.Interval = interval
        WaitTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Restarts ReplyEndTimer the same way. HandleIncomingData and ShowData call this on each
    ''' chunk, so the timer measures quiet time since the last reply.
    ''' </summary>
    Friend Sub RestartReplyEndTimer(ByVal interval As Integer)
        ReplyEndTimer.Enabled = False
        ReplyEndTimer.Interval = interval
        ReplyEndTimer.Enabled = True
    End Sub

    ' Updates embosser status indicators to reflect newly enabled state
    Friend Sub DisplayEmbossingOn()
        ' Leaves the label disabled and showing EmbosserOn, makes Disconnect available instead of
        ' Connect, and raises the connected image.
        EmbosserStatusLabel.Enabled = True
        EmbosserStatusLabel.Text = My.Resources.Strings.EmbosserOn
        EmbosserStatusLabel.Enabled = False

        MnuMimicConnect.Enabled = False
        MnuMimicDisconnect.Enabled = True
        ImgConnected0(1).BringToFront()
    End Sub

    ' Enables necessary buttons in toolbar
    Friend Sub EnableButtonsAfterSendingFile()
        ' Emboss and Directory stay disabled in mimic mode. Save is re-enabled only when the
        ' terminal has content to clear, as indicated by MnuClearScreen. StartSending is cleared
        ' last.
        MnuSendText.Enabled = True
        MainToolbar.Buttons("TransmitTextFile").Enabled = True
        MainToolbar.Buttons("OpenLogFile").Enabled = True
        MainToolbar.Buttons("buttonDisplayFile").Enabled = True

        If mimicOn = False Then
            MainToolbar.Buttons("EmbossFile").Enabled = True
            MainToolbar.Buttons("Directory").Enabled = True
        End If

        If MnuClearScreen.Enabled Then MainToolbar.Buttons("SaveFile").Enabled = True
        StartSending = False
    End Sub

    ''' <summary>
    ''' Data is ByRef, so the cleaned text (backspaces applied, line feeds redone) flows back to the
    ''' caller. In MemFlash mode the text is passed through raw, with no cleanup, parsing or
    ''' display.
    ''' </summary>
    Private Sub HandleIncomingData(ByRef Data As String, ByVal TermSize As Integer, Optional ByVal filename As String = Nothing)
        Dim DataAfterParsing As String
        If Not MemFlash Then
            Data = TextParser.RemoveBackspaces(Data, TermSize, TxtTerm)
            Data = FileHandler.RedoLineFeeds(Data)
        End If
        '(parse and/or convert textual data)
        DataAfterParsing = If(MemFlash, Data, TextParser.Parse(Data))
        ' Handles generally echo of characters for binary transfers
        If ReceiveNoEcho Then
            ' In no-echo binary transfers, received text is only counted. ReplyEndTimer restarts on each
            ' chunk, so it fires only after a quiet gap (2 s for mimic or boot transfers).
            ReplyEndTimer.Enabled = False
            SentCharactersCount = SentCharactersCount + DataAfterParsing.Length
            If BootVersion Then
                ProgressDisplay.SetProgress(SentCharactersCount)
            End If
            If mimicOn Or BootVersion Then
                ReplyEndTimer.Interval = 2000
            End If
            ReplyEndTimer.Enabled = True
        ElseIf Not MemFlash Then
            If TxtTerm.ReadOnly = False Then
                DataAfterParsing = TextParser.ClearTextForDisplay(DataAfterParsing)
                TxtTerm.SelectedText = DataAfterParsing
            End If
        End If

        ' While a command reply is awaited, the cleaned but unparsed text is collected in TmpStr.
        ' Directory listings restart a 1 s quiet timer.
        If WaitCmd Then
            If DoDir Then RestartReplyEndTimer(1000)
            TmpStr = TmpStr & Data
        ElseIf filename <> Nothing Then
            Dim Res As MsgBoxResult = MsgBoxResult.Cancel
            Do
                Err.Clear()
                DataAfterParsing = TextParser.ClearTextForDisplay(DataAfterParsing)
                ' A boot-mode (binary) file is kept byte for byte: Asc undoes the Chr that built
                ' the text.
                If BootVersion Then
                    SaveBytesToFile(DataAfterParsing.Select(Function(c) CByte(Asc(c))).ToArray(), filename)
                Else
                    FileHandler.AppendTextToFile(filename, DataAfterParsing)
                End If
                If Err.Number <> 0 Then
                    Res = MsgBox(ErrorToString(), MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical)
                    If Res = MsgBoxResult.Cancel Then
                        MnuCloseLog_Click()
                    End If
                End If
            Loop Until Res = MsgBoxResult.Cancel
        End If
        If Not MemFlash Then
            ' In display-file or mimic mode ReplyEndTimer restarts on each chunk; otherwise the caret
            ' moves to the end to keep the latest text in view.
            If DisplayFile > 1 Or MimicDisplay Then
                RestartReplyEndTimer(5000)
            Else
                TxtTerm.SelectionStart = TxtTerm.Text.Length
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke. After logging, it routes each chunk by mode: a test
    ''' reply only sets MBOk; display-file or mimic mode goes to HandleIncomingData with the
    ''' incoming file name; the plain terminal trims and appends; and an awaited command reply is
    ''' collected in TmpStr.
    ''' </summary>
    Private Sub ShowData(ByVal Data As String)
        ' Every chunk is appended to input_log.txt in the current directory before any mode check,
        ' so test replies are logged too. A folder that cannot be written skips the log.
        On Error Resume Next
        File.AppendAllText("input_log.txt", Data)

        On Error GoTo ErrHandler

        If MBTest Then
            MBOk = True
            Exit Sub
        End If

        If DisplayFile > 1 Or MimicDisplay Then
            HandleIncomingData(Data, TermSize, IncomingFileName)
            Exit Sub
        End If
        If Not WaitCmd And Not SendFile And Not Module1.ReceiveFile Then
            If Not MemFlash Then
                TermSize = TxtTerm.Text.Length
                ' Trimming starts once the terminal holds more than 32768 characters, so the box
                ' does not grow without limit.
                If TermSize > 32768 Then
                    TxtTerm.Text = TxtTerm.Text.SubStr(2048, 0)
                    TermSize = TxtTerm.Text.Length
                End If
                TxtTerm.SelectionStart = TermSize
            End If
            HandleIncomingData(Data, TermSize, IncomingFileName)

        End If

        If WaitCmd Then
            If DoDir Then
                RestartReplyEndTimer(1000)
            End If
            TmpStr = TmpStr & Data
        End If

        Exit Sub

ErrHandler:
        If Err.Number = 28 Then
            ' On error 28 in display or mimic mode, the StartCmd "a" command is sent with MBTest
            ' set, so replies only set MBOk. The handler then waits until 2 s pass without a reply
            ' restarting ReplyEndTimer.
            If DisplayFile > 1 Or MimicDisplay Then
                MBTest = True
                SendCommand(StartCmd & "a", 0, False, False)
                RestartReplyEndTimer(2000)
                Cursor.Current = Cursors.Default
                While ReplyEndTimer.Enabled
                    Application.DoEvents()
                End While
                MBTest = False
            End If
        End If
    End Sub

    Private Sub AxMSCom_OnComm(eventSender As Object, eventArgs As System.IO.Ports.SerialDataReceivedEventArgs) Handles AxMSCom.DataReceived
        ' Only character events are read. Up to 1024 bytes go into the 1025-byte array, and only
        ' the count actually read is passed on.
        If eventArgs.EventType = IO.Ports.SerialData.Chars Then
            Dim data(0 To 1024) As Byte
            Dim intCount As Short = CShort(AxMSCom.Read(data, 0, 1024))
            If intCount <> 0 Then
                HandleIncommingDataBuffer(data, intCount)
            End If
        End If
    End Sub

    Public Sub HandleIncommingCntrlData(ByVal buffer() As Byte)
        ' The first byte is a control code: 2 connects, 3 and 200 disconnect from the internet
        ' server, and 100 closes the network adapter. Any other value is ignored.
        Select Case buffer(0)
            Case 2
                MnuMBConnect_Click(MnuMBConnect, New EventArgs, True)
            Case 3
                MBInternetDisconnect_FromSrv(MnuMBInternetDisconnect, New EventArgs)
            Case 100
                CloseNetworkAdapter()
            Case 200
                MBInternetDisconnect_FromSrv(MnuMBInternetDisconnect, New EventArgs)
        End Select
    End Sub
    Private Sub SaveBytesToFile(ByVal data() As Byte, ByVal filename As String)
        ' OpenWrite neither truncates nor replaces an existing file, and the Seek to End makes
        ' each call append.
        Dim outputFile As FileStream = File.OpenWrite(filename)
        outputFile.Seek(0, SeekOrigin.End)
        outputFile.Write(data, 0, data.Length)
        outputFile.Close()
    End Sub

    ''' <summary>
    ''' Builds a string with one character per byte, turning zero bytes into "?". The string then
    ''' either answers the boot handshake, is typed as keystrokes for Korean, or is sent to
    ''' ShowData.
    ''' </summary>
    Public Sub HandleIncommingDataBuffer(ByVal buffer() As Byte, ByVal length As Short)
        Dim s As String
        Dim x As Integer
        Dim str1 As String
        Dim n As Integer
        Dim chr1 As String
        s = Nothing
        For x = 0 To length - 1
            chr1 = (Chr(buffer(x)))
            Trace.TraceInformation("{0}, {1}", chr1, buffer(x))
            s = s & If(Asc(chr1) = 0, "?", chr1)
        Next
        ' During a boot handshake the code of the first character becomes the new state. For
        ' example, a reply byte 4 sets flash_wait to 4, which means success. get_permission takes
        ' the value instead whenever it is nonzero. This runs on the serial thread while the UI
        ' loops poll the field.
        If BootVersion And (flash_wait Or get_permission) <> 0 Then
            If get_permission <> 0 Then
                get_permission = Asc(s)
            Else
                flash_wait = Asc(s)
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 13", flash_wait))
            End If
        Else
            If ValidLanguage = Constants.KoreanLanguage And TestVer = 1 Then
                ' A pending KorCount discards the whole chunk and counts down by one.
                If KorCount > 0 Then
                    KorCount -= 1
                Else
                    KoreanKeyTimer.Enabled = True
                    For n = 0 To length - 1
                        str1 = Chr(buffer(n))
                        Select Case str1
                            ' ^, + and % are SendKeys modifiers, ~ is Enter, and braces,
                            ' parentheses and brackets are SendKeys syntax, so they are wrapped
                            ' in braces to be typed literally.
                            Case "^"
                                str1 = "{^}"
                            Case "+"
                                str1 = "{+}"
                            Case "%"
                                str1 = "{%}"
                            Case "~"
                                str1 = "{~}"
                            Case "{", "}", "(", ")", "[", "]"
                                str1 = "{" & str1 & "}"
                            Case Else
                                If (Asc(str1)) = 0 Then
                                    str1 = "?"
                                End If
                        End Select
                        SendKeys.SendWait(str1)
                    Next
                End If
            Else
                ' DataReceived runs on a worker thread, so display goes through Invoke onto the UI
                ' thread. ShowDataHandler must be assigned before any data arrives.
                Invoke(ShowDataHandler, New Object() {s})
            End If
        End If
    End Sub

End Class
