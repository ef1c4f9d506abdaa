' A Windows Forms dialog that shows the file directory of the attached device and works in one of
' four modes, chosen by the shared flags ReceiveFile, SendFile and MBManagement, with display as
' the fallback. On load it sends setup commands, fills the shared DirTxt/DirLen rows through
' DirCmd and the free memory through FreeCmd, then lists the rows and sets the title, buttons and
' focus for the mode. Confirm validates the typed name, checks it against the listed names, and
' either sends a device command and sets DirRet to 1, or records what to transfer and sets DirRet
' to 2. Delete and undelete edit the list and refresh the free memory. Every exit path goes
' through the Closed handler, which clears ReceiveFile and SendFile.
Imports System.ComponentModel
Imports Utils
Imports MB_Comm.StringExtensions
Imports Utils.Extensions


Friend Class MBDirView
    Inherits Form

    ''' <summary>
    ''' Single shared form; the getter builds a new one whenever none exists or the last one was
    ''' disposed, so reopening after Close works.
    ''' </summary>
    Private Shared localInstance As MBDirView
    Private Shared InitializingInstance As Boolean
    ''' <summary>
    ''' True from load until the first selection change has run, so that first change can put
    ''' SendFileName into the filename field.
    ''' </summary>
    Private first As Boolean
    ''' <summary>
    ''' Set on load to False when SendFileName matches a listed file, True otherwise.
    ''' </summary>
    Private newname As Boolean

    Public Shared Property Instance() As MBDirView
        Get
            If localInstance Is Nothing OrElse localInstance.IsDisposed Then
                InitializingInstance = True
                localInstance = New MBDirView()
                InitializingInstance = False
            End If
            Return localInstance
        End Get
        Set(ByVal value As MBDirView)
            localInstance = value
        End Set
    End Property

    ''' <summary>
    ''' Goes through the Closed handler rather than Close alone, so the mode flags are cleared too.
    ''' </summary>
    Private Sub ExitClicked(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ExitButton.Click
        MBDirView_Closed(Me, New EventArgs())
    End Sub


    '------------------------------------------------------------
    ' Funzione che riconosce i nomi dei file validi e restituisce
    ' zero se ilnome è valido;
    ' 1 se c'è uno spazio nel nomefile
    ' 2 se il nome non comincia con una lettera;
    ' 3 se il nome è più lungo di 15 caratteri(22 per il MB nuovo);
    ' 4 se il nome contiene caratteri proibiti come : or ?
    ' 5 se il nome è vuoto
    Private Function ValidName(ByVal name As String) As Short
        ' Checks run in a fixed order and the first failure wins: empty, first character, length,
        ' then the remaining characters. Example: "1ABC" fails with 2 because Asc("1") is 49,
        ' below 65; "#ABC" passes the first check because 35 is allowed, as is 44. A 16-character
        ' name returns 3 only on the old version.
        Dim Length, Ch, i As Integer, c As Char
        Length = name.Length
        If Length = 0 Then Return 5
        name = name.ToUpper
        Ch = Asc(name.Chars(0))
        If (((Ch < 65) And (Ch <> 35) And (Ch <> 44)) Or (Ch > 90)) Then Return 2
        If ((MBNewVersion And (Length > 22)) Or (Not MBNewVersion And (Length > 15))) Then Return 3
        ' Starts at index 1 because the first character was already checked; a leading space has
        ' already returned 2 (32 is below 65).
        For i = 1 To Length - 1
            c = name.Chars(i)
            Ch = Asc(c)
            Select Case c
                Case " "c
                    Return 1
                Case "/"c, "\"c, ":"c, "*"c, "?"c, Chr(34), "<"c, ">"c, "|"c
                    Return 4
            End Select
        Next
        Return 0
    End Function

    Private Sub ConfirmClicked(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ConfirmButton.Click

        Dim MySrcDstFileName, buf As String
		' The selected encoding is applied before any mode branch, so it takes effect even when
		' validation then fails.
		Dim currentEncodingInList As MBComm.CodePageFormat = CType(EncodingsSelection.SelectedItem, MBComm.CodePageFormat)
		FileHandler.CurrentEncoding = currentEncodingInList.Value
        If ReceiveFile = True Then
            ' A row holds the name, then spaces, then the size; Index is moved past the run of
            ' spaces to the first size digit.
            buf = DirTxt(DeviceFilesList.SelectedIndex)
            Dim Index As Integer = buf.IndexOf(" ")
            While Index < buf.Length
                If buf(Index) <> " " Then Exit While
                Index += 1
            End While
            If MBNewVersion And Not embOff Then
                MBFile = True
                SendCommand(Commands.EMBOSSING_OFF, 0, False, True)
            End If
            Dim SizeEnd As Integer = buf.IndexOf(" ", Index)
            If SizeEnd = -1 Then SizeEnd = buf.Length
            ' The listed size is scaled before use, e.g. a size of 1000 gives CInt(1021.6) = 1022.
            FLength = CInt(Val(buf.Substring(Index, SizeEnd - Index)) * 1.0216)
            MBFile = True
            SwitchBackwardTranslation = SwitchTranslationCheckbox.Checked
            ReceiveFileName = FilenameField.Text
        Else
            MySrcDstFileName = FilenameField.Text
            ' Send, rename and display all validate the typed name; receive takes the selected row
            ' as it is.
            Dim validity As Short = ValidName(MySrcDstFileName)
            If validity > 0 Then
                Select Case validity
                    Case 1
                        MySrcDstFileName = My.Resources.Strings.NoSpacesAllowedAlert
                    Case 2
                        MySrcDstFileName = My.Resources.Strings.MustStartWithLetterAlert
                    Case 3
                        MySrcDstFileName = If(MBNewVersion, My.Resources.Strings.NameTooLong22Alert, My.Resources.Strings.NameTooLong15Alert)
                    Case 4
                        MySrcDstFileName = My.Resources.Strings.DisallowedCharactersAlert & vbCrLf & "     / \ : * ? "" < > |"
                    Case Else
                        MySrcDstFileName = My.Resources.Strings.MustTypeNameAlert
                End Select
                MsgBox(MySrcDstFileName, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle), My.Resources.Strings.InvalidFilenameAlert)
                FilenameField.Focus()
                Return
            End If
            ' Compares the typed name with the name part of each row. Equal length plus IndexOf =
            ' 0 means the two are equal once uppercased. The typed name is uppercased only when a
            ' row of the same length is met, so the later commands may carry it in either case.
            For i As Integer = 0 To DirLen - 1
                buf = DirTxt(i)
                buf = buf.Substring(0, buf.IndexOf(" "))
                If buf.Length = MySrcDstFileName.Length Then
                    buf = buf.ToUpper()
                    MySrcDstFileName = MySrcDstFileName.ToUpper()
                    If MySrcDstFileName.IndexOf(buf) = 0 Then
                        ' In management mode, renaming onto a name already listed is refused.
                        If MBManagement Then
                            MsgBox(My.Resources.Strings.FileName & MySrcDstFileName & My.Resources.Strings.Existed, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle), My.Resources.Strings.RenameFile)
                            FilenameField.Focus()
                            Return
                        End If
                        ' Display mode: a matching file is printed to the terminal, which is made
                        ' editable, and the dialog closes with DirRet 1.
                        If Not SendFile Then
                            If Not MBNewVersion And Not embOff Then SendCommand(Commands.EMBOSSING_OFF, 0, False, True)
                            MBFile = True
                            DisplayFile = CShort(DisplayFile + 2)
                            FrmTerminal.DefInstance.TxtTerm.ReadOnly = False
                            SwitchBackwardTranslation = SwitchTranslationCheckbox.Checked
                            If (SwitchBackwardTranslation) Then
								CommunicationHelper.EnableBackwardTranslation()
							End If
							SendCommand(Commands.PRINT & " " & MySrcDstFileName, 0, False, True)
                            DirRet = 1
                            MBDirView_Closed(Me, New EventArgs())
                            Return
                        End If
                        ' Send mode: the existing file is deleted only after a Yes, and the loop
                        ' stops so the name is recorded below; No leaves the dialog open.
                        If (MsgBox(My.Resources.Strings.ReplaceExistingFileConfirmation & MySrcDstFileName & "?", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle), My.Resources.Strings.SendFileToDevice) = MsgBoxResult.Yes) Then
                            SendCommand(Commands.DELETE_FILE & " " & MySrcDstFileName, 0, False, True)
                            Exit For
                        Else
                            FilenameField.Focus()
                            Return
                        End If
                    End If
                End If
            Next
            ' Rename takes the old name from the selected row, up to its first space, and the new
            ' name from the field.
            If (MBManagement) Then
                buf = DirTxt(DeviceFilesList.SelectedIndex)
                Dim Index As Integer = buf.IndexOf(" ")
                buf = buf.SubStr(0, Index)
                SendCommand(Commands.RENAME_FILE & " " & buf & " " & MySrcDstFileName, 1500, False, True)
                DirRet = 1
                MBDirView_Closed(Me, New EventArgs())
                Return
            End If
            ' Display mode only shows a file that is on the device.
            If Not SendFile Then
                MsgBox(My.Resources.Strings.InvalidEntryAlert, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle), My.Resources.Strings.SelectDeviceFileToDisplay)
                FilenameField.Focus()
                Return
            End If
            ' Records the name for the send; with DirRet set to 2 the dialog closes.
            VZ80 = True
            VZ80File = MySrcDstFileName
        End If

        DirRet = 2
        MBDirView_Closed(Me, New EventArgs())
    End Sub

    Private Sub UndeleteClicked(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles UndeleteButton.Click
        ' After restoring, the directory is fetched again, because the restored file is not in the
        ' local rows.
        SendCommand(Commands.RESTORE_LAST_DELETED_FILE, 0, False, True)
        DirCmd()
        DeviceFilesList.Items.Clear()
        If DirLen > 0 Then
            For i As Integer = 0 To DirLen - 1
                DeviceFilesList.Items.Add(DirTxt(i))
            Next
            ' The list has just been cleared and refilled with nothing selected, so SelectedIndex
            ' is -1 and this selects the first row.
            DirInd = CShort(DeviceFilesList.SelectedIndex + 1)
            DeleteAllButton.Enabled = Not (DirLen = 1)
            DeleteButton.Enabled = True
            ConfirmButton.Enabled = True
            If (MBManagement) Then FilenameField.ReadOnly = False
        Else
            DirInd = -1
            DeleteButton.Enabled = False
            DeleteAllButton.Enabled = False
            ConfirmButton.Enabled = False
            If (MBManagement) Then FilenameField.ReadOnly = True
        End If
        ' Only one restore is offered per delete; DeleteClicked enables it again.
        UndeleteButton.Enabled = False
        FreeCmd()
        ' The field ends read-only so the memory figure can't be edited.
        DeviceMemoryField.ReadOnly = False
        DeviceMemoryField.Text = DirFree
        DeviceMemoryField.ReadOnly = True
        DeviceFilesList.SelectedIndex = DirInd
        ' Called directly so the filename field is refreshed even when setting SelectedIndex did
        ' not change it.
        SelectedFilenameFromList(DeviceFilesList, New EventArgs())
    End Sub

    ''' <summary>
    ''' The name sent is that of the selected row, which is the one removed from the list.
    ''' </summary>
    Private Sub DeleteClicked(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DeleteButton.Click
        Dim i As Integer
        ' Uses DirInd, kept equal to the list selection by SelectedFilenameFromList, and sends the
        ' name part of that row.
        SendCommand(Commands.DELETE_FILE & " " & DirTxt(DirInd).SubStr(0, DirTxt(DirInd).IndexOf(" ")), 1000, False, True)
        i = DirInd
        ' Shifts later rows down one place and blanks the last, keeping DirTxt in step with the
        ' list box.
        While i < (DirLen - 1)
            DirTxt(i) = DirTxt(i + 1)
            i += 1
        End While
        DirTxt(i) = ""
        DirLen = CShort(DirLen - 1)
        DeviceFilesList.Items.RemoveAt(DeviceFilesList.SelectedIndex)
        If (DirLen <= 0) Then
            DirInd = -1
            DeleteButton.Enabled = False
            DeleteAllButton.Enabled = False
            ConfirmButton.Enabled = False
            If (MBManagement) Then FilenameField.ReadOnly = True
        Else
            ' Moves the selection to the previous row. Example: 3 files, deleting index 2 leaves
            ' DirLen 2 and DirInd 1; deleting index 0 keeps DirInd at 0.
            If (DirInd > 0) Then DirInd = CShort(DirInd - 1)
            If (DirLen = 1) Then
                DirInd = 0
                DeleteAllButton.Enabled = False
            End If
        End If
        UndeleteButton.Enabled = True
        FreeCmd()
        DeviceMemoryField.ReadOnly = False
        DeviceMemoryField.Text = DirFree
        DeviceMemoryField.ReadOnly = True
        DeviceFilesList.SelectedIndex = DirInd
        SelectedFilenameFromList(DeviceFilesList, New EventArgs())
    End Sub

    Private Sub DeleteAllClicked(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DeleteAllButton.Click
        ' The confirmation defaults to No. After a Yes the dialog closes without refreshing its
        ' list.
        If (MsgBox(My.Resources.Strings.ConfirmDeleteAll, CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, MsgBoxStyle), My.Resources.Strings.DeleteFiles) = MsgBoxResult.Yes) Then
            SendCommand(Commands.DELETE_ALL_FILES, 0, False, True)
            MBDirView_Closed(Me, New EventArgs())
        End If
    End Sub

    Private Sub HandleKeyboard(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles UndeleteButton.KeyPress, ExitButton.KeyPress, DeleteAllButton.KeyPress, DeleteButton.KeyPress, ConfirmButton.KeyPress, DeviceFilesList.KeyPress, DeviceMemoryField.KeyPress, FilenameField.KeyPress
        ' Escape (27) closes the form. A zero character is marked handled so the control does not
        ' process it.
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 27 Then Close()
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    Private Sub MBDirView_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Dim i As Integer
        DeleteButton.Text = My.Resources.Strings.Delete
        DeleteAllButton.Text = My.Resources.Strings.DeleteAll
        ExitButton.Text = My.Resources.Strings.ExitApp
        UndeleteButton.Text = My.Resources.Strings.Undelete
        DeviceFileListWindow.Text = My.Resources.Strings.DeviceDirectoryListLabel
        FilesLabel.Text = My.Resources.Strings.FilesLabel
        SizeLabel.Text = My.Resources.Strings.SizeLabel
        FreeMemoryLabel.Text = My.Resources.Strings.FreeMemoryLabel
        SelectedFileLabel.Text = My.Resources.Strings.SelectedFileLabel
        DeleteSelectedLabel.Text = My.Resources.Strings.DeleteSelectedFileLabel
        DeleteAllLabel.Text = My.Resources.Strings.DeleteAllFilesLabel
        UndeleteLabel.Text = My.Resources.Strings.UndeleteFileLabel

        EncodingBox.Text = My.Resources.Strings.Encoding
        TranslationBox.Text = My.Resources.Strings.BackwardTranslation
        SwitchTranslationCheckbox.Text = My.Resources.Strings.SwitchBackwardTranslation

        ' Cleared on each opening, so it only reads 1 or 2 when Confirm completes a path.
        DirRet = 0

        ' On the old version, embossing and forward are switched off here if still on; on the new
        ' version the receive path in Confirm switches embossing off instead.
        If Not MBNewVersion Then
            If Not embOff Then SendCommand(Commands.EMBOSSING_OFF, 0, False, True)
            If FwdOn Then SendCommand(Commands.FORWARD_OFF & vbCr & vbCr, 200, True, True)
        End If
        If Echo Then SendCommand(CStr(MBPort) & " " & Commands.MODE_ON, 0, False, True)
        i = 0
        ' Retries the directory request, at most ten times, and stops as soon as TmpStr holds
        ' text.
        While i <= 9
            If TmpStr.Length > 0 Then Exit While
            DirCmd()
            i += 1
        End While
        FreeCmd()

        ' Opens over the terminal window.
        Left = FrmTerminal.DefInstance.Left
        Top = FrmTerminal.DefInstance.Top
        newname = True
        FilenameField.ReadOnly = False
        DeviceFilesList.Items.Clear()
        Dim j1 As Integer
        If DirLen > 0 Then
            Dim cur As Integer = 0
            For j1 = 0 To DirLen - 1
                DeviceFilesList.Items.Add(DirTxt(j1))
                If SendFile Then
                    Dim len = SendFileName.Length
                    ' A row matches only if it starts with SendFileName and the next character is
                    ' a space, so "AB" does not match "ABC 100". When several rows match, the last
                    ' one becomes the selection.
                    If SendFileName = DirTxt(j1).SubStr(0, len) AndAlso DirTxt(j1)(len) = " " Then
                        cur = j1
                        newname = False
                    End If
                End If
            Next
            DirInd = CShort(cur)
            ' Delete All is offered only when more than one file is listed.
            DeleteAllButton.Enabled = DirLen > 1
            DeleteButton.Enabled = True
        Else
            DirInd = -1
            DeleteButton.Enabled = False
            DeleteAllButton.Enabled = False
            ConfirmButton.Enabled = False
            ' With an empty directory, send mode still shows the proposed name, while management
            ' mode locks the field because there is nothing to rename.
            If SendFile Then
                FilenameField.Text = SendFileName
            Else
                If MBManagement Then
                    FilenameField.Text = ""
                    FilenameField.ReadOnly = True
                End If
            End If
        End If

        UndeleteButton.Enabled = False
        first = True
        DeviceFilesList.SelectedIndex = DirInd
        DeviceMemoryField.Text = DirFree
        DeviceMemoryField.ReadOnly = True
        ' Mode precedence is receive, then send, then management, then display; only receive and
        ' display show the translation options.
        If ReceiveFile Then
            Me.Text = My.Resources.Strings.SelectDeviceFileToReceive
            ConfirmButton.Text = My.Resources.Strings.OK
            TranslationBox.Enabled = True
            TranslationBox.Visible = True
        Else
            If SendFile Then
                Me.Text = My.Resources.Strings.EnterFileNameForDevice
                ConfirmButton.Text = My.Resources.Strings.OK
                ConfirmButton.Enabled = True
                ' The timer moves focus to the filename field after the form is shown; see
                ' FocusTimer_Tick.
                FocusTimer.Enabled = True
                TranslationBox.Enabled = False
                TranslationBox.Visible = False
            Else
                If MBManagement Then
                    Me.Text = My.Resources.Strings.DeviceMemoryManagement
                    ConfirmButton.Text = My.Resources.Strings.Rename
                    FocusTimer.Enabled = True
                    TranslationBox.Enabled = False
                    TranslationBox.Visible = False
                Else
                    Me.Text = My.Resources.Strings.SelectDeviceFileToDisplay
                    ConfirmButton.Text = My.Resources.Strings.Display
                    TranslationBox.Enabled = True
                    TranslationBox.Visible = True
                End If
            End If
        End If

        ' get list of available encodings and populate selection combobox
		EncodingsSelection.DataSource = Nothing
		' The binding is cleared before the display member is set and the list is rebound.
		EncodingsSelection.DisplayMember = "Name"
		EncodingsSelection.DataSource = MBComm.CodePages.ToArray()
        ' Selects the entry whose Value equals the current encoding; if none matches, the
        ' binding's default selection stays, and if several match, the last one wins.
        For Each item As Object In EncodingsSelection.Items
            Dim itemFormat As MBComm.CodePageFormat = CType(item, MBComm.CodePageFormat)
            If (itemFormat.Value = FileHandler.CurrentEncoding) Then
                EncodingsSelection.SelectedItem = itemFormat
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clearing the two flags keeps one mode from carrying into the next opening. Buttons call this
    ''' handler directly so that it both resets the flags and closes the form.
    ''' </summary>
    Private Sub MBDirView_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Closed
        ReceiveFile = False
        SendFile = False
        Close()
    End Sub

    Private Sub SelectedFilenameFromList(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DeviceFilesList.SelectedIndexChanged
        Dim Index As Object
        ' In receive mode the field is unlocked here and locked again at the end, so the user
        ' can't edit the name of the file to receive.
        If ReceiveFile Then FilenameField.ReadOnly = False
        If DeviceFilesList.SelectedIndex > -1 Then
            DirInd = CShort(DeviceFilesList.SelectedIndex)
            ' The field shows only the name part of the row, up to its first space, or the whole
            ' row if it has no space.
            Index = DeviceFilesList.Text.IndexOf(" ")
            If (Index <> -1) Then
                FilenameField.Text = DeviceFilesList.Text.SubStr(0, CInt(Index))
            Else
                FilenameField.Text = DeviceFilesList.Text
            End If
        Else
            FilenameField.Text = ""
            If (MBManagement) Then FilenameField.ReadOnly = True
        End If
        If ReceiveFile Then FilenameField.ReadOnly = True
        ' On the first call in send mode the proposed SendFileName replaces the row's name. Later
        ' calls give focus back to the list.
        If (first) Then
            If (SendFile) Then FilenameField.Text = SendFileName
            first = Not first
        Else
            DeviceFilesList.Focus()
        End If
    End Sub

    Private Sub FilenameFieldChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles FilenameField.TextChanged
        ' Confirm is usable only while a name is typed; the checks in ValidName run on confirm.
        ConfirmButton.Enabled = (FilenameField.Text.Length() > 0)
    End Sub

    Private Sub FilenameFieldEnder(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles FilenameField.Enter
        ' Puts the caret at the end of the text rather than selecting all of it.
        FilenameField.SelectionStart = FilenameField.Text.Length()
    End Sub

    Private Sub FocusTimer_Tick(eventSender As Object, eventArgs As EventArgs) Handles FocusTimer.Tick
        ' One-shot: the timer turns itself off before moving focus.
        FocusTimer.Enabled = False
        FilenameField.Focus()
    End Sub
End Class
