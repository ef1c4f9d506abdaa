' Sends text files byte by byte to a device over a serial port or to an emulator, and saves or
' appends text files with line breaks normalized to CRLF. SendTextFile and EmbossFile prepare the
' port and the progress window, then both hand off to SendFileToTutor. SendFileToTutor builds one
' byte stream (optional preamble, file bytes, trailing board-mode commands), converts it to the
' code page in CurrentEncoding, remaps each byte through ScanCharacterMap and writes it singly.
' The shared flag CancelSend must be False before that loop starts and is set True when it ends.
' After SendTextFile's send, HandleFileSentOrCancelled restores port and embossing modes and sends
' the closing commands.
Imports System.IO
Imports System.Text

Class FileHandler
    ''' <summary>
    ''' Cast with CInt to the code page number that SendFileToTutor converts the outgoing stream
    ''' into.
    ''' </summary>
    Friend Shared CurrentEncoding As MBComm.CodePage = MBComm.CodePage.WesternEuropean
    ''' <summary>
    ''' When True, SendFileToTutor prefixes the stream with seven "0" characters;
    ''' HandleFileSentOrCancelled clears it, so the preamble goes with one send only.
    ''' </summary>
    Friend Shared ForwardTranslation As Boolean = False
    Friend Shared LastForward As Int16 = 0
    ''' <summary>
    ''' Each access goes through ProgressWindow.Instance, which builds a new window when the last
    ''' one is Nothing or disposed; closing a window shown with Show disposes it, so the next send
    ''' gets a fresh window.
    ''' </summary>
    Private Shared ReadOnly Property ProgressDisplay As ProgressWindow
        Get
            Return ProgressWindow.Instance
        End Get
    End Property
    ''' <summary>
    ''' Deletes every LF, then turns each CR into CRLF; "a\r\nb" stays "a\r\nb", but a lone LF is
    ''' lost, so "a\nb" becomes "ab".
    ''' </summary>
    Friend Shared Function RedoLineFeeds(ByVal source As String) As String
        Dim work As String
        work = source
        work = work.Replace(vbLf, vbNullString)
        work = work.Replace(vbCr, vbCrLf)
        RedoLineFeeds = work
    End Function
    ''' <summary>
    ''' Deletes every CR, then turns each LF into CRLF; "a\r\nb" stays intact and "a\nb" becomes
    ''' "a\r\nb", while a lone CR is dropped, so "a\rb" becomes "ab".
    ''' </summary>
    Friend Shared Function ClearNewLines(ByVal source As String) As String
        Dim work As String
        work = source
        work = work.Replace(vbCr, vbNullString)
        work = work.Replace(vbLf, vbCrLf)
        ClearNewLines = work
    End Function
    ''' <summary>
    ''' Overwrites any existing file with the CRLF-normalized text.
    ''' </summary>
    Friend Shared Sub SaveTextFile(ByVal filename As String, ByVal text As String)
        text = ClearNewLines(text)
        File.WriteAllText(filename, text)
    End Sub
    ''' <summary>
    ''' Appends to log.txt in the current working directory, opening and closing it on each call;
    ''' SendFileToTutor calls it once per sent byte.
    ''' </summary>
    Friend Shared Sub SaveToLog(ByVal character As String)
        File.AppendAllText("log.txt", character)
    End Sub
    Friend Shared Sub AppendTextToFile(ByVal filename As String, ByVal text As String)
        text = ClearNewLines(text)
        If File.Exists(filename) Then
            File.AppendAllText(filename, text)
        Else
            File.WriteAllText(filename, text)
        End If
    End Sub
    ''' <summary>
    ''' Decodes the bytes from the given code page (1250 unless passed) and re-encodes them in
    ''' resultEncoding.
    ''' </summary>
    Friend Shared Function ReConvertBytes(ByVal bytes() As Byte, ByVal resultEncoding As System.Text.Encoding, Optional ByVal inputCodePage As Integer = 1250) As Byte()
        Dim sourceEncoding As Encoding = Encoding.GetEncoding(inputCodePage)
        Return Encoding.Convert(sourceEncoding, resultEncoding, bytes)
    End Function
    ''' <summary>
    ''' Inverse of ReConvertBytes: decodes with inputEncoding and encodes into the given code page;
    ''' SendFileToTutor uses it to turn its UTF-8 stream into CurrentEncoding.
    ''' </summary>
    Friend Shared Function ConvertBytes(ByVal bytes() As Byte, ByVal inputEncoding As Encoding, Optional ByVal outputCodePage As Integer = 1250) As Byte()
        Dim resultEncoding As Encoding = Encoding.GetEncoding(outputCodePage)
        Return Encoding.Convert(inputEncoding, resultEncoding, bytes)
    End Function
    ''' <summary>
    ''' Order matters: the old EBDNO file is deleted and embossing and port mode are switched off
    ''' before the transfer opens. The transfer is closed and the modes restored before the user is
    ''' asked whether to print EBDNO.
    ''' </summary>
    Friend Shared Sub FakeSaveFile(ByVal filename As String, ByRef AxMSCom As MBSerialPort, ByRef terminal As FrmTerminal)
        SendCommand(Commands.DELETE_FILE & " EBDNO", 0, False, True)
        SendCommand(Commands.EMBOSSING_OFF, 0, False, True)
        SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
        Threading.Thread.Sleep(1000)
        SendCommand(Commands.BEGIN_FILE_TRANSFER & " EBDNO", 1000, False, True)
        EmbossFile(filename, AxMSCom, terminal)
        SendCommand(Commands.END_FILE_TRANSFER, 0, False, True)
        SendCommand(MBPort & " " & Commands.MODE_ON, 0, False, True)
        SendCommand(Commands.EMBOSSING_ON, 0, False, True)
        If MsgBoxResult.Yes = MsgBox(My.Resources.Strings.ConfirmEmbossing, MsgBoxStyle.YesNo, My.Resources.Strings.FileTransfer) Then
            SendCommand(Commands.PRINT & " EBDNO", 0, False, True)
        End If
    End Sub
    ''' <summary>
    ''' Under On Error Resume Next a failing Close or Open still leads on to the send.
    ''' Int32.MaxValue only seeds the progress bar until SendFileToTutor sets the real maximum.
    ''' Outside emulator mode the port is reopened, and a valid port has DTR dropped and raised
    ''' first.
    ''' </summary>
    Friend Shared Sub EmbossFile(ByVal filename As String, ByRef AxMSCom As MBSerialPort, ByRef terminal As FrmTerminal)
        On Error Resume Next
        Dim Title As String = My.Resources.Strings.EmbossFileOnDevice
        Dim TransmissionType As String = My.Resources.Strings.TransmittingTextFile
        Dim ProgressLabel As String = My.Resources.Strings.CharacterSend
        ProgressDisplay.Display(Title, TransmissionType, filename, ProgressLabel, Int32.MaxValue, terminal)
        If ValidPort Then
            If mbEmulatorMode = 0 Then
                AxMSCom.Close()
                AxMSCom.Open()
            End If
            AxMSCom.DtrEnable = False
            AxMSCom.DtrEnable = True
        End If
        SendFileToTutor(filename, AxMSCom, terminal, True)
        ' HandleFileSentOrCancelled sends EMBOSSING_ON only when DirRet is 2, so clearing it here
        ' keeps a later send from doing that.
        DirRet = 0
    End Sub
    ''' <summary>
    ''' Treats the file's bytes as UTF-8. Sending stops at the end of the stream, when CancelSend
    ''' turns True, or when Err holds an error. It ends with CancelSend True and the progress window
    ''' closed.
    ''' </summary>
    Friend Shared Sub SendFileToTutor(ByVal filename As String, ByRef AxMSCom As MBSerialPort, ByRef terminal As FrmTerminal, Optional ByVal emboss As Boolean = False)
        Dim preamble As String = If(ForwardTranslation, "0000000", "")
        Dim bytePreamble() As Byte = System.Text.Encoding.UTF8.GetBytes(preamble)
        Dim fileAsBytes() As Byte = File.ReadAllBytes(filename)
        fileAsBytes = bytePreamble.Concat(fileAsBytes).ToArray()
        ' Appended after the file: BOARD_MODE, then MODE_ON and MODE_OFF for a usb port, then
        ' BOARD_MODE again; these bytes also pass through conversion and ScanCharacterMap.
        Dim boardStop As String = Commands.Wrap(Commands.BOARD_MODE)
        If MBPort = "usb" Then
            boardStop &= Commands.Wrap(MBPort & " " & Commands.MODE_ON)
            boardStop &= Commands.Wrap(MBPort & " " & Commands.MODE_OFF)
        End If
        boardStop &= Commands.Wrap(Commands.BOARD_MODE)
        Dim byteBoardStop() As Byte = Encoding.UTF8.GetBytes(boardStop)
        fileAsBytes = fileAsBytes.Concat(byteBoardStop).ToArray()
        Dim codepage As Int32 = CInt(CurrentEncoding)
        ' The converted length, not the file size given to Display, becomes the progress maximum,
        ' since it includes the preamble and board commands and conversion can change byte counts.
        Dim fileContent() As Byte = ConvertBytes(fileAsBytes, System.Text.Encoding.UTF8, codepage)
        Dim iMaxChars As Integer = fileContent.Length
        ProgressDisplay.SetProgressMaximum(iMaxChars)
        Dim ptr As Integer = 0
        terminal.SentCharactersCount = 0
        ' Each pass sends at most one byte, so ptr is the count of bytes sent and is copied into
        ' SentCharactersCount.
        While ptr < iMaxChars And Not CancelSend
            ProgressDisplay.SetProgress(ptr)
            If ValidPort Then
                Dim id As Byte = fileContent(ptr)

                ' Remapping applies to the already converted byte, and the mapped byte is what
                ' gets logged and sent.
                id = ScanCharacterMap(id)
                SaveToLog(Convert.ToChar(id).ToString)
                If mbEmulatorMode > 0 Then
                    WriteToEmulator(id)
                Else
                    Dim data(1) As Byte
                    data(0) = id
                    AxMSCom.Write(data, 0, 1)
                End If
                ptr += 1
                terminal.SentCharactersCount = ptr
            End If
            If Err.Number <> 0 Then
                MsgBox(ErrorToString, MsgBoxStyle.Exclamation)
                Exit While
            End If
            ' On a real port the loop waits for the write to drain, or for a cancel, before the
            ' next byte.
            If mbEmulatorMode = 0 Then
                terminal.WaitForAllDataSentOrCancel()
            End If
            If Module1.CancelSend And terminal.ProFinished Then
                terminal.Close()
            End If
            ' Restarts WaitTimer at 200 ms and pumps UI messages until it is disabled, so the
            ' Cancel button can set CancelSend between bytes; if the timer stops after one
            ' interval, a 1,000-byte stream takes at least 200 seconds.
            terminal.WaitTimer.Enabled = False
            terminal.WaitTimer.Interval = 200
            terminal.WaitTimer.Enabled = True
            Do While terminal.WaitTimer.Enabled
                Application.DoEvents()
            Loop
        End While
        ' Set whether the loop finished or was cancelled; ProgressWindow's Deactivate handler
        ' stops re-showing the window once CancelSend is True.
        CancelSend = True
        ProgressDisplay.SetProgress(terminal.SentCharactersCount)
        ProgressDisplay.Close()
        terminal.DoProcessShow = False
    End Sub
    ''' <summary>
    ''' Branches are tested in order and the first match wins. For example, 128 becomes 223 for
    ''' every language. Likewise, 247 becomes 246 for all but Greek and Arabic, even for Russian,
    ''' whose shift would otherwise give 215. Index is read but never changed despite ByRef.
    ''' </summary>
    Friend Shared Function ScanCharacterMap(ByRef Index As Byte) As Byte
        If Index = 128 Then
            'euro je na adrese 128
            Return 223
        ElseIf Index = 247 And Not (ValidLanguage = Constants.GreekLanguage Or ValidLanguage = Constants.ArabicLanguage) Then
            'divide je na adrese 247 
            Return 246
        ElseIf Index = 245 And ValidLanguage = Constants.FinnishLanguage Then
            Return 224
        ElseIf Index = 246 And ValidLanguage = Constants.FinnishLanguage Then
            Return 225
        ElseIf Index = 252 And ValidLanguage = Constants.FinnishLanguage Then
            Return 226
        ElseIf Index = 255 And ValidLanguage = Constants.FinnishLanguage Then
            Return 227
        ElseIf Index = 164 And ValidLanguage = Constants.DutchLanguage Then
            Return 251
        ElseIf ValidLanguage = Constants.GreekLanguage Then
            ' Greek bytes 193 to 254 index GreekCharacterMap from 0, so 200 reads entry 7; 255 and
            ' bytes up to 192 pass through.
            If Index > 192 And Index < 255 Then
                Return Constants.GreekCharacterMap(Index - 193)
            Else
                Return Index
            End If
        ElseIf ValidLanguage = Constants.RussianLanguage Then
            ' Russian bytes from 224 move down by 32, so 230 becomes 198.
            If Index >= 224 Then
                Return CByte(Index - 32)
            Else
                Return Index
            End If
        ElseIf ValidLanguage = Constants.SpanishLanguage And Index = 161 Then
            Return 197
        ElseIf ValidLanguage = Constants.SpanishLanguage And Index = 191 Then
            Return 198
        ElseIf ValidLanguage = Constants.FrenchLanguage And Index = 140 Then
            Return 159
        ElseIf Not (ValidLanguage = Constants.PolishLanguage Or ValidLanguage = Constants.SriLankaLanguage Or ValidLanguage = Constants.ArabicLanguage Or ValidLanguage = Constants.CzechLanguage Or ValidLanguage = Constants.LatvianLanguage Or ValidLanguage = Constants.SlovenianLanguage) Then
            ' Index 161 reads entry 0 and 255 reads entry 94, so the table needs at least 95
            ' entries; lower bytes pass through.
            If Index >= 161 And Index <= 261 Then
                Return Constants.EuropeanCharacterMap(Index - 161)
            ElseIf Index < 161 Then
                Return Index
            Else
                Return 0
            End If
        Else
            Return Index
        End If
    End Function
    ''' <summary>
    ''' Under On Error Resume Next a failing statement does not stop the method; an error is shown
    ''' after the send, and HandleFileSentOrCancelled always runs at the end.
    ''' </summary>
    Friend Shared Sub SendTextFile(ByVal localFileName As String, ByVal sendFileName As String, ByRef terminal As FrmTerminal, ByRef AxMSCom As MBSerialPort)
        Dim to_mimic As Boolean = False
        Dim lFileSize As Integer
        Dim localPath As String
        On Error Resume Next
        localPath = localFileName
        If Err.Number <> 0 Then
            MsgBox(ErrorToString, MsgBoxStyle.Exclamation)
        Else
            terminal.DisableButtons()
            terminal.StartSending = True
            ' Must be False here, because SendFileToTutor's loop runs only while CancelSend is
            ' False.
            CancelSend = False
            Dim fFileInfo As New System.IO.FileInfo(localPath)
            ' The file size only seeds the progress bar; SendFileToTutor resets the maximum to the
            ' converted stream length.
            lFileSize = CInt(fFileInfo.Length)
            Dim transmissionTitle As String = My.Resources.Strings.SendFileToDevice
            Dim transmissionType As String = My.Resources.Strings.TransmittingTextFile
            Dim progressLabel As String = My.Resources.Strings.CharacterSend
            If mimicOn Then
                to_mimic = True
                transmissionTitle = My.Resources.Strings.SendFileToMimic
            End If
            ProgressDisplay.Display(transmissionTitle, transmissionType, localFileName, progressLabel, lFileSize, terminal)
            terminal.DoProcessShow = True
            If ValidPort Then
                AxMSCom.DtrEnable = False
                AxMSCom.DtrEnable = True
            End If
            ' Port mode is turned off only for a device send when BootVersion is False.
            If Not to_mimic And Not BootVersion Then
                SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
            End If
            If VZ80 Then
                SendCommand(Commands.BEGIN_FILE_TRANSFER & " " & VZ80File, 1000, False, True)
                ' Cleared so the transfer for VZ80File opens on this send only.
                VZ80 = False
            End If
            terminal.SentCharactersCount = 0 ' on start nothing is send yet
            ' A usb terminal gets one more 200 ms message-pumping pause after the send.
            If terminal.AccessibleName = "usb" Then
                terminal.StartTiming()
                SendFileToTutor(localPath, AxMSCom, terminal)
                terminal.WaitTimer.Enabled = False
                terminal.WaitTimer.Interval = 200
                terminal.WaitTimer.Enabled = True
                Do While terminal.WaitTimer.Enabled
                    Application.DoEvents()
                Loop
            Else
                terminal.StartTiming()
                SendFileToTutor(localPath, AxMSCom, terminal)
            End If
            ' A file that could not be read or a failed port write ends the send with its error.
            If Err.Number <> 0 Then MsgBox(ErrorToString, MsgBoxStyle.Exclamation)
        End If
        ' Also runs when the first Err check fails, so buttons, modes and flags are restored on
        ' that path too.
        HandleFileSentOrCancelled(to_mimic, terminal, sendFileName)
    End Sub
    ''' <summary>
    ''' For device sends it waits one second, pumping messages, before END_FILE_TRANSFER; Echo
    ''' chooses whether port mode ends off or on.
    ''' </summary>
    Friend Shared Sub HandleFileSentOrCancelled(ByVal to_mimic As Boolean, ByRef terminal As FrmTerminal, Optional ByVal filename As String = "")
        ProgressDisplay.SetProgress(terminal.SentCharactersCount)
        terminal.EnableButtonsAfterSendingFile()
        CancelSend = True
        ProgressDisplay.Close()
        If Not to_mimic Then
            terminal.RestartWaitTimer(1000)
            Do While terminal.WaitTimer.Enabled
                Application.DoEvents()
            Loop
            SendCommand(Commands.END_FILE_TRANSFER, 0, False, True)
        End If
        If Echo Then
            SendCommand(MBPort & " " & Commands.MODE_OFF, 0, False, True)
        Else
            SendCommand(MBPort & " " & Commands.MODE_ON, 0, False, True)
        End If
        ' EMBOSSING_ON is resent only when embOff is False and DirRet is 2; DirRet is cleared
        ' below, so this happens once.
        If Not embOff And DirRet = 2 Then
            SendCommand(Commands.EMBOSSING_ON, 0, False, True)
            terminal.DisplayEmbossingOn()
        End If
        ' The flag is cleared before FORWARD_TRANSLATION is sent, so the next SendFileToTutor adds
        ' no preamble.
        If ForwardTranslation Then
            ForwardTranslation = False
            SendCommand(Commands.FORWARD_TRANSLATION, 0, False, True)
        End If
        DirRet = 0
        ProgressDisplay.ShowCancelButton(True)
        terminal.DoProcessShow = False
    End Sub
End Class
