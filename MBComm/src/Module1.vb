' Holds the shared state and routines that talk to the device, either through the AxMSCom control
' on FrmTerminal or, when mbEmulatorMode is above zero, by posting window messages to an emulator
' window. SendCommand writes a command one character at a time and, when asked, pumps UI messages
' until WaitCmd turns False; callers then read the reply from TmpStr. FreeCmd, DirCmd, VerCmd and
' RepAllCmd each send one query and parse TmpStr into module fields such as DirFree, DirTxt,
' VerStr, FrmInfo and DevInfo. VerCmd, RepAllCmd and NVersionRout1 also choose StartCmd and
' EndCmd. DevInfo(9), set while parsing settings or the version, changes how FreeCmd, DirCmd and
' VerCmd decode digits, so its value before those calls matters.
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports MB_Comm.Commands
#End Region

Module Module1

#Region "MBEmulator related"
    ''' <summary>
    ''' Window handle that every WriteToEmulator overload posts to.
    ''' </summary>
    Friend mbEmulatorWindow As IntPtr
    ''' <summary>
    ''' Above zero, SendCommand sends characters to the emulator instead of AxMSCom; the value also
    ''' travels as the lParam of every posted message.
    ''' </summary>
    Friend mbEmulatorMode As Int32
    ''' <summary>
    ''' Window message number used for every post to the emulator.
    ''' </summary>
    Friend mbEmulatorMessage As UInt32
#End Region

#Region "Declarations"
    Public Const resMenuTools As UInteger = 314UI
    ''' <summary>
    ''' Main firmware number that VerCmd parses from a short reply; 80 or more sets
    ''' isBluetoothSupported.
    ''' </summary>
    Public mbFirmwareVersionMain As UInteger = 0
    Public mbFirmwareBuild As UInteger = 0
    ''' <summary>
    ''' SerialTxt, SerialOld, VersionOld and HVersion are filled by VerCmd only in ProgramSoftware
    ''' mode.
    ''' </summary>
    Public SerialTxt As String
    Public SerialOld As String
    Public VersionOld As String
    Public HVersion As String
    Public NoChange As Boolean
    Public SLanguage As Byte
    ''' <summary>
    ''' 1024 × 1024 = 1,048,576.
    ''' </summary>
    Public Const ROMLEN As Long = 1024L * 1024L
    Public TokBuf(1024) As String
    Public TokBufPtr As Short
    Public SwitchBackwardTranslation As Boolean = False
    Public ValidPort As Boolean
    ''' <summary>
    ''' DirCmd fills slots from index 0 and leaves the count in DirLen; indexes 0 to 100 exist.
    ''' </summary>
    Public DirTxt(100) As String
    Public FLength As Integer
    Public Echo As Boolean
    Public CancelSend As Boolean
    Public ShowWait As Boolean
    ''' <summary>
    ''' Raised by SendCommand before writing; its wait loop runs until this becomes False.
    ''' </summary>
    Public WaitCmd As Boolean
    Public ReceiveFile As Boolean
    Public ReceiveNoEcho As Boolean
    Public ReceiveFinished As Boolean
    ''' <summary>
    ''' Nine numeric settings filled by RepAllCmd or NVersionRout1; each slot's content follows from
    ''' the keyword or field position that fills it.
    ''' </summary>
    Public FrmInfo(8) As Integer
    ''' <summary>
    ''' Indexes 0 to 20 exist. DevInfo(4) holds the code number chosen from the reply, and
    ''' DevInfo(9) = 3 switches digit decoding to FrenchNum.
    ''' </summary>
    Public DevInfo(20) As Short
    Public ValidLanguage As Short
    Public BootIgnored As Boolean
    Public BootVersion As Boolean
    Public ModelUpdate As Boolean
    Public SendFile As Boolean
    Public MemFlash As Boolean
    Public mimicOn As Boolean
    Public ProClosed As Boolean
    Public embOff As Boolean
    Public FwdOn As Boolean
    Public Const VK_NUMLOCK As Short = 144
    Public MBOk As Boolean
    Public MB25C As Boolean
    Public BootLoad As Boolean
    Public FromReceive As Boolean
    ''' <summary>
    ''' Set only in NVersionRout1, by code 19; makes English or NABCC settings keep double braces.
    ''' </summary>
    Public TaiwanSpecial As Boolean
    ''' <summary>
    ''' Left True when SendCommand abandons a send part-way.
    ''' </summary>
    Public ConnectFailure As Boolean
    ''' <summary>
    ''' Selects comma-separated settings parsing in RepAllCmd and the short version format in
    ''' VerCmd; InitTerminal(True) sets it.
    ''' </summary>
    Public MBNewVersion As Boolean
    Public MBManagement As Boolean
    Public MBOpen As Boolean
    Public get_permission As Byte
    ''' <summary>
    ''' While True at the start of SendCommand, WaitCmd and ConnectFailure are not raised;
    ''' SendCommand resets it after writing.
    ''' </summary>
    Public MBFile As Boolean
    Public MBTest As Boolean
    Public TestVer As Integer
    Public Advance As Boolean
    ''' <summary>
    ''' Set by DirCmd so that SendCommand times the reply with ReplyEndTimer.
    ''' </summary>
    Public DoDir As Boolean
    Public V803 As Boolean
    Public V805 As Boolean
    Public VZ80 As Boolean
    Public VZ80File As String
    ''' <summary>
    ''' ProgramSoftware makes VerCmd read the version reply by fixed columns.
    ''' </summary>
    Public ConnectionType As MBConnectionType = MBConnectionType.No
    Public MBPort As String
    Public TmpStr As String
    Public VerStr As String
    ''' <summary>
    ''' StartCmd and EndCmd are either "{" and "}" or "{{" and "}}", chosen by VerCmd, RepAllCmd and
    ''' NVersionRout1.
    ''' </summary>
    Public StartCmd As String
    Public EndCmd As String
    Public SendFileName As String
    Public ReceiveFileName As String
    Public DirFree As String
    Public DirRet As Short
    Public DirLen As Short
    Public DirInd As Short
    ''' <summary>
    ''' Option setting read from the version reply; RepAllCmd asks for two extra items when it is
    ''' above zero.
    ''' </summary>
    Public Option2 As Short
    Public BufferSize As Short
    Public DisplayFile As Short
    Public offset As Short
    Public InterfaceLanguage As Integer
    Public isBluetoothSupported As Boolean

    ''' <summary>
    ''' SendCommand uses Build to end its wait when the reply's last character is "b".
    ''' </summary>
    Public Enum MBCommand As Short
        None
        Build
    End Enum

    ''' <summary>
    ''' Connection mode; only ProgramSoftware changes parsing in this module.
    ''' </summary>
    Public Enum MBConnectionType As Integer
        No
        Normal
        TestSounds
        TestSoftware
        ProgramSounds
        ProgramSoftware
        Bload
    End Enum

    ''' <summary>
    ''' Sequential layout keeps the fields in declaration order so the structure matches the native
    ''' Win32 RECT.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure RECT
        Dim left_Renamed As Integer
        Dim top As Integer
        Dim right_Renamed As Integer
        Dim bottom As Integer
    End Structure

    ''' <summary>
    ''' The Byte character fields match the ANSI form of the native TEXTMETRIC.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure TEXTMETRIC
        Dim tmHeight As Integer
        Dim tmAscent As Integer
        Dim tmDescent As Integer
        Dim tmInternalLeading As Integer
        Dim tmExternalLeading As Integer
        Dim tmAveCharWidth As Integer
        Dim tmMaxCharWidth As Integer
        Dim tmWeight As Integer
        Dim tmOverhang As Integer
        Dim tmDigitizedAspectX As Integer
        Dim tmDigitizedAspectY As Integer
        Dim tmFirstChar As Byte
        Dim tmLastChar As Byte
        Dim tmDefaultChar As Byte
        Dim tmBreakChar As Byte
        Dim tmItalic As Byte
        Dim tmUnderlined As Byte
        Dim tmStruckOut As Byte
        Dim tmPitchAndFamily As Byte
        Dim tmCharSet As Byte
    End Structure
#End Region

#Region "Module functions & subroutines"
    ''' <summary>
    ''' Optionally wraps, then logs and writes commandText one character at a time, waiting after
    ''' each for the output buffer to drain while keeping the UI responsive. With waitStatus it then
    ''' pumps messages until WaitCmd is False, so the caller can read the reply from TmpStr on
    ''' return. The whole routine depends on the BootIgnored or MBOpen check below: without either,
    ''' nothing is sent.
    ''' </summary>
    Public Sub SendCommand(commandText As String, Optional ByVal timeInterval As Short = 0, Optional ByVal waitStatus As Boolean = False, Optional ByVal wrapCommand As Boolean = True)
        Dim count As Integer
        Dim txt As String, mbCmdName As MBCommand

        ' Errors do not throw here; each write is followed by an Err.Number check instead.
        On Error Resume Next

        If wrapCommand = True Then commandText = Wrap(commandText)

        FileHandler.SaveToLog(commandText)
        Trace.TraceInformation("SendCommand({0},{1},{2},{3},..)", New Object() {commandText, timeInterval, waitStatus, wrapCommand})

        'Return if the comm port is not opened
        If Not (BootIgnored Or MBOpen) Then Exit Sub
        ' If WaitCmd is cleared elsewhere while ConnectFailure is still True, the write loop below
        ' gives up and returns.
        If Not MBFile Then
            WaitCmd = True
            ConnectFailure = True
        End If
        ' Cleared before sending so that TmpStr can only hold this command's reply.
        TmpStr = ""
        FrmTerminal.DefInstance.WaitTimer.Enabled = False
        ' The send phase has a 500 ms floor: 2000 stays 2000, while 0 or 300 become 500.
        If timeInterval > 500 Then FrmTerminal.DefInstance.WaitTimer.Interval = timeInterval Else FrmTerminal.DefInstance.WaitTimer.Interval = 500
        FrmTerminal.DefInstance.WaitTimer.Enabled = True
        For count = 0 To commandText.Length - 1
            txt = commandText.Chars(count)
            ' Emulator mode posts the character as a window message; otherwise the comm control
            ' writes it.
            If mbEmulatorMode > 0 Then
                WriteToEmulator(txt)
            Else
                FrmTerminal.DefInstance.AxMSCom.Write(txt)
            End If

            ' A write error shows a message unless ProClosed is set, and the rest of the command
            ' is not sent.
            If Err.Number <> 0 Then
                If Not ProClosed Then MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
                Exit For
            End If
            ' On the emulator path the condition is always True, so the loop runs once; on the
            ' serial path it repeats until BytesToWrite reaches 0.
            Do
                Application.DoEvents()
                ' Returning here leaves ConnectFailure True and MBFile unchanged, which marks the
                ' send as incomplete.
                If ConnectFailure And Not WaitCmd Then Exit Sub
            Loop Until If(mbEmulatorMode = 0, FrmTerminal.AxMSCom.BytesToWrite = 0, True)
        Next
        ' Reached when every character was written or a write error stopped the loop.
        ConnectFailure = False
        MBFile = False

        FrmTerminal.DefInstance.WaitTimer.Enabled = False
        mbCmdName = MBCommand.None
        ' The interpolated text is a literal "{", BUILD and "}", so only the wrapped build command
        ' matches.
        If commandText.Contains($"{{{BUILD}}}") Then
            mbCmdName = MBCommand.Build
        End If

        If waitStatus Then
            ' Directory listings are timed by ReplyEndTimer at one second. All other replies use WaitTimer
            ' with timeInterval as given, without the 500 ms floor.
            If DoDir Then
                FrmTerminal.DefInstance.ReplyEndTimer.Interval = 1000
                FrmTerminal.DefInstance.ReplyEndTimer.Enabled = True
            Else
                FrmTerminal.DefInstance.WaitTimer.Interval = timeInterval
                FrmTerminal.DefInstance.WaitTimer.Enabled = True
            End If
            ' DoEvents lets timer and receive handlers run; only they or the build check can clear
            ' WaitCmd and end this loop.
            Do
                Application.DoEvents()
                ' The build reply has no fixed length, so a trailing "b" in TmpStr ends the wait
                ' at once and stops WaitTimer.
                If mbCmdName = MBCommand.Build Then
                    If TmpStr.Length > 0 Then
                        If TmpStr.Chars(TmpStr.Length - 1) = "b" Then
                            FrmTerminal.DefInstance.WaitTimer.Interval = 1000
                            FrmTerminal.DefInstance.WaitTimer.Enabled = False
                            WaitCmd = False
                        End If
                    End If
                End If
            Loop While WaitCmd
        End If
        If Not MBFile Then WaitCmd = False
    End Sub

    ''' <summary>
    ''' Turns one character code into a digit string for the DevInfo(9) = 3 format. Codes 48–57
    ''' return their own digit, ten punctuation codes map to "0"–"9" (35 gives "0", 91 gives "9"),
    ''' and any other code gives "". With decimalPoint set, code 49 returns "." instead of "1",
    ''' which VerCmd uses for version numbers.
    ''' </summary>
    Private Function FrenchNum(characterCode As Short, decimalPoint As Boolean) As String
        If characterCode = 49 And decimalPoint Then
            FrenchNum = "."
            Exit Function
        End If
        Select Case characterCode
            Case 48 To 57
                FrenchNum = Chr(characterCode)
                Exit Function
            Case 35
                FrenchNum = "0"
                Exit Function
            Case 42
                FrenchNum = "1"
                Exit Function
            Case 60
                FrenchNum = "2"
                Exit Function
            Case 37
                FrenchNum = "3"
                Exit Function
            Case 63
                FrenchNum = "4"
                Exit Function
            Case 58
                FrenchNum = "5"
                Exit Function
            Case 36
                FrenchNum = "6"
                Exit Function
            Case 93
                FrenchNum = "7"
                Exit Function
            Case 92
                FrenchNum = "8"
                Exit Function
            Case 91
                FrenchNum = "9"
                Exit Function
        End Select
        FrenchNum = ""
    End Function

    ''' <summary>
    ''' Sends FREE_SPACE_AMOUNT and stores the text after the second space of the reply in DirFree
    ''' as plain digits. If the reply has fewer than two spaces, DirFree keeps its earlier value.
    ''' </summary>
    Public Sub FreeCmd()
        Dim position As Integer

        SendCommand(FREE_SPACE_AMOUNT, 2000, True)
        position = 0
        position = TmpStr.IndexOf(" ")

        On Error Resume Next

        If position = -1 Then Exit Sub
        position += 1
        position = TmpStr.IndexOf(" ", position)
        If position = -1 Then Exit Sub

        DirFree = SubStr(TmpStr, position + 1, 0)

        ' Walks from the end so that Remove at count shifts only characters that have already been
        ' visited.
        Dim sb As New Text.StringBuilder(DirFree)

        Dim count As Integer, ascVal As Object
        For count = sb.Length To 0 Step -1
            ascVal = Asc(sb.Chars(count))
            ' For DevInfo(9) = 3, commas are removed, characters FrenchNum knows become digits,
            ' and all others are removed.
            If DevInfo(9) = 3 Then
                If sb.Chars(count) = "," Then
                    sb.Remove(count, 1)
                Else
                    Dim num As String = FrenchNum(ascVal, False)
                    If num.Length > 0 Then
                        sb.Chars(count) = num
                    Else
                        sb.Remove(count, 1)
                    End If
                End If
            Else    ' other countries
                ' A–I (65–73) become 1–9 by subtracting 16, J becomes 0, and any other non-digit
                ' is removed. Example: "#BJJ" ends as "200".
                If ascVal >= 65 And ascVal <= 73 Then
                    sb.Chars(count) = Chr(ascVal - 16)
                ElseIf ascVal = 74 Then
                    sb.Chars(count) = "0"
                ElseIf ascVal < 48 Or ascVal > 57 Then
                    sb.Remove(count, 1)
                End If
            End If
        Next

        DirFree = sb.ToString
    End Sub

    ''' <summary>
    ''' Fills DirTxt with one entry per non-blank reply line and sets DirLen to the count. DoDir
    ''' makes SendCommand time the reply with ReplyEndTimer.
    ''' </summary>
    Public Sub DirCmd()
        Dim LastPos As Integer, position, endPos As Integer
        ' Set before SendCommand so the reply is timed by ReplyEndTimer.
        DoDir = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        SendCommand(FILES_NAMES_AND_SIZES, 2000, True)
        DirLen = 0

        position = 0
        LastPos = 0

        On Error Resume Next

        ' Each line runs up to its CR, and position then moves 2 past it, which assumes CR LF line
        ' ends. Empty lines and lines of only spaces add no entry.
        Do While position < TmpStr.Length
            position = TmpStr.IndexOf(vbCr, position)
            If position = -1 Then Exit Do
            If position = LastPos Then
                position += 2
                LastPos = position
            Else
                ' Leading spaces are skipped; if they reach the CR, the line counts as blank.
                Do While TmpStr.Chars(LastPos) = " "
                    LastPos += 1
                Loop
                If LastPos >= position Then
                    position += 2
                    LastPos = position
                Else
                    Dim tmpName As String = SubStr(TmpStr, LastPos, position - LastPos)
                    position += 2
                    LastPos = position
                    ' Uppercase is needed because the digit conversion below only recognises the
                    ' letters A–J as codes 65–74.
                    tmpName = tmpName.ToUpper()

                    ' The name is the text before the first space, padded so that the rest of the
                    ' line always starts at index 20: "AB 12" becomes "AB", 18 spaces, then "12".
                    ' When the character after the space is "," (DevInfo(9) = 3) or "#" (other
                    ' formats), tmpLength is one less, so the last name character is dropped as
                    ' well.
                    endPos = tmpName.IndexOf(" ")
                    If endPos <> -1 Then
                        Dim tmpLength As Integer
                        tmpLength = endPos
                        If DevInfo(9) = 3 Then
                            If tmpName.Chars(endPos + 1) = "," Then
                                tmpLength = endPos - 1
                            End If
                        Else    ' other countries
                            If tmpName.Chars(endPos + 1) = "#" Then
                                tmpLength = endPos - 1
                            End If
                        End If

                        tmpName = SubStr(tmpName, 0, tmpLength) & Space(20 - tmpLength) & SubStr(tmpName, endPos + 1, 0)
                    End If

                    ' From index 21 onward the size text is rewritten in place: the separator
                    ' becomes a space and letters become digits, using FrenchNum when DevInfo(9)
                    ' is 3 and the A–I, J rule otherwise.
                    endPos = 21
                    If endPos <> 0 Then
                        Dim sb As New Text.StringBuilder(tmpName)

                        Dim count As Integer, ascVal As Integer
                        For count = endPos To sb.Length - 1
                            ascVal = Asc(sb.Chars(count))
                            If DevInfo(9) = 3 Then
                                If sb.Chars(count) = "," Then
                                    sb.Chars(count) = " "
                                Else
                                    sb.Chars(count) = FrenchNum(ascVal, False)
                                End If
                            Else    ' other countries
                                If sb.Chars(count) = "#" Then
                                    sb.Chars(count) = " "
                                Else
                                    If ascVal >= 65 And ascVal <= 73 Then
                                        sb.Chars(count) = Chr(ascVal - 16)
                                    ElseIf ascVal = 74 Then
                                        sb.Chars(count) = "0"
                                    End If
                                End If
                            End If
                        Next

                        tmpName = sb.ToString
                    End If
                    ' DirLen is both the next free slot and, once the loop ends, the number of
                    ' entries.
                    DirTxt(DirLen) = tmpName
                    DirLen += 1
                End If
            End If
        Loop

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends VERSION and derives the firmware version, option flag and language from TmpStr. The
    ''' reply is read in one of three ways: by fixed columns in ProgramSoftware mode, as a short
    ''' string of at most 12 characters under MBNewVersion, or else by searching for keyword lines.
    ''' </summary>
    Public Sub VerCmd()
        Dim CountPos, Cont1 As Short, LenTerm As Short, otherVer As Boolean
        SendCommand(Commands.VERSION, 2000, True)

        Option2 = 0
        CountPos = 0
        Cont1 = 0
        LenTerm = TmpStr.Length


        On Error Resume Next

        ' When the reply has no "." and is longer than two characters, the main firmware number is
        ' the first three characters, or characters 1–2 if the first is not a digit.
        If LenTerm > 0 And MBNewVersion Then
            Dim point As Integer
            point = TmpStr.IndexOf(".")
            If point = -1 And LenTerm > 2 Then
                If IsNumeric(TmpStr(0)) Then
                    mbFirmwareVersionMain = Integer.Parse(SubStr(TmpStr, 0, 3))
                Else
                    mbFirmwareVersionMain = Integer.Parse(SubStr(TmpStr, 1, 2))
                End If
            End If
        End If

        ' Fixed columns: 0–6 version, 7–14 serial, 15 hardware version, 16 language digit, whose
        ' ASCII code minus 48 gives the number ("2" gives 2).
        If ConnectionType = MBConnectionType.ProgramSoftware Then
            VersionOld = SubStr(TmpStr, 0, 7)
            SerialOld = SubStr(TmpStr, 7, 8)
            SerialTxt = SerialOld
            HVersion = TmpStr(15)
            SLanguage = CType(Asc(TmpStr(16)) - 48, Byte)
        Else
            TmpStr = TmpStr.ToUpper

            ' The last character is read as a digit for Option2 and the rest becomes VerStr:
            ' "8.24(0)#1" gives Option2 1 and VerStr "8.24(0)#".
            If MBNewVersion And LenTerm <= 12 Then
                ' In case that the firmware version is as old as below 9., the string behind
                ' firmware version can be either a null string or a number represents "option"
                Option2 = CType(Asc(TmpStr.Chars(TmpStr.Length - 1)) - 48, Short)
                VerStr = SubStr(TmpStr, 0, TmpStr.Length - 1)

                ' the format of return value looks like "8.24(0)#" or "8.24(0)#1 " but
                ' the version before 7. is diffrent "8.20#1 "
                If mbFirmwareVersionMain >= 80 Then
                    isBluetoothSupported = True
                End If

            Else

                ' Looks for the first keyword that marks the option field. Cont1 is set a fixed
                ' distance past it, and Option2 records whether an option or a standard keyword
                ' was found. If no keyword appears, Cont1 stays 0 and no version is read.
                Do While CountPos < LenTerm
                    If TmpStr(CountPos) <> " " Then
                        If SubStr(TmpStr, CountPos, 2) = vbCrLf Then
                            CountPos += 2
                        Else
                            If SubStr(TmpStr, CountPos, 6) = "OPTION" Then
                                Option2 = 1
                                Cont1 = CountPos + 8
                                Exit Do
                            ElseIf SubStr(TmpStr, CountPos, 7) = "OPZIONE" Then
                                Option2 = 1
                                Cont1 = CountPos + 9
                                Exit Do
                            ElseIf SubStr(TmpStr, CountPos, 4) = "OP;N" Then
                                Cont1 = CountPos + 7
                                Option2 = 1
                                Exit Do
                            ElseIf SubStr(TmpStr, CountPos, 8) = "STANDARD" Then
                                Cont1 = CountPos + 8
                                Option2 = 0
                                Exit Do
                            ElseIf SubStr(TmpStr, CountPos, 4) = "/&>D" Then
                                Cont1 = CountPos + 4
                                Option2 = 0
                                Exit Do
                            Else
                                CountPos += 1
                            End If
                        End If
                    Else
                        CountPos += 1
                    End If
                Loop
                FwdOn = (Option2 > 0)

                ' The version text runs from Cont1 to the next CR. Two space-separated words are
                ' dropped, and the digits that follow a "#" marker, or "," when DevInfo(9) is 3,
                ' are then decoded.
                If Cont1 > 0 Then
                    Dim versionText As String
                    CountPos = TmpStr.IndexOf(vbCr, CountPos)
                    If CountPos = -1 Then CountPos = 0
                    versionText = SubStr(TmpStr, Cont1, CountPos - Cont1)
                    Cont1 = versionText.IndexOf(" ")
                    If Cont1 = -1 Then Cont1 = 0
                    versionText = SubStr(versionText, Cont1 + 1, 0)
                    Cont1 = versionText.IndexOf(" ")
                    If Cont1 = -1 Then Cont1 = 0
                    versionText = SubStr(versionText, Cont1 + 1, 0)
                    ' A leading comma in an old-format reply while DevInfo(9) is still 0 switches
                    ' to DevInfo(9) = 3, which affects this decoding and later calls.
                    If versionText.Chars(0) = "," And DevInfo(9) = 0 And Not MBNewVersion Then DevInfo(9) = 3
                    If DevInfo(9) = 3 Then
                        Cont1 = CType(versionText.IndexOf(","), Short)
                    Else
                        Cont1 = versionText.IndexOf("#")
                    End If

                    If Cont1 = -1 Then
                        Cont1 = 0
                    Else
                        Cont1 += 1
                        otherVer = True
                    End If

                    Dim Ver1 As String = Nothing
                    For Counter As Integer = Cont1 To versionText.Length - 1
                        Dim ascVal As Integer
                        ascVal = Asc(versionText(Counter))
                        If ascVal = 83 AndAlso Ver1 IsNot Nothing AndAlso Ver1.Length() > 0 Then
                            Ver1 += "S"
                        ElseIf otherVer Then
                            If DevInfo(9) = 3 Then
                                Ver1 += FrenchNum(ascVal, True)
                            Else
                                If ascVal >= 65 And ascVal <= 73 Then
                                    Ver1 += Chr(ascVal - 16)
                                ElseIf ascVal = 74 Then
                                    Ver1 += "0"
                                ElseIf ascVal = 49 Or ascVal = 39 Then
                                    Ver1 += "."

                                End If
                            End If
                        ElseIf ascVal >= 48 And ascVal <= 57 Or ascVal = 46 Then
                            Ver1 += Chr(ascVal)
                        End If
                    Next

                    VerStr = Ver1
                    ' Steps over the CR LF that ends the version line so the language scan starts
                    ' on the next line.
                    CountPos += 2
                    If Not MBNewVersion Then
                        ' Only the first non-blank text after the version line is examined; the
                        ' loop exits after that single match attempt.
                        Do While CountPos < LenTerm
                            If TmpStr.Chars(CountPos) <> " " Then
                                If SubStr(TmpStr, CountPos, 2) = vbCrLf Then
                                    CountPos += 2
                                Else
                                    If SubStr(TmpStr, CountPos, 7) = "ENGLISH" Then
                                        ValidLanguage = Constants.EnglishLanguage
                                        InterfaceLanguage = Constants.LanguageCodeEnglish
                                    ElseIf SubStr(TmpStr, CountPos, 5) = "5GLI%" Then
                                        ValidLanguage = Constants.EnglishLanguage
                                    ElseIf SubStr(TmpStr, CountPos, 8) = "FRAN&AIS" Then
                                        ValidLanguage = Constants.FrenchLanguage
                                        InterfaceLanguage = Constants.LanguageCodeFrench
                                    ElseIf SubStr(TmpStr, CountPos, 7) = "SPANISH" Then
                                        ValidLanguage = Constants.SpanishLanguage
                                        InterfaceLanguage = Constants.LanguageCodeSpanish
                                    ElseIf SubStr(TmpStr, CountPos, 8) = "ITALIANO" Then
                                        ValidLanguage = Constants.ItalianLanguage
                                        InterfaceLanguage = Constants.LanguageCodeItalian
                                    ElseIf SubStr(TmpStr, CountPos, 6) = "POLISH" Then
                                        ValidLanguage = Constants.PolishLanguage
                                        InterfaceLanguage = Constants.LanguageCodePolish
                                    Else
                                        ValidLanguage = 0
                                    End If

                                    ' Italian and Polish leave StartCmd and EndCmd unchanged.
                                    ' English keeps double braces when TaiwanSpecial is set, any
                                    ' other language clears TaiwanSpecial, and every remaining
                                    ' case uses single braces.
                                    If Not (ValidLanguage = Constants.ItalianLanguage Or ValidLanguage = Constants.PolishLanguage) Then
                                        If ValidLanguage = Constants.EnglishLanguage Then
                                            If TaiwanSpecial Then
                                                StartCmd = "{{"
                                                EndCmd = "}}"
                                                Exit Do
                                            End If
                                        Else
                                            TaiwanSpecial = False
                                        End If
                                        StartCmd = "{"
                                        EndCmd = "}"
                                    End If

                                    Exit Do
                                End If
                            Else
                                CountPos += 1
                            End If
                        Loop
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds up the digits before the first comma, ignoring other characters, and sets pos just past
    ''' that comma, or to the length if there is none. Examples: "12,7" returns 12 with pos 3; "x5"
    ''' returns 5 with pos 2; ",9" returns 0 with pos 1.
    ''' </summary>
    Private Function GetInt(source As String, ByRef pos As Short) As Integer
        Dim i As Integer = 0, count As Integer, asciVal As Object

        For count = 0 To source.Length - 1
            asciVal = Asc(source.Chars(count))
            If asciVal = 44 Then
                pos = CType(count + 1, Short)
                Return i
            End If
            If asciVal >= 48 And asciVal <= 57 Then
                i = i * 10 + asciVal - 48
            End If
        Next
        pos = CType(source.Length, Short)
        Return i
    End Function

    ''' <summary>
    ''' Splits the comma-separated settings reply of newer firmware into NumV, then copies fields by
    ''' position into DevInfo, FrmInfo and the language and brace state. It ends by updating the
    ''' embosser status controls. The reply length chooses between two field layouts.
    ''' </summary>
    Private Sub NVersionRout1()
        Dim Cont1, Cont2 As Short, Cont3 As Short
        Dim NumV(130) As Integer
        Dim fieldLength As Short

        Cont2 = 0
        Cont3 = CType(TmpStr.Length, Short)
        ' Each GetInt call uses up one field and its comma, so Cont1 ends as the field count; a
        ' field with no digits stores 0.
        Do Until Cont2 >= Cont3
            NumV(Cont1) = GetInt(SubStr(TmpStr, Cont2, 0), fieldLength)
            Cont2 += fieldLength
            Cont1 += 1
        Loop

        On Error Resume Next

        DevInfo(4) = NumV(0)
        ' And binds tighter than Or, so double braces are chosen for code 0, codes 8 to 12, code
        ' 19, or NumV(8) equal to SriLankaLanguage. Otherwise the single braces set by RepAllCmd
        ' stay.
        If NumV(0) = 0 Or NumV(0) >= 8 And NumV(0) <= 12 Or NumV(0) = 19 Or NumV(8) = Constants.SriLankaLanguage Then
            StartCmd = "{{"
            EndCmd = "}}"
        End If
        If NumV(0) = 19 Then TaiwanSpecial = True : DevInfo(4) = 1 Else TaiwanSpecial = False
        FrmInfo(2) = NumV(1)
        FrmInfo(1) = NumV(2)
        ' NumV(3) is scaled by 5: a field of 2 stores 10.
        FrmInfo(4) = NumV(3) * 5
        FrmInfo(5) = NumV(4)
        FrmInfo(6) = NumV(5)
        FrmInfo(7) = NumV(6)
        FrmInfo(0) = NumV(7)
        ValidLanguage = CType(NumV(8), Short)
        ' Fields 9 to 20 are four triples: entry i reads NumV(9+3i), NumV(10+3i) and NumV(11+3i)
        ' into DevInfo(i), DevInfo(i+5) and DevInfo(i+10). Entry 3 therefore reads fields 18–20.
        Cont2 = 9
        Cont1 = 0
        Do While Cont1 < 4
            DevInfo(Cont1) = CType(NumV(Cont2), Short)
            DevInfo(Cont1 + 5) = CType(NumV(Cont2 + 1), Short)
            DevInfo(Cont1 + 10) = CType(NumV(Cont2 + 2), Short)
            Cont1 += 1
            Cont2 += 3
        Loop

        ' Under 90 characters, fields 21–24 are stored minus one and field 25 sets Advance. Longer
        ' replies put fields 21–23 into DevInfo(3), DevInfo(8) and DevInfo(13), after saving the
        ' previous values in DevInfo(16) to DevInfo(18); the later fields move three places on.
        If Cont3 < 90 Then
            DevInfo(8) = CType(NumV(21) - 1, Short)
            DevInfo(9) = CType(NumV(22) - 1, Short)
            DevInfo(14) = CType(NumV(23) - 1, Short)
            DevInfo(15) = CType(NumV(24) - 1, Short)
            Advance = NumV(25) = 1
        Else
            DevInfo(16) = DevInfo(3)
            DevInfo(17) = DevInfo(8)
            DevInfo(18) = DevInfo(13)
            DevInfo(3) = CType(NumV(21), Short)
            DevInfo(8) = CType(NumV(22), Short)
            DevInfo(13) = CType(NumV(23), Short)
            DevInfo(8) = CType(NumV(24) - 1, Short)
            DevInfo(9) = CType(NumV(25) - 1, Short)
            DevInfo(14) = CType(NumV(26) - 1, Short)
            DevInfo(15) = CType(NumV(27) - 1, Short)
            Advance = NumV(28) = 1
        End If
        ' With Polish, code 10 becomes 1 and any other code becomes 0.
        If ValidLanguage = Constants.PolishLanguage Then
            If DevInfo(4) = 10 Then
                DevInfo(4) = 1
            Else
                DevInfo(4) = 0
            End If
        End If
        FwdOn = Advance
        ' DevInfo(3) = 1 means embosser on: the label text, mimic menu items, status image and
        ' embOff are all set to match.
        If (DevInfo(3) = 1) Then
            FrmTerminal.DefInstance.EmbosserStatusLabel.Enabled = True
            FrmTerminal.DefInstance.EmbosserStatusLabel.Text = "     Embossor On"
            FrmTerminal.DefInstance.EmbosserStatusLabel.Enabled = False
            FrmTerminal.DefInstance.MnuMimicConnect.Enabled = False
            FrmTerminal.DefInstance.MnuMimicDisconnect.Enabled = True
            FrmTerminal.DefInstance.ImgConnected0(1).BringToFront()
            embOff = False
        Else
            FrmTerminal.DefInstance.EmbosserStatusLabel.Enabled = True
            FrmTerminal.DefInstance.EmbosserStatusLabel.Text = "     Embossor Off"
            FrmTerminal.DefInstance.EmbosserStatusLabel.Enabled = False
            FrmTerminal.DefInstance.MnuMimicConnect.Enabled = True
            FrmTerminal.DefInstance.MnuMimicDisconnect.Enabled = False
            FrmTerminal.DefInstance.ImgNotConnected0(1).BringToFront()
            embOff = True
        End If
    End Sub

    ''' <summary>
    ''' Requests the current settings and resets the braces to single before parsing, so only the
    ''' reply can choose double braces. MBNewVersion replies go to NVersionRout1. Older replies are
    ''' free text scanned keyword by keyword, with Cont2 as the read position.
    ''' </summary>
    Public Sub RepAllCmd()
        Dim Cont1, LenTerm, Cont5, Cont2 As Short
        Dim FindN, FindZero As Boolean

        If MBNewVersion Then
            SendCommand(PCR, 6000, True)
        ElseIf Option2 > 0 Then
            SendCommand(PRINT_CURRENT_SETTINGS & " bc pf kb dr bt ft", 10000, True)
        Else
            SendCommand(PRINT_CURRENT_SETTINGS & " bc pf kb dr", 6000, True)
        End If
        StartCmd = "{"
        EndCmd = "}"
        FindN = True : FindZero = True
        Cont1 = 0 : Cont2 = 0
        LenTerm = TmpStr.Length
        TmpStr = TmpStr.ToUpper
        If MBNewVersion Then
            NVersionRout1()
            Return
        End If

        Dim skip_length As Short
        On Error Resume Next
        ' Each branch either moves Cont2 past what it read or jumps to the next CR, which the CR
        ' LF branch then steps over; unknown text advances one character.
        Do While Cont2 < LenTerm
            Dim temp As String = TmpStr.Chars(Cont2)
            If TmpStr.Chars(Cont2) = " " Then
                Cont2 += 1
            ElseIf SubStr(TmpStr, Cont2, 2) = vbCrLf Then
                Cont2 += 2
            ElseIf SubStr(TmpStr, Cont2, 5) = "CODE " Then
                Cont2 += 5
                If SubStr(TmpStr, Cont2, 16) = "STANDARD ITALIAN" Then
                    DevInfo(4) = 0
                    StartCmd = "{{"
                    EndCmd = "}}"
                ElseIf SubStr(TmpStr, Cont2, 12) = "/&>D ITALIAN" Then
                    DevInfo(4) = 0
                    StartCmd = "{{"
                    EndCmd = "}}"
                ElseIf SubStr(TmpStr, Cont2, 5) = "NABCC" Then
                    DevInfo(4) = 1
                    If TaiwanSpecial Then StartCmd = "{{" : EndCmd = "}}"
                ElseIf SubStr(TmpStr, Cont2, 14) = "STANDARD NABCC" Then
                    DevInfo(4) = 1
                    If TaiwanSpecial Then StartCmd = "{{" : EndCmd = "}}"
                ElseIf SubStr(TmpStr, Cont2, 11) = "STANDARD UK" Then
                    DevInfo(4) = 2
                ElseIf SubStr(TmpStr, Cont2, 7) = "/&>D UK" Then
                    DevInfo(4) = 2
                ElseIf SubStr(TmpStr, Cont2, 15) = "STANDARD FRENCH" Then
                    DevInfo(4) = 3
                ElseIf SubStr(TmpStr, Cont2, 9) = "/&>D FR5*" Then
                    DevInfo(4) = 3
                ElseIf SubStr(TmpStr, Cont2, 15) = "STANDARD GERMAN" Then
                    DevInfo(4) = 4
                ElseIf SubStr(TmpStr, Cont2, 10) = "/&>D G]MAN" Then
                    DevInfo(4) = 4
                ElseIf SubStr(TmpStr, Cont2, 16) = "8 DOT DIN GERMAN" Then
                    DevInfo(4) = 5
                ElseIf SubStr(TmpStr, Cont2, 16) = "#H DOT DIN G]MAN" Then
                    DevInfo(4) = 5
                ElseIf SubStr(TmpStr, Cont2, 16) = "8 DOT 437 GERMAN" Then
                    DevInfo(4) = 6
                ElseIf SubStr(TmpStr, Cont2, 17) = "#H DOT #DCG G]MAN" Then
                    DevInfo(4) = 6
                ElseIf ((Cont2 + 15 < LenTerm) And (SubStr(TmpStr, Cont2, 16) = "8 DOT 850 GERMAN")) Then
                    DevInfo(4) = 7
                ElseIf ((Cont2 + 16 < LenTerm) And (SubStr(TmpStr, Cont2, 17) = "#H DOT #HEJ G]MAN")) Then
                    DevInfo(4) = 7
                ElseIf ((Cont2 + 19 < LenTerm) And (SubStr(TmpStr, Cont2, 20) = "8 DOT STANDARD JAPAN")) Then
                    DevInfo(4) = 8
                    StartCmd = "{{"
                    EndCmd = "}}"
                ElseIf SubStr(TmpStr, Cont2, 17) = "#H DOT /&>D JAPAN" Then
                    DevInfo(4) = 8
                    StartCmd = "{{"
                    EndCmd = "}}"
                ElseIf SubStr(TmpStr, Cont2, 15) = "8 DOT HEX JAPAN" Then
                    DevInfo(4) = 9
                    StartCmd = "{{"
                    EndCmd = "}}"
                ElseIf SubStr(TmpStr, Cont2, 16) = "#H DOT HEX JAPAN" Then
                    DevInfo(4) = 9
                    StartCmd = "{{"
                    EndCmd = "}}"
                End If
                Cont2 = TmpStr.IndexOf(vbCr, Cont2)
                If Cont2 = -1 Then Exit Do
            Else
                ' For numeric fields, DigitConvert reads the number on the rest of the line and
                ' returns through skip_length how far to move, landing just after the CR LF. The
                ' pattern one character ahead is only accepted while FindN is True, so the right
                ' value is taken once.
                If SubStr(TmpStr, Cont2 + 1, 2) = "R " And FindN Then
                    Cont2 += 3
                    FrmInfo(2) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                    FindN = False
                ElseIf SubStr(TmpStr, Cont2, 5) = "RIGHT" Then
                    Cont2 += 5
                    FrmInfo(2) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                    FindN = False
                ElseIf SubStr(TmpStr, Cont2, 4) = "LEFT" Then
                    Cont2 += 4
                    FrmInfo(1) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                ElseIf SubStr(TmpStr, Cont2 + 4, 4) = "PIT*" Then
                    Cont2 += 8
                    FrmInfo(4) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                ElseIf SubStr(TmpStr, Cont2 + 5, 5) = "PITCH" Then
                    Cont2 += 10
                    FrmInfo(4) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                ElseIf SubStr(TmpStr, Cont2, 2) = "=M" Then
                    Cont2 += 2
                    FrmInfo(5) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                ElseIf SubStr(TmpStr, Cont2, 4) = "FORM" Then
                    Cont2 += 4
                    FrmInfo(5) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                ElseIf SubStr(TmpStr, Cont2, 4) = "PAGE" Then
                    Cont2 += 4
                    FrmInfo(6) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                ElseIf SubStr(TmpStr, Cont2, 3) = "L9E" Then
                    Cont2 += 3
                    FrmInfo(7) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                ElseIf SubStr(TmpStr, Cont2, 4) = "LINE" Then
                    Cont2 += 4
                    FrmInfo(7) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                ElseIf SubStr(TmpStr, Cont2, 3) = "TOP" Then
                    Cont2 += 3
                    FrmInfo(0) = DigitConvert(SubStr(TmpStr, Cont2, 0), skip_length)
                    Cont2 += skip_length
                    '"This is used to skip empty lines
                    skip_length = Cont2 + 2
                    ' Cont2 ends on the CR that closes the first non-empty line found from
                    ' skip_length onward, so that line is passed over unparsed; empty lines before
                    ' it are stepped across two characters at a time.
                    Do
                        Cont2 = TmpStr.IndexOf(vbCr, skip_length)
                        If Cont2 = skip_length Then
                            skip_length += 2
                        Else
                            Exit Do
                        End If
                    Loop
                    If Cont2 = -1 Then Exit Do
                    Cont2 = TmpStr.IndexOf(vbCr, Cont2)
                    If Cont2 = -1 Then Exit Do
                ElseIf SubStr(TmpStr, Cont2, 4) = "IBM " Then
                    temp = SubStr(TmpStr, Cont2, 0)
                    Cont2 += 4
                    Cont2 = TmpStr.IndexOf(" ", Cont2) + 1
                    ' 0: no space follows.
                    If Cont2 = 0 Then Exit Do
                    temp = SubStr(TmpStr, Cont2, 0)
                    Cont2 = TmpStr.IndexOf(vbCr, Cont2)
                    If Cont2 = -1 Then Exit Do
                    temp = SubStr(TmpStr, Cont2, 0)
                ElseIf SubStr(TmpStr, Cont2, 8) = "ROUTING " Or SubStr(TmpStr, Cont2, 5) = "R\T+ " Then
                    temp = SubStr(TmpStr, Cont2, 0)
                    Cont5 = Cont2 + 5
                    Cont2 = TmpStr.IndexOf(vbCr, Cont2 + 1)
                    If Cont2 = -1 Then Exit Do
                    Do While Cont5 < Cont2
                        If SubStr(TmpStr, Cont5, 2) = "ON" Then
                            DevInfo(Cont1) = 1
                            Cont5 += 2
                        ElseIf SubStr(TmpStr, Cont5, 2) = "(F" Then
                            DevInfo(Cont1) = 0
                            Cont5 += 2
                        ElseIf SubStr(TmpStr, Cont5, 3) = "OFF" Then
                            DevInfo(Cont1) = 0
                            Cont5 += 3
                        ElseIf SubStr(TmpStr, Cont5, 4) = "BACK" Then
                            DevInfo(Cont1 + 5) = 1
                            Cont5 += 4
                        ElseIf SubStr(TmpStr, Cont5, 4) = "=W>D" Then
                            DevInfo(Cont1 + 10) = 1
                            Cont5 += 4
                        ElseIf SubStr(TmpStr, Cont5, 7) = "FORWARD" Then
                            DevInfo(Cont1 + 10) = 1
                            Cont5 += 7
                        Else
                            Cont5 += 1
                        End If
                    Loop
                    Cont2 += 2
                    Cont1 += 1
                ElseIf SubStr(TmpStr, Cont2, 6) = "GRADE " Then
                    Cont2 += 6
                    If SubStr(TmpStr, Cont2, 2) = "#A" Then
                        If FindZero Then
                            DevInfo(8) = 0
                        Else
                            DevInfo(14) = 0
                        End If
                    ElseIf SubStr(TmpStr, Cont2, 2) = "#B" Then
                        If FindZero Then
                            DevInfo(8) = 1
                        Else
                            DevInfo(14) = 1
                        End If
                    ElseIf TmpStr.Chars(Cont2) = "1" Then
                        If FindZero Then
                            DevInfo(8) = 0
                        Else
                            DevInfo(14) = 0
                        End If
                    ElseIf TmpStr.Chars(Cont2) = "2" Then
                        If FindZero Then
                            DevInfo(8) = 1
                        Else
                            DevInfo(14) = 1
                        End If
                    End If
                    Cont2 = TmpStr.IndexOf(vbCr, Cont2)
                    If Cont2 = -1 Then Exit Do
                ElseIf SubStr(TmpStr, Cont2, 9) = "LANGUAGE " Then
                    ' AUSTRALIAN stores 0, ENGLISH or its second spelling 1, and USA 2; any other
                    ' text leaves the slot as it was. The second LANGUAGE line ends the scan.
                    Cont2 += 9
                    If SubStr(TmpStr, Cont2, 10) = "AUSTRALIAN" Then
                        If FindZero Then
                            DevInfo(9) = 0
                        Else
                            DevInfo(15) = 0
                        End If
                    ElseIf SubStr(TmpStr, Cont2, 7) = "ENGLISH" Then
                        If FindZero Then
                            DevInfo(9) = 1
                        Else
                            DevInfo(15) = 1
                        End If
                    ElseIf SubStr(TmpStr, Cont2, 5) = "5GLI%" Then
                        If FindZero Then
                            DevInfo(9) = 1
                        Else
                            DevInfo(15) = 1
                        End If
                    ElseIf SubStr(TmpStr, Cont2, 3) = "USA" Then
                        If FindZero Then
                            DevInfo(9) = 2
                        Else
                            DevInfo(15) = 2
                        End If
                    End If
                    If FindZero Then
                        FindZero = False
                    Else
                        Exit Do
                    End If
                    Cont2 = TmpStr.IndexOf(vbCr, Cont2)
                    If Cont2 = -1 Then Exit Do
                Else
                    Cont2 += 1
                End If
            End If
        Loop
    End Sub

    Private Function DigitConvert(source As String, ByRef position As Short) As Integer
        ' Parse failures, such as a line with no digits, are skipped, so the function returns 0.
        On Error Resume Next
        position = source.IndexOf(vbCr)
        If position = -1 Then position = source.Length
        Dim lineText As String = SubStr(source, 0, position), LenTerm As Short, CountPos As Short, hasNumberSign As Boolean, ascVal As Integer
        Dim digits As String = Nothing
        CountPos = lineText.IndexOf("#")
        If CountPos = -1 Then
            CountPos = 0
        Else
            CountPos += 1
            hasNumberSign = True
        End If

        LenTerm = lineText.Length
        Do Until CountPos >= LenTerm
            ascVal = CType(Asc(lineText.Chars(CountPos)), Short)
            If hasNumberSign Then
                If ascVal >= 65 And ascVal <= 73 Then
                    digits += Chr(ascVal - 16)
                ElseIf ascVal = 74 Then
                    digits += "0"
                ElseIf ascVal = 49 Then
                    digits += "."
                End If
            ElseIf ascVal >= 48 And ascVal <= 57 Or ascVal = 46 Then
                digits += Chr(ascVal)
            End If
            CountPos += 1
        Loop

        position += 2
        CountPos = CType(digits.IndexOf("."), Short)
        If CountPos = -1 Then
            DigitConvert = Integer.Parse(digits)
        Else
            LenTerm = CType(digits.Length, Short)
            DigitConvert = (Integer.Parse(SubStr(digits, 0, CountPos)) * 10 + Integer.Parse(SubStr(digits, CountPos + 1, 0)))
        End If
    End Function

    ''' <summary>
    ''' With entry True, selects new-firmware parsing and port "s1"; with False, nothing changes.
    ''' </summary>
    Public Sub InitTerminal(entry As Boolean)
        If entry Then
            MBNewVersion = True
            MBPort = "s1"
        End If
    End Sub

    ''' <summary>
    ''' Rewrites each even-indexed character of source: it is encoded with enc, its first byte is
    ''' looked up in FileHandler.ScanCharacterMap, and the result replaces it. Odd-indexed
    ''' characters are left as they are.
    ''' </summary>
    Public Function ScanScreenString(source As String, enc As System.Text.Encoding) As String
        Dim sb As New Text.StringBuilder(source)
        Dim count As Integer, sourceCode As Integer, final As Integer
        For count = 0 To source.Length - 1 Step 2
            sourceCode = enc.GetBytes(source.Chars(count))(0)
            final = FileHandler.ScanCharacterMap(sourceCode)
            Trace.TraceInformation("{0:x}-{1:x}-{2}", sourceCode, final, sourceCode - final)
            sb.Chars(count) = Chr(final)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Posts bytes(offset) through bytes(offset + count - 1) to the emulator window, one message
    ''' per byte, with the byte as wParam and mbEmulatorMode as lParam. PostMessage queues each
    ''' message and returns without waiting for the window to handle it.
    ''' </summary>
    Public Sub WriteToEmulator(ByVal bytes As Byte(), ByVal offset As Integer, ByVal count As Integer)
        Dim i As Integer
        For i = offset To offset + count - 1
            NativeMethods.PostMessage(mbEmulatorWindow, mbEmulatorMessage, bytes(i), CType(mbEmulatorMode, UInt32))
        Next
    End Sub

    ''' <summary>
    ''' Sends one message per character, using the character's code as wParam.
    ''' </summary>
    Public Sub WriteToEmulator(ByVal text As String)
        Trace.TraceInformation("WriteToEmulator(""{0}"",)", New Object() {text})
        Dim i As Integer
        For i = 0 To text.Length - 1
            NativeMethods.PostMessage(mbEmulatorWindow, mbEmulatorMessage, Convert.ToUInt32(text.Chars(i)), CType(mbEmulatorMode, UInt32))
        Next
    End Sub

    ''' <summary>
    ''' Single-byte form of the same post.
    ''' </summary>
    Public Sub WriteToEmulator(ByVal character As Byte)
        Trace.TraceInformation("WriteToEmulator(""{0}"",)", New Object() {character})
        NativeMethods.PostMessage(mbEmulatorWindow, mbEmulatorMessage, character, CType(mbEmulatorMode, UInt32))
    End Sub

#End Region

End Module
