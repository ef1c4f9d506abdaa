' Sends a user-chosen file to the connected device, writing through AxMSCom or, in emulator mode,
' through WriteToEmulator. When BootVersion is set the file is firmware, sound or bootloader data;
' otherwise it is sent as plain terminal text. mnuSendText_Click picks the file, opens it into the
' shared handle hSend, runs the command handshake, then pushes the data in chunks while updating
' the frmCancelSend progress window. Flash progress is tracked in the shared flash_wait value:
' this code sets it at fixed points and otherwise waits for it to change by pumping DoEvents.
' HandleFileSentOrCancelled is the common exit that closes hSend, deletes any temporary file,
' restores the menus, sends the closing commands and reports the flash outcome from flash_wait.
Option Strict Off
Option Explicit On

Imports System.Diagnostics
Imports System.IO
Imports MBUtils

Partial Friend Class frmTerminal
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region

    'OLD CODE-------------------------------------------------------------------------
    Public Sub mnuSendText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSendText.Click
        'OLD CODE-------------------------------------------------------------------------
        On Error Resume Next

        ' With On Error Resume Next in force, a failing call does not stop the method. Err.Number
        ' is checked only after the file open and after each write, so errors from any other call
        ' pass unnoticed and the next line runs.
        Trace.WriteLine("mnuSendText_Click(...)")

        Dim IsSoundFileBeingSent As Boolean
        ' ModelUpdate is cleared at each start because it is shared state and is read again before
        ' hSend is closed on a refused flash.
        ModelUpdate = False

        Dim j As Integer
        Dim NoFile As Boolean
        Dim TextLine As String
        Dim TextLine2() As Byte

        Dim progressStep As Integer
        Dim DoMimic As Boolean

        DoMimic = False

        ' flash_wait starts at 0 so that an early exit through HandleFileSentOrCancelled skips the
        ' flash result message, which is shown only when flash_wait is above 0.
        flash_wait = 0
        Trace.WriteLine(String.Format("flash_wait = {0:d} - 3", flash_wait))

        ' GetTempFileName creates an empty file on disk, so it is called only just before the hex
        ' conversion. HandleFileSentOrCancelled deletes it when it exists.
        Dim tempFilename As String = Nothing

        ' Or is evaluated on both sides here; the result is True for either of the two sound
        ' connection types and selects the UploadSoundHeaders step later on.
        IsSoundFileBeingSent = ConnectionType = MBConnectionType.ProgramSounds Or ConnectionType = MBConnectionType.TestSounds

        ' In flashing mode, the dialogs shown depend on ConnectionType. In terminal mode, the send
        ' menu and toolbar button are disabled while the file is being chosen and are re-enabled
        ' at once if nothing is chosen.
        If BootVersion = True Then
            If IsSoundFileBeingSent Then
                Temp = AskForSoundFile()
            Else
                Select Case ConnectionType


                    Case MBConnectionType.TestSoftware
                        ' Cancelling the paging dialog ends the method before any file is asked
                        ' for.
                        If PagingSet.DefInstance.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub

                        Temp = AskForSoftwareFile()


                    Case MBConnectionType.Bload

                        Temp = AskForBootloaderFile()

                    Case Else


                        ' And binds tighter than Or, so this reads as (second character below "3"
                        ' And HVersion "F") Or (second character "3" or above And HVersion "L").
                        ' The comparison is between strings: "2" with "F" takes the serial dialog,
                        ' and so does "5" with "L"; "2" with "L" goes to the update/upgrade
                        ' dialog.
                        If Mid(VersionOld, 2, 1) < "3" And HVersion = "F" Or Mid(VersionOld, 2, 1) >= "3" And HVersion = "L" Then

                            If ShowSerialAndVersionDialog(SerialOld, VersionOld) = False Then Exit Sub

                            SerialTxt = SerialOld

                        Else

                            Dim upgradeLetter As String

                            upgradeLetter = HVersion

                            If ShowUpdateUpgradeDialog(ModelUpdate) = False Then Exit Sub

                            If ModelUpdate = True Then
                                ' On a model update the licence dialog must succeed.
                                ' HandleModelUpdate then takes over with SendFileName set from
                                ' VersionOld, and this method returns without opening any file.
                                If ShowLicenceNumberDialog() = False Then Exit Sub

                                ' Need to set the send filename
                                SendFileName = VersionOld


                                HandleModelUpdate()

                                Exit Sub
                            Else
                                If ShowSerialAndVersionDialog(SerialOld, VersionOld) = False Then Exit Sub
                            End If
                        End If


                        Temp = AskForSoftwareFile()

                End Select
            End If

            ' A Nothing result from any of the file dialogs ends the method before anything is
            ' opened or sent.
            If Temp Is Nothing Then Exit Sub
        Else
            mnuSendText.Enabled = False
            tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = False
            Temp = AskForSendFilename()
            If Temp Is Nothing Then
                mnuSendText.Enabled = True
                tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = True
                Exit Sub
            End If
        End If

        ' Only the upper-cased file name, without its folder, is kept. The flashing path cuts it
        ' down further before putting it into the vch command.
        SendFileName = System.IO.Path.GetFileName(Temp).ToUpper()
        ' hSend is a shared VB file number. HandleFileSentOrCancelled closes it and sets it to 0,
        ' and the byte-by-byte loop below tests it for nonzero.
        hSend = FreeFile()
        FileOpen((hSend), Temp, OpenMode.Binary, OpenAccess.Read)
        ' A nonzero Err.Number counts as True. tempFilename is still Nothing at this point, so
        ' File.Exists returns False and the cleanup deletes nothing.
        If Err.Number Then
            MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
            HandleFileSentOrCancelled(tempFilename, DoMimic)
            Exit Sub
        End If
        ' BufferInput holds the single byte read on each pass of the byte-by-byte terminal loop.
        Dim BufferInput As Byte = Nothing
        ' Before a terminal send over an open connection, MBDirView is shown with DirRet preset to
        ' 2. Afterwards, DirRet 0 cancels the send, DirRet 2 takes the "em off" branch, and any
        ' other value sends "em on". DirRet also decides in HandleFileSentOrCancelled whether "em
        ' on" is sent at the end, where it is then reset to 0.
        If MBOpen = True And BootVersion = False Then
            FromReceive = False
            DirRet = 2 : SendFile = True
            MBDirView.DefInstance.ShowDialog()
            If embOff = True Then
            Else
                If DirRet <> 2 Then
                    SendCommand2(StartCmd & "em on" & EndCmd, 0, False)
                Else
                    If MBNewVersion = True Then
                        SendCommand2(StartCmd & "em off" & EndCmd, 0, False)
                    End If
                    Text1.Enabled = True : Text1.Text = LoadString(110) : Text1.Enabled = False 'Terminal On
                    mnuMimicConnect.Enabled = True : mnuMimicDisconnect.Enabled = False
                    imgNotConnected.Item(1).BringToFront()
                End If
            End If
            If DirRet = 0 Then
                HandleFileSentOrCancelled(tempFilename, DoMimic)
                Exit Sub
            End If
        End If
        Dim file_size As Integer

        Dim MaxLineLength As Short

        ' SendFileName keeps its first seven characters, so "ABCDEFGH.HEX" becomes "ABCDEFG".
        ' Progress is refreshed every 5000 bytes.
        If BootVersion = True Then
            progressStep = 5000
            SendFileName = Mid(SendFileName, 1, 7)

            ' With TestVer above 0, the file is sent as it stands, with no hex conversion. The
            ' chunk size is BufferSize when it is set; otherwise it is 4 bytes with
            ' USBReliableTransfer and 128 without it.
            If TestVer > 0 Then
                BootIgnored = True
                SendCommand2(StartCmd & "flash" & EndCmd, 100, True)
                BootIgnored = False
                flash_wait = 1
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 4", flash_wait))

                If BufferSize = 0 Then
                    If Options.Caltelio.Port.USBReliableTransfer Then
                        MaxLineLength = 4
                    Else
                        MaxLineLength = 128
                    End If
                Else
                    MaxLineLength = BufferSize
                End If
            Else

                ' When ver_conflit reports a conflict, this exit closes hSend itself and returns
                ' without going through HandleFileSentOrCancelled.
                If (ConnectionType = MBConnectionType.ProgramSoftware AndAlso ver_conflit()) Then

                    FileClose(hSend)

                    Exit Sub

                End If

                ' For an ordinary firmware send, the device must first accept the vch command.
                ' MB25C models add a language step, and NoChange from that dialog ends the send.
                If BootLoad = False Then
                    If MB25C = True Then
                        SelLanguage.DefInstance.ShowDialog()
                        If NoChange = True Then
                            FileClose(hSend)
                            Exit Sub
                        End If
                    End If

                    flash_wait = 1
                    Trace.WriteLine(String.Format("flash_wait = {0:d} - 5", flash_wait))

                    BootIgnored = True
                    If HVersion = "L" And Mid(SendFileName, 2, 1) < "3" Then HVersion = "F" ' Convert model L firmware to model F
                    If MB25C = True Then
                        ' Chr(SLanguage + 48) turns a language index of 0 to 9 into the matching
                        ' digit character, so SLanguage 2 appends "2".
                        SendCommand2(StartCmd & "vch " & SendFileName & SerialTxt & HVersion & Chr(SLanguage + 48) & EndCmd, 1000, True)
                    Else
                        SendCommand2(StartCmd & "vch " & SendFileName & SerialTxt & HVersion & EndCmd, 1000, True)
                    End If
                    BootIgnored = False
                    ' Nothing in this loop changes flash_wait or checks CancelSend. It ends when
                    ' flash_wait is raised to 4 or more while DoEvents runs, or after 15 s without
                    ' an answer. A value of 5, or no answer, is handled as a refusal just below.
                    WaitTimer.Enabled = False : WaitTimer.Interval = 15000 : WaitTimer.Enabled = True
                    Do While flash_wait < 4 And WaitTimer.Enabled = True

                        System.Windows.Forms.Application.DoEvents()
                    Loop
                    ' A timeout leaves flash_wait below 4 and a refusal sets it to 5; both show
                    ' the refusal message and leave flash_wait unchanged.
                    If flash_wait = 5 Or flash_wait < 4 Then
                        If ModelUpdate = False Then FileClose(hSend)

                        MsgBox(LoadString(292) & vbCrLf & LoadString(293), MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                End If
                ' The flash command is sent with BootIgnored set around the call and flash_wait
                ' back at 1. The opened file is then closed, because HexToBin writes a converted
                ' copy into a new temporary file and that copy becomes hSend.
                BootIgnored = True
                flash_wait = 1
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 6", flash_wait))
                SendCommand2(StartCmd & "flash" & EndCmd, 100, True)
                BootIgnored = False
                StartTiming()
                FileClose(hSend)
                tempFilename = System.IO.Path.GetTempFileName()
                If HexToBin(Temp, tempFilename) Then
                    hSend = FreeFile()
                    FileOpen((hSend), tempFilename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                    ' The bootloader is sent in 14-byte chunks with progress every 100 bytes.
                    ' Firmware uses BufferSize, or 512 bytes when BufferSize is 0.
                    If BootLoad = True Then
                        progressStep = 100
                        MaxLineLength = 14
                    Else
                        If BufferSize = 0 Then
                            MaxLineLength = 512
                        Else
                            MaxLineLength = BufferSize
                        End If
                    End If
                Else
                    ' If the conversion fails, NoFile is set. It is acted on only after the wait
                    ' for flash_wait to reach 2 further down.
                    flash_wait = 0
                    Trace.WriteLine(String.Format("flash_wait = {0:d} - 7", flash_wait))

                    NoFile = True
                End If

            End If
        Else
            'OLD CODE-------------------------------------------------------------------------
            If Me.AccessibleName = "usb" And Options.Caltelio.Port.USBReliableTransfer = False Then
                ' MaxLineLength is used only by the USB loop; the serial terminal loop reads one
                ' byte at a time regardless.
                MaxLineLength = 28
            Else
                MaxLineLength = 1
            End If
            'OLD CODE-------------------------------------------------------------------------
            tbrToolbar.Buttons.Item("OpenLogFile").Enabled = False
            tbrToolbar.Buttons.Item("buttonDisplayFile").Enabled = False
            If mimicOn = False Then

                tbrToolbar.Buttons.Item("EmbossFile").Enabled = False
                tbrToolbar.Buttons.Item("Directory").Enabled = False


            End If
            If mnuClearScreen.Enabled = True Then tbrToolbar.Buttons.Item("SaveFile").Enabled = False
            StartSending = True
            'OLD CODE-------------------------------------------------------------------------
        End If

        If ValidPort = True Then
        End If

        ' CancelSend is cleared before sending; the loops below stop when it turns True. LOF gives
        ' the file length in bytes.
        CancelSend = False
        file_size = LOF(hSend)

        ' The caption of the progress window depends on the mode; mimic sends take priority over
        ' every other case.
        If mimicOn = True Then
            DoMimic = True
            frmCancelSend.DefInstance.Text = LoadString(153)
        Else
            If BootVersion = True Then
                If TestVer > 0 Then
                    frmCancelSend.DefInstance.Text = LoadString(279)
                Else
                    If BootLoad = True Then
                        frmCancelSend.DefInstance.Text = LoadString(280)
                    Else
                        frmCancelSend.DefInstance.Text = LoadString(151)
                    End If
                End If
            Else
                frmCancelSend.DefInstance.Text = LoadString(154)
            End If
        End If
        ' In flashing mode the cancel button starts hidden and is shown again just before the data
        ' loop. A bootloader or firmware flash measures progress against startadd instead of the
        ' file length.
        If BootVersion = True Then
            If TestVer > 0 Then
                frmCancelSend.DefInstance.Label1.Text = LoadString(295) & Temp
                frmCancelSend.DefInstance.Label2.Text = LoadString(296)
                frmCancelSend.DefInstance.ProgressBar1.Maximum = file_size
            Else
                frmCancelSend.DefInstance.Label1.Text = LoadString(298) & Temp
                frmCancelSend.DefInstance.Label2.Text = LoadString(299)
                frmCancelSend.DefInstance.ProgressBar1.Maximum = startadd
            End If


            frmCancelSend.DefInstance.Command1.Visible = False
        Else
            frmCancelSend.DefInstance.Label1.Text = LoadString(119) & Temp
            frmCancelSend.DefInstance.Label2.Text = LoadString(120)
            frmCancelSend.DefInstance.ProgressBar1.Maximum = file_size

            frmCancelSend.DefInstance.Command1.Visible = True
        End If
        frmCancelSend.DefInstance.Command1.Text = LoadString(26)
        frmCancelSend.DefInstance.ProgressBar1.Value = 1
        frmCancelSend.DefInstance.Show(Me)
        DoProcessShow = True
        ' DTR is dropped and raised again before the send.
        If ValidPort = True Then
            AxMSCom.DtrEnable = False
            AxMSCom.DtrEnable = True
        End If
        ' Outside mimic and flashing mode, the port is switched off for the send.
        ' HandleFileSentOrCancelled later switches it on or off according to Echo.
        If DoMimic = False Then
            If BootVersion = False Then
                SendCommand2(StartCmd & MBPort & " off" & EndCmd, 0, False)
            End If
        End If
        ' A pending begin command for VZ80File is sent once, and the flag is cleared so it is not
        ' sent again.
        If VZ80 = True Then
            SendCommand2(StartCmd & "begin " & VZ80File & EndCmd, 1000, False) : VZ80 = False
        End If

        ' In the chunked loops, SCount is the position at the last progress update and j is the
        ' read position. In the byte-by-byte loop the two roles are swapped.
        SCount = 0
        j = 0

        ' VB file positions start at 1, so this returns to the first byte before reading.
        Seek(hSend, 1)
        If BootVersion = True Then
            If TestVer = 0 Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                ' This wait ends only when flash_wait reaches 2 or more. It has no timer and does
                ' not look at CancelSend; each pass pumps events and sleeps 100 ms.
                While flash_wait < 2
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(100)
                End While
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                If NoFile = True Then
                    HandleFileSentOrCancelled(tempFilename, DoMimic)
                    Exit Sub
                End If
                frmCancelSend.DefInstance.Command1.Visible = False
                BootIgnored = True
                ' After "flash" plus flash_cmd is sent, the code waits for flash_wait to reach 3
                ' or for a cancel. From then on, file_size is replaced by startadd, so only that
                ' many bytes are counted as the data to send.
                SendCommand2(StartCmd & "flash" & flash_cmd & EndCmd, 1000, True)
                BootIgnored = False
                While (flash_wait < 3 And CancelSend = False)
                    System.Windows.Forms.Application.DoEvents()
                End While
                If CancelSend = True Then
                    flash_wait = 0
                    Trace.WriteLine(String.Format("flash_wait = {0:d} - 8", flash_wait))

                    HandleFileSentOrCancelled(tempFilename, DoMimic)
                    Exit Sub
                End If
                frmCancelSend.DefInstance.Label2.Text = LoadString(300)
                file_size = startadd
                StartTiming()
            Else
                ' With TestVer, startadd is set one past the file length so that the j >= startadd
                ' test never ends the loop early. For example, a 1000-byte file gives a startadd
                ' of 1001.
                startadd = file_size + 1
            End If

            frmCancelSend.DefInstance.Command1.Visible = True
            ' FileGet fills a byte array to its full length, so the array size decides how many
            ' bytes each read takes.
            ReDim TextLine2(MaxLineLength - 1)
            If IsSoundFileBeingSent = True Then
                ' The sound headers are read from hSend and sent first, and flash_wait must then
                ' be exactly 2. The value 10 set afterwards is the only one that lets the TestVer
                ' loop below go past its first chunk.
                UploadSoundHeaders(hSend)
                If CancelSend = True Or flash_wait <> 2 Then

                    HandleFileSentOrCancelled(tempFilename, DoMimic)

                    Exit Sub

                End If
                IsSoundFileBeingSent = False
                flash_wait = 10
                Trace.WriteLine(String.Format("flash_wait = {0:d} - 9", flash_wait))
                frmCancelSend.DefInstance.Label2.Text = LoadString(297)
                ReDim TextLine2(MaxLineLength - 1)
                StartTiming()
            End If
            ' Loc gives the number of bytes read so far. For example, a 1200-byte file read in
            ' 512-byte chunks is at 0, 512 and then 1024, where 176 bytes remain; the array is
            ' resized to 176, and a pass that finds 0 bytes left ends the loop.
            While (EOF(hSend) = True Or j >= startadd Or CancelSend = True) = False
                j = Loc(hSend)
                If (file_size - j <= MaxLineLength) Then
                    MaxLineLength = (file_size - j)
                    ReDim TextLine2(MaxLineLength - 1)
                End If
                ' Progress refreshes every progressStep bytes: 5000 normally, 100 for the bootloader.
                ' The bar shows SCount from before the update, so it trails Label3 by one step.
                If j - SCount >= progressStep Then
                    frmCancelSend.DefInstance.Label3.Text = Str(j)
                    frmCancelSend.DefInstance.ProgressBar1.Value = SCount
                    SCount = j
                End If
                If MaxLineLength > 0 Then
                    FileGet(hSend, TextLine2)
                Else
                    Exit While
                End If
                Dim array_offset As Integer = Nothing
                ' mbEmulatorMode 0 writes to the serial control; any other value sends the chunk
                ' to the emulator.
                If mbEmulatorMode = 0 Then
                    Trace.WriteLine(String.Format("AxMSCom.Write(...,...,{0:d}) - 4", TextLine2.Length))
                    AxMSCom.Write(TextLine2, 0, TextLine2.Length)
                Else
                    WriteToEmulator(TextLine2, 0, TextLine2.Length)
                End If
                If Err.Number Then
                    MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                    Exit While
                End If
                ' Each chunk is followed by WaitForAllDataSentOrCancel before the cancel flags are
                ' read.
                WaitForAllDataSentOrCancel()
                ' A cancel with ProFinished set closes the file, deletes the temporary copy and
                ' closes this form without the shared cleanup.
                If CancelSend = True And ProFinished = True Then
                    FileClose(hSend)
                    If System.IO.File.Exists(tempFilename) Then System.IO.File.Delete(tempFilename)
                    Close()
                    Exit Sub
                End If
                ' A cancel with flash_wait at 0 is not handled here; the loop condition ends the
                ' loop on its next test instead.
                If CancelSend = True Then
                    If flash_wait > 0 Then

                        flash_wait = 0
                        Trace.WriteLine(String.Format("flash_wait = {0:d} - 10", flash_wait))

                        HandleFileSentOrCancelled(tempFilename, DoMimic)

                        Exit Sub

                    End If
                End If
                ' With TestVer, the loop continues only while flash_wait stays at 10. Any other
                ' value after a chunk ends the loop, and HandleFileSentOrCancelled reports that
                ' value.
                If TestVer > 0 Then
                    If flash_wait = 10 Then
                    Else
                        Exit While
                    End If
                End If
            End While
            ' This waits up to 15 s for flash_wait to reach 4. Nothing inside the loop clears
            ' WaitTimer.Enabled, so the loop ends only when the timer is disabled or flash_wait
            ' becomes 4.
            WaitTimer.Enabled = False : WaitTimer.Interval = 15000 : WaitTimer.Enabled = True
            While WaitTimer.Enabled = True
                System.Windows.Forms.Application.DoEvents()
                If flash_wait = 4 Then

                    Exit While

                End If
            End While

        ElseIf Me.AccessibleName = "usb" Then

            ' The USB path reads chunks of up to MaxLineLength characters into Temp. It writes
            ' them only when ValidPort is set, and refreshes progress every 100 bytes.
            StartTiming()
            While (EOF(hSend) = True Or CancelSend = True) = False
                j = Loc(hSend)

                ' Here the chunk shrinks only when fewer bytes remain than its size. For example,
                ' 20 bytes left with a size of 28 gives a last chunk of 20.
                If (file_size - j < MaxLineLength) Then MaxLineLength = (file_size - j)
                If j - SCount >= 100 Then
                    frmCancelSend.DefInstance.Label3.Text = Str(j)
                    frmCancelSend.DefInstance.ProgressBar1.Value = SCount
                    SCount = j
                End If
                If MaxLineLength > 0 Then
                    ' Space gives Temp the chunk length, and FileGet reads as many characters as
                    ' the string holds.
                    Temp = Space(MaxLineLength)
                    FileGet(hSend, Temp)
                Else
                    Exit While

                End If
                If ValidPort = True Then

                    ' Each chunk is passed to scan_screen_string before it is written to the port
                    ' or the emulator.
                    scan_screen_string(Temp)

                    If mbEmulatorMode > 0 Then
                        WriteToEmulator(Temp)
                    Else

                        Trace.WriteLine("AxMSCom.Write(Temp)")


                        AxMSCom.Write(Temp)
                    End If
                End If

                If Err.Number Then
                    MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)

                    Exit While

                End If
                If mbEmulatorMode = 0 Then
                    WaitForAllDataSentOrCancel()
                End If

                If CancelSend = True Then

                    If ProFinished = True Then
                        FileClose(hSend)
                        Close()

                        Exit Sub

                    End If
                End If
            End While
            ' After the USB loop, events are pumped until WaitTimer turns itself off, about 200
            ' ms.
            WaitTimer.Enabled = False : WaitTimer.Interval = 200 : WaitTimer.Enabled = True
            While WaitTimer.Enabled = True

                System.Windows.Forms.Application.DoEvents()

            End While
        Else
            StartTiming()
            ' Integers and Booleans combine bitwise here, and Not binds tighter than And. True is
            ' -1, so with hSend 2 and neither EOF nor CancelSend set the test is 2 And -1 And -1 =
            ' 2, which is nonzero. A zero hSend stops the loop.
            While (hSend And Not EOF(hSend) And Not CancelSend)
                FileGet(hSend, BufferInput)
                ' SCount counts bytes sent. Reading past file_size ends the loop, and j marks the
                ' last progress update, made every 100 bytes.
                SCount = SCount + 1
                If SCount - j >= 100 Then
                    frmCancelSend.DefInstance.Label3.Text = Str(SCount)
                    frmCancelSend.DefInstance.ProgressBar1.Value = SCount
                    j = SCount
                End If
                ' Chr turns the byte just read into a one-character string for scan_screen_string
                ' and the write.
                TextLine = Chr(BufferInput)
                If SCount > file_size Then Exit While
                If ValidPort = True Then
                    scan_screen_string(TextLine)
                    If mbEmulatorMode = 0 Then
                        Trace.WriteLine("AxMSCom.Write(TextLine)")
                        AxMSCom.Write(TextLine)
                    Else
                        WriteToEmulator(TextLine)
                    End If
                End If

                If Err.Number Then
                    MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                    Exit While
                End If
                WaitForAllDataSentOrCancel()
                If CancelSend = True Then
                    If ProFinished = True Then
                        FileClose(hSend)
                        Close()
                        Exit Sub
                    End If
                End If
            End While
        End If

        ' Every path that reaches the end of the method cleans up here, whether the send finished,
        ' failed to write, or was cancelled without ProFinished.
        HandleFileSentOrCancelled(tempFilename, DoMimic)

    End Sub

    ''' <summary>
    ''' Closes hSend, deletes tmp_filename if it exists and sets hSend to 0. Outside flashing mode
    ''' it restores the menus and toolbar, pauses for about a second unless to_mimic, then sends
    ''' "end" and the port command. In flashing mode it shows success when flash_wait is 4,
    ''' otherwise a failure message chosen by flash_wait, sends "foff" for values below 4 or equal
    ''' to 10, and resets flash_wait to 0. It always sets CancelSend, closes the progress window and
    ''' resets DirRet.
    ''' </summary>
    Private Sub HandleFileSentOrCancelled(ByVal tmp_filename As String, ByVal to_mimic As Boolean)

        Trace.WriteLine("HandleFileSentOrCancelled()")

        Dim Message As String

        FileClose(hSend)

        If System.IO.File.Exists(tmp_filename) Then
            System.IO.File.Delete(tmp_filename)
        End If

        hSend = 0

        ' Label3 shows the final SCount before the window closes.
        frmCancelSend.DefInstance.Label3.Text = Str(SCount)
        If BootVersion = False Then
            mnuSendText.Enabled = True
            tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = True
            tbrToolbar.Buttons.Item("OpenLogFile").Enabled = True
            tbrToolbar.Buttons.Item("buttonDisplayFile").Enabled = True
            If mimicOn = False Then


                tbrToolbar.Buttons.Item("EmbossFile").Enabled = True
                tbrToolbar.Buttons.Item("Directory").Enabled = True


            End If
            If mnuClearScreen.Enabled = True Then tbrToolbar.Buttons.Item("SaveFile").Enabled = True
            StartSending = False
        End If
        ' CancelSend is set so that any loop still checking it stops.
        CancelSend = True

        frmCancelSend.DefInstance.Close()

        If to_mimic = False Then
            If BootVersion = False Then
                ' Events are pumped for about a second before "end" is sent.
                WaitTimer.Enabled = False : WaitTimer.Interval = 1000 : WaitTimer.Enabled = True
                While WaitTimer.Enabled = True
                    System.Windows.Forms.Application.DoEvents()
                End While
                SendCommand2(StartCmd & "end" & EndCmd, 0, False)
            End If
        End If

        If BootVersion = False Then
            ' Echo decides whether the port is left off or switched back on.
            If Echo = True Then
                SendCommand2(StartCmd & MBPort & " off" & EndCmd, 0, False)
            Else
                SendCommand2(StartCmd & MBPort & " on" & EndCmd, 0, False)
            End If
        Else
            If flash_wait > 0 Then
                If flash_wait = 4 Then
                    MessageBox.Show(Me, LoadString(301), LoadString(285), MessageBoxButtons.OK)
                Else
                    ' Which text is appended depends on TestVer. For example, flash_wait 3 with
                    ' TestVer appends LoadString(304), while flash_wait 7 without TestVer appends
                    ' LoadString(312); a value with no entry of its own falls back to
                    ' LoadString(310).
                    Message = LoadString(302) & vbCrLf & LoadString(293) & vbCrLf & LoadString(303)
                    If TestVer > 0 Then
                        If flash_wait = 3 Or flash_wait = 11 Then
                            Message = Message & LoadString(304)
                        ElseIf flash_wait = 7 Then
                            Message = Message & LoadString(305)
                        ElseIf flash_wait = 8 Then
                            Message = Message & LoadString(306)
                        ElseIf flash_wait = 9 Then
                            Message = Message & LoadString(307)
                        ElseIf flash_wait = 12 Then
                            Message = Message & LoadString(308)
                        ElseIf flash_wait = 13 Then
                            Message = Message & LoadString(309)
                        Else
                            Message = Message & LoadString(310)
                        End If
                    Else
                        If flash_wait = 5 Then
                            Message = Message & LoadString(307)
                        ElseIf flash_wait = 6 Then
                            Message = Message & LoadString(311)
                        ElseIf flash_wait = 7 Then
                            Message = Message & LoadString(312)
                        Else
                            Message = Message & LoadString(310)
                        End If
                    End If
                    MsgBox(Message, MsgBoxStyle.Exclamation, LoadString(285))
                End If
                ' "foff" is sent only for values below 4 or equal to 10, so flash_wait 3 sends it
                ' and 7 does not. Both branches leave flash_wait at 0.
                If flash_wait < 4 Or flash_wait = 10 Then
                    flash_wait = 0
                    Trace.WriteLine(String.Format("flash_wait = {0:d} - 11", flash_wait))

                    BootIgnored = True
                    SendCommand2(StartCmd & "foff" & EndCmd, 100, True)
                    BootIgnored = False
                Else
                    flash_wait = 0
                    Trace.WriteLine(String.Format("flash_wait = {0:d} - 12", flash_wait))

                End If
            End If
        End If
        ' When embOff is not set and the directory dialog returned 2, "em on" is sent and the
        ' connected indicators are restored. This undoes the "em off" branch taken before the
        ' send.
        If embOff = False And DirRet = 2 Then
            SendCommand2(StartCmd & "em on" & EndCmd, 0, False)
            Text1.Enabled = True : Text1.Text = LoadString(109) : Text1.Enabled = False
            mnuMimicConnect.Enabled = False : mnuMimicDisconnect.Enabled = True
            imgConnected.Item(1).BringToFront()
        End If
        ' DirRet is reset and the cancel button is shown again, so the next send starts with these
        ' in their initial state.
        DirRet = 0
        frmCancelSend.DefInstance.Command1.Visible = True

        DoProcessShow = False

    End Sub
End Class
