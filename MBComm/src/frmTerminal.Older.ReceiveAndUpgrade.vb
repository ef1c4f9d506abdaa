' Receives a file from the connected device into a local file, saves the terminal text, and
' prepares device software images, all as methods of the terminal form. Receiving runs as a chain.
' mnuReceiveFile_Click picks the mode and sets DirRet and FLength. RecieveFile then asks for a
' save path, opens the output handle, sends the start command and pumps events until the transfer
' ends. HexToBin turns a hex text image into a flat binary and puts a size and checksum string in
' flash_cmd, while UploadSoundHeaders and HandleModelUpdate follow a handshake through the shared
' flash_wait value. Every wait is a busy loop around DoEvents, so it ends only when code run
' during DoEvents changes shared state such as CancelSend, ReceiveFinished, flash_wait or a
' timer's Enabled flag.
Imports MBUtils

Partial Friend Class frmTerminal
    Inherits System.Windows.Forms.Form

    Private d As String

    ''' <summary>
    ''' Shared slot for one instance of this form, the same DefInstance pattern this code uses
    ''' through frmCancelSend.DefInstance and the other dialogs.
    ''' </summary>
    Public Shared Property DefInstance As frmTerminal

    ''' <summary>
    ''' Runs one receive session from start to end. Control leaves through three labels: a DirRet of
    ''' zero jumps straight to ReceiveDone, a cancelled save dialog or a failed open jumps to
    ''' ReceiveCleanup, and the normal path falls through both. Because On Error Resume Next is
    ''' active, most failing statements are skipped silently; only the open is checked, through
    ''' Err.Number.
    ''' </summary>
    Private Sub RecieveFile()
        Dim pos As Short

        Dim DlgTitle As String, Filter As String
        Dim InitFile As String, InitPath As String
        Dim Result As String
        Dim FilterNum As Short

        On Error Resume Next

        ' mnuReceiveFile_Click sets DirRet to 2 on the boot and mimic paths. A zero here skips the
        ' dialog and the cleanup block, so only the toolbar restore and the echo-off step run.
        If DirRet = 0 Then
            GoTo ReceiveDone
        End If

        ' Boot mode saves a raw .bin image; the other modes build a default name from
        ' ReceiveFileName below.
        If BootVersion Then
            'If system is boot version
            DlgTitle = LoadString(142)
            Filter = LoadString(143) & "(*.Bin)|*.Bin"
            InitFile = ".bin"
            FilterNum = 142
        Else
            If mimicOn Then
                ' need to know file size in mimic mode
                DlgTitle = LoadString(177)
                FilterNum = 177
            Else
                DlgTitle = LoadString(141)
                FilterNum = 141
            End If
            Filter = "Text File(*.TXT)|*.txt"

            InitFile = LCase(ReceiveFileName)

            ' The name counts as having an extension only when it has at least five characters and
            ' a dot fourth from the end. So "ab.c" becomes "ab.c.txt", and "notes" (with "o" in
            ' that spot) becomes "notes.txt". "DOC.BRL" becomes "doc.brl" and switches the filter
            ' to braille files, while "DATA.XYZ" keeps its original case and the text filter.
            pos = Len(ReceiveFileName)

            If pos < 5 Then
                InitFile = LCase(ReceiveFileName & ".txt")
            ElseIf Mid(ReceiveFileName, pos - 3, 1) <> "." Then
                InitFile = LCase(ReceiveFileName & ".txt")
            Else
                If UCase(Right(ReceiveFileName, 4)) = ".BRL" Then
                    Filter = "Braille File(*.BRL)|*.brl"
                ElseIf UCase(Right(ReceiveFileName, 4)) = ".BMF" Then
                    Filter = "Braille Music File(*.BMF)|*.bmf"
                ElseIf UCase(Right(ReceiveFileName, 4)) = ".BRG" Then
                    Filter = "Braille Graphic File(*.BRG)|*.brg"
                ElseIf UCase(Right(ReceiveFileName, 4)) = ".BRF" Then
                    Filter = "Duxbury Braille File(*.BRF)|*.brf"
                Else
                    InitFile = ReceiveFileName
                End If
            End If
        End If
        ' The dialog starts in the send folder, but the chosen folder is then stored as the
        ' save-text path.
        InitPath = Options.Paths.SendFilePath

        'save last WorkDir

        Temp = Dialogs.GetSaveFilename(Me, Filter, DlgTitle, InitPath, InitFile)

        If Temp Is Nothing Then
            'User Canceled
            GoTo ReceiveCleanup
        End If

        ' Binary mode does not truncate an existing file, so deleting it first keeps bytes from an
        ' earlier, longer file out of the new one.
        If IO.File.Exists(Temp) Then
            IO.File.Delete(Temp)
        End If

        Options.Paths.SaveTextPath = IO.Path.GetDirectoryName(Temp)

        ' The handle goes into the shared hLogFile rather than a local, so it stays open after
        ' this method; no statement here writes to it.
        hLogFile = FreeFile()

        FileOpen(hLogFile, Temp, OpenMode.Binary, OpenAccess.Write)
        If Err.Number Then
            MsgBox(ErrorToString(), MsgBoxStyle.Exclamation)
            GoTo ReceiveCleanup
        Else
            ' After the delete the file is empty, so LOF is 0 and this seeks to position 1, the
            ' first byte in VB's 1-based file positions.
            Seek(hLogFile, LOF(hLogFile) + 1) 'Write a Byte at end of File
        End If

        ' Entries that could start another transfer are disabled here and turned back on at
        ' ReceiveDone. There, EmbossFile and Directory come back only when mimic mode is off.
        mnuReceiveFile.Enabled = False
        tbrToolbar.Buttons("OpenLogFile").Enabled = False
        tbrToolbar.Buttons("buttonDisplayFile").Enabled = False
        CancelSend = False
        If BootVersion Then
            frmCancelSend.DefInstance.Label1.Text = LoadString(145) & Temp
            frmCancelSend.DefInstance.Label2.Text = LoadString(146)
        Else
            frmCancelSend.DefInstance.Label1.Text = LoadString(147) & Temp
            frmCancelSend.DefInstance.Label2.Text = LoadString(148)
            tbrToolbar.Buttons("TransmitTextFile").Enabled = False
            If mnuClearScreen.Enabled = True Then
                tbrToolbar.Buttons("SaveFile").Enabled = False
            End If
            StartSending = True
        End If
        ' In mimic mode the progress bar is hidden and a modal message must be closed before
        ' receiving starts. Otherwise the bar's maximum is the expected length in FLength, for
        ' example 1048576 from mnuReceiveFile_Click.
        If mimicOn Then
            frmCancelSend.DefInstance.Text = LoadString(81)
            frmCancelSend.DefInstance.ProgressBar1.Visible = False
            frmCancelSend.DefInstance.ProgressBar1.Maximum = FLength
            ret = MsgBox(LoadString(149), MsgBoxStyle.OkOnly, LoadString(172))
        Else
            If BootVersion Then
                frmCancelSend.DefInstance.Command1.Visible = False
                frmCancelSend.DefInstance.Text = LoadString(173)
            Else
                frmCancelSend.DefInstance.Text = LoadString(174)
                tbrToolbar.Buttons("EmbossFile").Enabled = False
                tbrToolbar.Buttons("Directory").Enabled = False
            End If
            frmCancelSend.DefInstance.ProgressBar1.Maximum = FLength
            frmCancelSend.DefInstance.ProgressBar1.Value = 1
        End If
        frmCancelSend.DefInstance.Command1.Text = LoadString(26)

        ReceiveNoEcho = True
        ' From here FLength no longer holds the expected size: it records the SCount value last
        ' shown, so the display can be refreshed every 100 counts. SCount must start at zero for
        ' that difference to be right.
        FLength = 0
        SCount = 0

        preLen = 0
        preStr = ""

        ' #### v3.5 support
        If BootVersion Then
            ' #### v3.5 support
            BootIgnored = True
            MBFile = True
            ' Boot mode requests the image with the mr command. BootIgnored is raised only around
            ' this one send and cleared straight after.
            Result = StartCmd & "mr" & EndCmd
            SendCommand3(Result, 0, False)
            BootIgnored = False
        End If

        frmCancelSend.DefInstance.Show(Me)
        DoProcessShow = True

        If mimicOn = True Then
            ' Mimic mode gets 30000 ms on ReplyEndTimer, and other modes get 5000 ms.
            ReplyEndTimer.Interval = 30000
        Else
            ReplyEndTimer.Interval = 5000
        End If

        ' The timer is enabled before the request goes out, and the wait loop treats a disabled
        ' timer as the end of the transfer.
        ReplyEndTimer.Enabled = True
        ReceiveFinished = False

        ' #### v3.5 support
        If Not BootVersion Then
            ' #### v3.5 support
            Result = StartCmd & "pr " & ReceiveFileName & EndCmd
            SendCommand3(Result, 0, False)
        End If

        StartTiming()

        ' The wait ends on Cancel, on ReceiveFinished, or once ReplyEndTimer has been disabled.
        Do

            System.Windows.Forms.Application.DoEvents()

            ' Refreshes are throttled to happen only once SCount has grown by 100 or more. With
            ' FLength at 100 and SCount at 250, the label shows 250 and FLength becomes 250. The
            ' bar moves only while SCount stays within its maximum, and boot mode never updates
            ' the count here.
            If Not BootVersion And SCount - FLength >= 100 Then
                frmCancelSend.DefInstance.Label3.Text = Str(SCount)
                FLength = SCount
                If SCount > frmCancelSend.DefInstance.ProgressBar1.Maximum Then
                    'Do nothing
                Else
                    frmCancelSend.DefInstance.ProgressBar1.Value = SCount
                End If
                If mimicOn = True And frmCancelSend.DefInstance.Command1.Visible = True Then
                    frmCancelSend.DefInstance.Command1.Visible = False
                End If
            End If
        Loop Until CancelSend = True Or ReceiveFinished = True Or ReplyEndTimer.Enabled = False

        ' Setting CancelSend after the loop marks the session as over for any other code that
        ' tests it.
        ReceiveNoEcho = False
        CancelSend = True

        frmCancelSend.DefInstance.Close()

' Reached after a normal end, a cancelled save dialog or a failed open. When embOff is clear and
' MBNewVersion is set, em on is sent again and the indicators return to the connected state.
ReceiveCleanup:
        DoProcessShow = False
        If Not BootVersion And Not embOff And MBNewVersion Then
            Result = StartCmd & "em on" & EndCmd
            SendCommand2(Result, 0, False)
            Text1.Enabled = True
            Text1.Text = LoadString(109)
            Text1.Enabled = False
            mnuMimicConnect.Enabled = False
            mnuMimicDisconnect.Enabled = True
            imgConnected(1).BringToFront()
        End If
        MemFlash = False
        DirRet = 0

' Every path ends here, including a zero DirRet. When Echo is set, it sends MBPort followed by "
' off".
ReceiveDone:
        mnuCloseLog_Click()
        If Not BootVersion Then
            tbrToolbar.Buttons("TransmitTextFile").Enabled = True
            If mnuClearScreen.Enabled = True Then
                tbrToolbar.Buttons("SaveFile").Enabled = True
            End If
            StartSending = False
            If Not mimicOn Then
                tbrToolbar.Buttons("EmbossFile").Enabled = True
                tbrToolbar.Buttons("Directory").Enabled = True
            End If
        End If
        If Echo Then
            Result = StartCmd & MBPort & " off" & EndCmd
            SendCommand3(Result, 0, False)
        End If

    End Sub

    ''' <summary>
    ''' Entry point for receiving. Boot and mimic sessions skip the directory dialog: they get a
    ''' 1024 * 1024 = 1048576 progress maximum, set MemFlash and DirRet = 2, and go straight to
    ''' RecieveFile. Otherwise nothing happens unless MBOpen is set. In that case the directory
    ''' dialog runs modally first, and a DirRet of 2 afterwards shows not-connected and, when
    ''' MBNewVersion is clear, sets embOff.
    ''' </summary>
    Public Sub mnuReceiveFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReceiveFile.Click
        'Check to see that microbraille is in correct mode and retrieve the directory

        On Error Resume Next

        mnuCloseLog_Click()

        If BootVersion = True Or mimicOn = True Then
            FLength = 1024 * 1024
            MemFlash = True
            DirRet = 2
            RecieveFile()
            Exit Sub
        End If

        If MBOpen Then
            ReceiveFile = True
            If mimicOn = False Then MBDirView.DefInstance.ShowDialog()
            If embOff = False Then
                If DirRet = 2 Then
                    Text1.Enabled = True
                    Text1.Text = LoadString(110)
                    Text1.Enabled = False
                    mnuMimicConnect.Enabled = True
                    mnuMimicDisconnect.Enabled = False
                    imgNotConnected(1).BringToFront()
                    If MBNewVersion = False Then embOff = True
                Else
                    ' When the dialog left DirRet at another value and MBNewVersion is clear, em
                    ' on is sent before the receive starts.
                    If MBNewVersion = False Then
                        Dim Result As String = StartCmd & "em on" & EndCmd
                        SendCommand2(Result, 0, False)
                    End If
                End If
            End If
            RecieveFile()
        End If
    End Sub

    ''' <summary>
    ''' Writes the terminal text as plain text to a file the user picks. The folder is remembered
    ''' even if the write then fails, and any exception from SaveFile comes back as IOError instead
    ''' of being thrown.
    ''' </summary>
    Private Function SaveScreen() As SaveScreenResult
        Dim Temp As String, DlgTitle As String

        Dim Filter As String
        Dim InitFile As String, InitPath As String

        Filter = LoadString(115) & "(*.Txt)|*.Txt"
        DlgTitle = LoadString(150)
        InitPath = Options.Paths.SaveTextPath

        'save last WorkDir
        Temp = Dialogs.GetSaveFilename(Me, Filter, DlgTitle, InitPath, InitFile)

        If Temp Is Nothing Then
            'User Canceled
            Return SaveScreenResult.Cancelled
        End If

        Options.Paths.SaveTextPath = IO.Path.GetDirectoryName(Temp)

        Try
            txtTerm.SaveFile(Temp, RichTextBoxStreamType.PlainText)
        Catch
            Return SaveScreenResult.IOError
        End Try

        Return SaveScreenResult.OK
    End Function

    Public Sub mnuSaveScreen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveScreen.Click

        If Me.SaveScreen() = SaveScreenResult.OK Then
            Me.ScreenSaved = True 'this is here so that when the screen is cleared in PrintTextFile() it can be restored if the Print is canceled
        End If
    End Sub

    ''' <summary>
    ''' The send-text handler is called directly and runs synchronously, so the upgrade button stays
    ''' disabled for the whole send.
    ''' </summary>
    Public Sub mnuUpgradeMB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUpgradeMB.Click
        Me.tbrToolbar.Buttons("UpgradeMBSoftware").Enabled = False
        mnuSendText_Click(Me.mnuSendText, New System.EventArgs())
        Me.tbrToolbar.Buttons("UpgradeMBSoftware").Enabled = True
    End Sub

    ''' <summary>
    ''' Turns two ASCII hex digits into a byte, with hChar as the high nibble and lChar as the low
    ''' one. Only 0-9 and uppercase A-F count; any other character adds nothing. Example: hChar "A"
    ''' (65) gives 65 - 55 = 10, shifted to 160, and lChar "5" (53) And 15 gives 5, so the result is
    ''' 165, &amp;HA5.
    ''' </summary>
    Private Function htoi(ByVal lChar As Byte, ByVal hChar As Byte) As Byte
        Dim Result As Byte
        If hChar >= 48 And hChar <= 57 Then
            Result = hChar And &HFS
        ElseIf hChar >= 65 And hChar <= 70 Then
            Result = hChar - 55
        End If
        Result = Result << 4
        If lChar >= 48 And lChar <= 57 Then
            Result = Result Or (lChar And &HFS)
        ElseIf lChar >= 65 And lChar <= 70 Then
            Result = Result + (lChar - 55)
        End If
        htoi = Result
    End Function
    ''' <summary>
    ''' Adds every byte modulo 256 and accepts the line when the total is zero, which holds when the
    ''' last byte is the two's complement of the rest. Example: 01 00 00 00 41 sums to 66, and a
    ''' checksum byte of 190 brings the total to 256, reduced to 0, so the line passes. An empty
    ''' array also passes.
    ''' </summary>
    Public Function CheckLineChecksum(ByVal bytes As Byte()) As Boolean
        Dim LineLen As Long, checksum As Integer, i As Integer
        LineLen = bytes.GetLength(0)
        checksum = 0
        For i = 0 To LineLen - 1
            checksum = checksum + bytes(i)
            If checksum > 255 Then checksum = checksum - 256
        Next
        If checksum = 0 Then
            CheckLineChecksum = True
        Else
            CheckLineChecksum = False
        End If
    End Function
    ''' <summary>
    ''' Converts a hex text image into a flat binary where each byte's offset equals its address,
    ''' filling gaps with 255. The output file must already exist, since it is opened with
    ''' FileMode.Open. On success it returns True and leaves the image size, the byte sum of the
    ''' whole output modulo 256, and chg in flash_cmd; a checksum failure or Cancel returns False.
    ''' </summary>
    Private Function HexToBin(ByVal infilename As String, ByVal outfilename As String) As Boolean
        Dim bytes As Byte()
        Dim chksumFailed As Boolean
        Dim i As Integer
        Dim ip As IO.StreamReader
        Dim ifs As IO.FileStream

        Dim numsaved As Long, lastpercent As Long
        Dim templine As String
        Dim caddr As Integer
        Dim filler As Byte, fileLen As Long
        numsaved = 0 : lastpercent = 0
        startadd = 0
        Dim ofs As New IO.FileStream(outfilename, IO.FileMode.Open)
        Dim iwriter = New IO.BinaryWriter(ofs)

        ifs = New IO.FileStream(infilename, IO.FileMode.Open)
        ip = New IO.StreamReader(ifs)
        ' The handler is installed only after both files are opened, so a missing file raises to
        ' the caller instead of reaching ConvertFailed.
        On Error GoTo ConvertFailed
        fileLen = ifs.Length

        CancelSend = False

        frmCancelSend.DefInstance.Text = LoadString(151)
        frmCancelSend.DefInstance.Label1.Text = "Convert " & Temp & " to dumphex.bin"
        frmCancelSend.DefInstance.Label2.Text = "Formatting ..."
        frmCancelSend.DefInstance.ProgressBar1.Maximum = fileLen
        frmCancelSend.DefInstance.Command1.Text = LoadString(26)
        frmCancelSend.DefInstance.ProgressBar1.Value = 1

        frmCancelSend.DefInstance.Show(Me)
        DoProcessShow = True
        System.Windows.Forms.Application.DoEvents()

        templine = ip.ReadLine
        chksumFailed = False
        i = 0
        Dim lastaddr As Long

        Dim chg As Integer, eaddr As Integer = 0, cs As Integer, daddr As Integer

        Dim X As Int32
        Dim minclen As Integer
        filler = 255
        ' Progress is refreshed each time about a twelfth of the input length has been written: a
        ' 12000-byte hex file refreshes after every 1000 output bytes.
        minclen = fileLen \ 12

        ' ReadLine returns Nothing at the end of the stream, and VB treats Nothing and an empty
        ' string as equal here, so a blank line also ends the conversion.
        Do Until templine = vbNullString
            ' The first character of each line is dropped and the rest is read as pairs of hex
            ' digits. Byte 3 is the record type, bytes 1-2 the address, and the last byte the
            ' checksum. The line length, not byte 0, decides how many data bytes are written.
            templine = templine.Substring(1)
            bytes = New Byte(((templine.Length \ 2) - 1)) {}

            For index As Integer = 0 To templine.Length - 1 Step 2
                Dim byteValue As String = templine.Substring(index, 2)
                Dim _byte As Byte = Convert.ToByte(byteValue, 16)
                bytes.SetValue(_byte, index \ 2)
            Next

            If CheckLineChecksum(bytes) = False Then
                chksumFailed = True
                Exit Do
            End If

            ' Type 4 records set the upper address part used by later records. Values of 16 or
            ' more are folded into 0-15 with Mod 16, and chg is set on the first such record.
            If bytes(3) = &H4 Then
                daddr = (CInt(bytes(4)) << 8) + bytes(5)
                If daddr >= 16 Then
                    If chg = 0 Then chg = caddr / 16
                    daddr = daddr Mod 16
                End If
                GoTo continueloop
            End If

            ' The full address joins the upper part and the two address bytes: upper part 1 with
            ' bytes 20 00 gives 65536 + 8192 = 73728.
            eaddr = (daddr << 16) + (CInt(bytes(1)) << 8) + bytes(2)

            ' fill gap
            Do While eaddr > i
                iwriter.Write(filler)
                i = i + 1
                numsaved = numsaved + 1
            Loop

            ' Writes everything between the type byte and the checksum byte. lastaddr counts only
            ' these data bytes and cs keeps their sum modulo 256; padding bytes are counted in i
            ' but not in cs.
            For X = 4 To (bytes.GetLength(0) - 2)
                ' write data
                iwriter.Write(bytes(X))
                lastaddr = lastaddr + 1
                cs = cs + bytes(X)
                If cs > 255 Then cs = cs - 256
                i = i + 1
                numsaved = numsaved + 1
            Next

continueloop:

            If lastpercent + minclen < numsaved Then
                frmCancelSend.DefInstance.Label3.Text = Str(numsaved)
                frmCancelSend.DefInstance.ProgressBar1.Value = CInt(ifs.Position)
                System.Windows.Forms.Application.DoEvents()
                lastpercent = numsaved
            End If

            templine = ip.ReadLine
        Loop

        ip.Close()

        If chksumFailed Then
            CancelSend = True
        End If

        frmCancelSend.DefInstance.Label3.Text = Str(SCount)
        System.Windows.Forms.Application.DoEvents()

        frmCancelSend.DefInstance.Close()

        ' Cancel and a failed checksum end the same way: the output stays as far as it was
        ' written, and False is returned.
        If CancelSend Then    ' user pressed "Cancel" button
            iwriter.Close()
            Return False
        End If

        CancelSend = True
        DoProcessShow = False

        ' The writer's current position equals the number of bytes written, which is the image
        ' size.
        startadd = iwriter.Seek(0, IO.SeekOrigin.Current)
        iwriter.Close()

        ' fill the checksum to the end of last section
        Do Until lastaddr >= startadd
            lastaddr = lastaddr + 1
            cs = cs + filler
            If cs > 255 Then cs = cs - 256
        Loop

        ' Str puts a leading space before each non-negative number, so for the example above with
        ' chg 0 this holds " 5 4 0".
        flash_cmd = Str(startadd) & Str(cs) & Str(chg)

        Return True

ConvertFailed:
        ' A line that is not all hex digits, or has an odd digit count, ends up here; both
        ' files are closed so neither stays locked.
        ip.Close()
        iwriter.Close()
        Return False
    End Function

    ''' <summary>
    ''' Compares the version in SendFileName with VersionOld and returns True when the user
    ''' declines. A name starting with V gives the two digits after it; otherwise the first three
    ''' characters are used, and characters 6 and 7 are then compared as a string. Example:
    ''' "V12xx03" against "V12xx05" gives 12 and 12, then "03" is below "05", so the older-version
    ''' question is asked. A newer file returns False without a prompt, and digits that do not parse
    ''' make Convert.ToInt32 throw.
    ''' </summary>
    Private Function ver_conflit() As Boolean
        Dim version_cmp_new As Integer, version_cmp_file As Integer 'share, compare version
        ver_conflit = False
        If Mid(VersionOld.ToUpper, 1, 1) = "V" Then
            version_cmp_file = Convert.ToInt32(Mid(VersionOld, 2, 2))
        Else
            version_cmp_file = Convert.ToInt32(Mid(VersionOld, 1, 3))
        End If

        If Mid(SendFileName.ToUpper, 1, 1) = "V" Then
            version_cmp_new = Convert.ToInt32(Mid(SendFileName, 2, 2))
        Else
            version_cmp_new = Convert.ToInt32(Mid(SendFileName, 1, 3))
        End If

        If version_cmp_new = version_cmp_file And Mid(SendFileName, 6, 2) = Mid(VersionOld, 6, 2) Then
            ret = MsgBox(LoadString(290), (MsgBoxStyle.YesNo + MsgBoxStyle.Question), LoadString(285))
            If ret = MsgBoxResult.No Then ver_conflit = True
        ElseIf version_cmp_new < version_cmp_file Or (version_cmp_new = version_cmp_file And Mid(SendFileName, 6, 2) < Mid(VersionOld, 6, 2)) Then
            ret = MsgBox(LoadString(291), (MsgBoxStyle.YesNo + MsgBoxStyle.Question), LoadString(285))
            If ret = MsgBoxResult.No Then ver_conflit = True
        End If
    End Function
    ''' <summary>
    ''' Returns the chosen path, and stores its folder as the new send path only when the user
    ''' confirms.
    ''' </summary>
    Private Function AskForSendFilename() As String
        ' returns Nothing if user canceled
        AskForSendFilename = Nothing
        Dim dlg As New OpenFileDialog
        dlg.Title = LoadString(114)
        dlg.Filter = "Text File(*.TXT)|*.txt|Braille File(*.BRL)|*.brl|Braille Music File(*.BMF)|*.bmf|Braille Graphic File(*.BRG)|*.brg|Duxbury Braille File(*.BRF)|*.brf"
        dlg.FilterIndex = 1
        dlg.InitialDirectory = Options.Paths.SendFilePath
        dlg.FileName = ""
        Dim ret As DialogResult = dlg.ShowDialog(Me)
        If ret = Windows.Forms.DialogResult.OK Then
            AskForSendFilename = dlg.FileName()
            Options.Paths.SendFilePath = IO.Path.GetDirectoryName(dlg.FileName)
        End If
        dlg.Dispose()
    End Function

    ''' <summary>
    ''' serial is overwritten with the dialog's value only on OK; on cancel the caller's value
    ''' stays.
    ''' </summary>
    Private Function ShowSerialAndVersionDialog(ByRef serial As String, ByVal version As String) As Boolean
        Dim dlg As New lineSpace
        dlg.SerialNumber = serial
        dlg.Version = version
        Dim res As Boolean = dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK
        If res Then
            serial = dlg.SerialNumber
        End If
        dlg.Dispose()
        dlg = Nothing
        Return res
    End Function

    ''' <summary>
    ''' model_upgrade is copied even when the dialog was cancelled; only the return value tells the
    ''' two cases apart.
    ''' </summary>
    Private Function ShowUpdateUpgradeDialog(ByRef model_upgrade As Boolean) As Boolean
        ' model_upgrade: FALSE=update only, TRUE=update or upgrade
        Dim dlg As New frmUpdate()
        Dim res As DialogResult = dlg.ShowDialog(Me)
        model_upgrade = dlg.ModelUpgrade
        dlg.Dispose()
        dlg = Nothing
        Dim ok As Boolean = res = Windows.Forms.DialogResult.OK
        Return ok
    End Function

    ''' <summary>
    ''' Pre-fills the dialog with SerialOld and VersionOld; only the closing result comes back, and
    ''' nothing entered is read here.
    ''' </summary>
    Private Function ShowLicenceNumberDialog() As Boolean
        Dim dlg As New frmModel
        dlg.SerialNo = SerialOld
        dlg.Version = VersionOld
        Dim res As DialogResult = dlg.ShowDialog(Me)
        dlg.Dispose()
        dlg = Nothing
        Dim ok As Boolean = res = Windows.Forms.DialogResult.OK
        Return ok
    End Function

    ''' <summary>
    ''' This picker and the two after it each keep their own remembered folder in Options.Paths,
    ''' updated only on OK.
    ''' </summary>
    Private Function AskForSoftwareFile() As String
        ' returns Nothing if user canceled
        AskForSoftwareFile = Nothing
        Dim tempLang As String
        Dim dlg As New OpenFileDialog
        tempLang = LoadString(152)

        dlg.Filter = tempLang & "(*.HEX)|*.hex"
        dlg.Title = LoadString(151)
        dlg.InitialDirectory = Options.Paths.SoftwarePath
        Dim ret As DialogResult = dlg.ShowDialog(Me)
        If ret = Windows.Forms.DialogResult.OK Then
            AskForSoftwareFile = dlg.FileName()
            Options.Paths.SoftwarePath = IO.Path.GetDirectoryName(dlg.FileName)
        End If
        dlg.Dispose()
    End Function
    Private Function AskForBootloaderFile() As String
        ' returns Nothing if user canceled
        AskForBootloaderFile = Nothing
        Dim tempLang As String
        Dim dlg As New OpenFileDialog
        tempLang = LoadString(152)

        dlg.Filter = tempLang & "(*.HEX)|*.hex"
        dlg.Title = LoadString(280) 'get boot file name
        dlg.InitialDirectory = Options.Paths.BootloaderPath
        Dim ret As DialogResult = dlg.ShowDialog(Me)
        If ret = Windows.Forms.DialogResult.OK Then
            AskForBootloaderFile = dlg.FileName()
            Options.Paths.BootloaderPath = IO.Path.GetDirectoryName(dlg.FileName)
        End If
        dlg.Dispose()
    End Function

    ''' <summary>
    ''' Sound files come in two kinds, .sfx and .dix, offered as two filter entries.
    ''' </summary>
    Private Function AskForSoundFile() As String
        ' returns Nothing if user canceled
        AskForSoundFile = Nothing
        Dim tmp_sfx As String
        Dim tmp_dix As String

        Dim dlg As New OpenFileDialog
        tmp_sfx = LoadString(277)
        tmp_dix = LoadString(278)

        dlg.Filter = tmp_sfx & "(*.SFX)|*.sfx|" & tmp_dix & "(*.DIX)|*.dix"
        dlg.Title = LoadString(279) 'get sfx file name
        dlg.InitialDirectory = Options.Paths.SoundsPath
        Dim ret As DialogResult = dlg.ShowDialog(Me)
        If ret = Windows.Forms.DialogResult.OK Then
            AskForSoundFile = dlg.FileName()
            Options.Paths.SoundsPath = IO.Path.GetDirectoryName(dlg.FileName)
        End If
        dlg.Dispose()
    End Function

    ''' <summary>
    ''' Sends one sound header in two parts from the open send file hSend and waits for the reply.
    ''' FileGet reads sequentially, so order matters: 9 bytes go first, then 5 more after a 250 ms
    ''' pause and a drain, and on success one more byte is consumed, 15 in all. A cancel while
    ''' flash_wait is above zero resets flash_wait and returns before the second part.
    ''' </summary>
    Private Sub UploadSoundHeaders(ByVal file As Integer)
        Dim temparray() As Byte = New Byte(8) {}, temp As Byte
        Trace.WriteLine("UploadSoundHeaders")
        FileGet(CInt(hSend), temparray)
        Trace.WriteLine(String.Format("AxMSCom.Write(...,...,{0:d}) - 2", temparray.Length))
        AxMSCom.Write(temparray, 0, temparray.Length)

        ' Disabling before re-enabling restarts the timer, so the full 250 ms counts from this
        ' point.
        WaitTimer.Enabled = False

        ' The 250 ms wait ends only when WaitTimer is disabled, while DoEvents keeps the UI
        ' running.
        WaitTimer.Interval = 250

        WaitTimer.Enabled = True
        While WaitTimer.Enabled
            Application.DoEvents()
        End While

        WaitForAllDataSentOrCancel()

        If CancelSend = True AndAlso flash_wait > 0 Then
            flash_wait = 0
            Trace.WriteLine(String.Format("flash_wait = {0:d} - 1", flash_wait))
            Exit Sub
        End If

        ' send the rest of 5 bytes information
        ReDim temparray(4)
        FileGet(CInt(hSend), temparray)
        Trace.WriteLine(String.Format("AxMSCom.Write(...,...,{0:d}) - 3", temparray.Length))
        AxMSCom.Write(temparray, 0, temparray.Length)

        ' wait for ack and next section
        Do While (flash_wait = 1 Or flash_wait = 4) And CancelSend = False
            Application.DoEvents()
        Loop

        ' an error occurs
        If CancelSend = True Or flash_wait <> 2 Then
            Exit Sub
        End If

        ' remove the ack data
        FileGet(CInt(hSend), temp)
    End Sub

    ''' <summary>
    ''' Runs the update handshake. For MB25C units a language dialog comes first, and NoChange
    ''' closes hSend and leaves before any state changes. flash_wait is then set to 1 and the method
    ''' waits until it reaches 4 or more, whether or not the vch command went out; a value of 5 ends
    ''' with a warning.
    ''' </summary>
    Private Sub HandleModelUpdate()
        Trace.WriteLine("HandleModelUpdate()")

        If MB25C = True Then
            SelLanguage.DefInstance.ShowDialog()
            If NoChange = True Then
                FileClose(CInt(hSend))
                Exit Sub
            End If
        End If
        flash_wait = 1
        Trace.WriteLine(String.Format("flash_wait = {0:d} - 2", flash_wait))
        BootIgnored = True
        ' #### v3.5 support
        If ConnectionType = MBConnectionType.ProgramSoftware And ModelUpdate = True Then

            Dim Command As String

            If MB25C = True Then

                ' The language is sent as one character: Chr(SLanguage + 48) turns 3 into "3". The
                ' file name, serial and version are joined without separators.
                Command = StartCmd & "vch1 " & SendFileName & SerialTxt & HVersion & CStr(Chr(SLanguage + 48)) & EndCmd
            Else
                Command = StartCmd & "vch " & SendFileName & SerialTxt & HVersion & EndCmd
            End If
            SendCommand2(Command, 1000, True)

        End If
        BootIgnored = False
        Do While flash_wait < 4
            Application.DoEvents()
        Loop

        If flash_wait = 5 Then
            MsgBox(LoadString(292) & vbNewLine & LoadString(293), vbExclamation)
        End If
    End Sub

End Class
