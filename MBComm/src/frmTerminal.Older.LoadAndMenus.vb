' Sets up and runs the terminal form: start-up, interface language and menu text, typing Alt codes
' on the numeric keypad, shutdown, layout, and the menu and image handlers that switch the
' embosser, chat mode and file display. Device commands are strings wrapped in StartCmd and
' EndCmd, set to "{{" and "}}" in Load, so every command path depends on Load having run first.
' State is shared through form-level flags such as MBOpen, embOff, mimicOn, Echo, StartSending and
' ScreenSaved. Each handler reads these flags to choose which commands to send, then updates them
' together with the enabled state of the matching menus and toolbar buttons.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Partial Friend Class frmTerminal
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Start-up order matters here. The serial port object and the encoding must exist before
    ''' init_mbterminal(True) runs. InterfaceLanguage must be final before ReloadResources fills in
    ''' the menu text. Toolbar buttons start disabled, and this method never enables them again.
    ''' </summary>
    Private Sub frmTerminal_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Integer
        Dim fullRect As RECT
        Dim tbb As ToolBarButton
        Dim Index As Short
        Dim m As MenuItem
        ' The registered message ID is kept in mbEmulatorMessage so that other code can match it
        ' against incoming window messages.
        mbEmulatorMessage = RegisterWindowMessage("Caltelio Brailler Emulator")
        ShowDataHandler = AddressOf ShowData
        AxMSCom = New MBSerialPort
        ' RTS and DTR are both raised on the port object before any code opens it.
        AxMSCom.RtsEnable = True
        AxMSCom.DtrEnable = True
        For Each tbb In tbrToolbar.Buttons
            tbb.Enabled = False
        Next tbb

        InterfaceLanguage = GetThreadLocale()
        ' Only the bits selected by LANGID_MASK are kept, so the value can be compared with the
        ' numeric language folder names below.
        InterfaceLanguage = InterfaceLanguage And LANGID_MASK
        'if options is not set get the local language
        CurrentEncoding = System.Text.Encoding.GetEncoding(InputLanguage.CurrentInputLanguage.Culture.TextInfo.ANSICodePage)
        AxMSCom.Encoding = CurrentEncoding

        Dim interfaceLanguageOption As Integer = MBUtils.Options.InterfaceLanguage
        ' A stored option of 0 means no language was chosen, so the detected thread language is
        ' kept.
        If interfaceLanguageOption <> 0 Then
            InterfaceLanguage = interfaceLanguageOption
        End If
        Dim dirName As String = VB6.GetPath() & "\Languages"
        ' The Languages folder under the application path must exist. Each of its subdirectories
        ' becomes one item in the Language menu.
        Dim languagesDir() As String = System.IO.Directory.GetDirectories(dirName)
        Dim supportedInterfaceLanguage As Boolean = False
        For Each name As String In languagesDir
            Dim lIndex As Integer = name.LastIndexOf("\")
            Dim menuLanguageName As String = name.Substring(lIndex + 1)
            Dim menuItem As System.Windows.Forms.MenuItem
            menuItem = New System.Windows.Forms.MenuItem(menuLanguageName, New System.EventHandler(AddressOf LanguageClick))
            menuItem.Text = menuLanguageName
            ' Each folder name must be a numeric language ID, because the name is converted to an
            ' Integer for the Tag. For example, a folder named 1033 gets Tag 1033, which equals
            ' &H409.
            menuItem.Tag = CType(menuLanguageName, Integer)
            Dim languageId As Integer = CInt(menuItem.Tag)
            ' Only the folder whose ID matches the chosen language is checked. If none matches, no
            ' item is checked, and the fallback below applies.
            If languageId = InterfaceLanguage Then
                menuItem.Checked = True
                supportedInterfaceLanguage = True
            End If
            Me.MenuLanguage.MenuItems.Add(menuItem)
        Next
        If supportedInterfaceLanguage = False Then
            ' The fallback changes only InterfaceLanguage. It does not check a menu item.
            InterfaceLanguage = &H409
        End If 'if we don't support this language use en-US

        txtTerm.SelectionLength = Len(txtTerm.Text)
        txtTerm.AutoSize = True 'font change will update this
        txtTerm.MaxLength = 0

        txtTerm.ScrollBars = RichTextBoxScrollBars.Both
        MemFlash = False
        StartCmd = "{{"
        EndCmd = "}}"
        ' The working drive and directory are set to the application path, so relative file names
        ' used later resolve there.
        ChDir(VB6.GetPath())
        ChDrive(VB6.GetPath())

        ' Centres the form on the primary screen by setting only X and Y. For example, a
        ' 1920-pixel-wide screen and an 800-pixel-wide form give X = (1920 - 800) / 2 = 560.
        DefInstance.SetBounds(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2), VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
        ' The terminal box fills the client area between the toolbar and the status bar. Its
        ' height is the client height minus both bar heights, converted through twips.
        txtTerm.SetBounds(0, tbrToolbar.Height, DefInstance.ClientRectangle.Width, CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(DefInstance.ClientRectangle.Height)) - VB6.PixelsToTwipsY(sbrStatus.Height) - VB6.PixelsToTwipsY(tbrToolbar.Height))))

        i = SendMessage(txtTerm.Handle.ToInt32, EM_GETRECT, 0, fullRect)
        imgNotConnected(CShort(0)).BringToFront()
        imgNotConnected(CShort(1)).BringToFront()

        ' The embosser and mimic start off, and the buffer starts empty, before the port set-up
        ' runs.
        embOff = True
        mimicOn = False
        BufferSize = 0
        'set up the comm port(s)
        Call init_mbterminal(True)


        For Each f As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
            ' Finding the AMILA_SP family means the braille font is already available. Any family
            ' whose name contains "braille", in any letter case, also gets its own entry in the
            ' Fonts menu.
            If f.Name = "AMILA_SP" Then
                BrlFontInstalled = True
            End If
            If f.Name.ToLower().Contains("braille") Then
                MenuItemFonts.MenuItems.Add(f.Name, New System.EventHandler(AddressOf MenuItemFontName_Click))
            End If
        Next
        If BrlFontInstalled = False Then
            ' When the font is missing, it is loaded from the application folder. AddFontResource
            ' returns the number of fonts it added, so a result above zero counts as installed.
            BrlFontInstalled = AddFontResource(VB6.GetPath() & "\AMILANO_SP.TTF") > 0
        End If
        ' Menu text is loaded only here, after the final InterfaceLanguage is known.
        ReloadResources()
        Dim oTypeDesc As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(txtTerm.Font.GetType())
        Dim option_value As String = MBUtils.Options.TerminalFont
        If Not option_value Is Nothing Then
            Dim f As System.Drawing.Font = Nothing
            ' The saved font text is parsed in the invariant format. The font is replaced only if
            ' conversion produced a Font object, so a missing option keeps the designer font.
            Try
                f = oTypeDesc.ConvertFromInvariantString(option_value)
            Finally
                If Not f Is Nothing Then
                    txtTerm.Font = f
                End If
            End Try
        End If
        init_mb()
        Echo = False
        ' Echo starts off, and the Korean key timer is started once set-up is complete.
        KoreanKeyTimer.Enabled = True
        isBluetoothSupported = False
    End Sub
    ''' <summary>
    ''' Moves the check mark from the previously active language to the clicked one, reloads all
    ''' text, and only then saves the choice to the options. The loop stops at the first item whose
    ''' Tag matches the old language.
    ''' </summary>
    Private Sub LanguageClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim selectedItem As MenuItem = CType(eventSender, MenuItem)
        For Each menuItem As MenuItem In Me.MenuLanguage.MenuItems
            If (CInt(menuItem.Tag) = InterfaceLanguage) Then
                menuItem.Checked = False
                Exit For
            End If

        Next
        InterfaceLanguage = CInt(selectedItem.Tag)
        selectedItem.Checked = True
        ReloadResources()
        MBUtils.Options.InterfaceLanguage = InterfaceLanguage
    End Sub

    ''' <summary>
    ''' Reapplies every caption and tooltip for the current InterfaceLanguage. Load and
    ''' LanguageClick both call it, so text that depends on state is rebuilt from the current flags
    ''' rather than kept from before.
    ''' </summary>
    Private Sub ReloadResources()
        mnuFile.Text = Module1.LoadString(HS_File)
        mnuReceiveFile.Text = Module1.LoadString(HS_ReceiveFile)
        mnuDisplayFile.Text = Module1.LoadString(HS_DisplayFile)
        mnuSendText.Text = Module1.LoadString(HS_SendText)
        mnuEmbossFile.Text = Module1.LoadString(HS_EmbossFile)
        mnuChatMode.Text = Module1.LoadString(HS_ChatMode)
        mnuUpgradeMB.Text = Module1.LoadString(HS_UpgradeMB)
        mnuSaveScreen.Text = Module1.LoadString(HS_Save_Screen)
        mnuClearScreen.Text = Module1.LoadString(HS_Clear_Screen)
        mnuFileExit.Text = Module1.LoadString(HS_FileExit)
        mnuCalteLio.Text = Module1.LoadString(HS_CalteLio)
        mnuMBConnect.Text = Module1.LoadString(HS_MBConnect)
        mnuMBDisconnect.Text = Module1.LoadString(HS_MBDisconnect)
        mnuMimicConnect.Text = Module1.LoadString(HS_MimicConnect)
        mnuMimicDisconnect.Text = Module1.LoadString(HS_MimicDisconnect)
        mnuMBMemory.Text = Module1.LoadString(HS_MBMemory)
        mnuHelp.Text = Module1.LoadString(HS_Help)
        mnuHelpAbout.Text = Module1.LoadString(HS_HelpAbout)
        mnuHelpTopics.Text = Module1.LoadString(HS_HelpTopics)
        tbrToolbar.Buttons.Item("TransmitTextFile").ToolTipText = Module1.LoadString(HS_SendTextTip)
        tbrToolbar.Buttons.Item("OpenLogFile").ToolTipText = Module1.LoadString(HS_ReceiveFileTip)
        buttonDisplayFile.ToolTipText = Module1.LoadString(HS_DisplayFileTip)
        tbrToolbar.Buttons.Item("EmbossFile").ToolTipText = Module1.LoadString(HS_EmbossFileTip)
        tbrToolbar.Buttons.Item("SaveFile").ToolTipText = Module1.LoadString(HS_SaveScreenTip)
        tbrToolbar.Buttons.Item("Directory").ToolTipText = Module1.LoadString(HS_MBMemoryTip)
        ToolTip1.SetToolTip(imgNotConnected(CShort(0)), LoadString(HS_Mimic))
        ToolTip1.SetToolTip(imgConnected(CShort(0)), LoadString(HS_Mimic))
        ConnectTime.ToolTipText = LoadString(HS_ConnectTimer)
        ' The upgrade button is hidden every time the text is reloaded, whatever its earlier
        ' state.
        tbrToolbar.Buttons.Item("UpgradeMBSoftware").Visible = False
        ToolTip1.SetToolTip(imgNotConnected(CShort(1)), LoadString(HS_Embosser))
        Text1.Text = Module1.LoadString(HS_OK)
        ' The first status text reflects whether the device connection is open at the moment of
        ' the reload.
        If MBOpen = True Then
            Text0.Text = Module1.LoadString(HS_Mimic)
        Else
            Text0.Text = Module1.LoadString(HS_MBNotOpen)
        End If
        sbrStatus.Panels.Item(0).ToolTipText = Module1.LoadString(HS_Status)
        ' The main status panel shows different text while chat mode is checked, so a language
        ' change during chat keeps the chat message.
        If mnuChatMode.Checked Then
            sbrStatus.Panels.Item(0).Text = Module1.LoadString(HS_UnabletoChat)
        Else
            sbrStatus.Panels.Item(0).Text = Module1.LoadString(HS_CAP_READY)
        End If
        Settings.ToolTipText = Module1.LoadString(HS_ConfigureMB)
        MenuTools.Text = Module1.LoadString(HS_MENU_TOOLS)
        MenuLanguage.Text = Module1.LoadString(HS_MENU_LANGUAGE)
        Me.Text = GetDefaultCaption()
        Dim m As MenuItem
        ' Each language item is retitled by passing its numeric language ID, taken from the Tag,
        ' as the resource ID.
        For Each m In Me.MenuLanguage.MenuItems
            m.Text = Module1.LoadString(CType(m.Tag, UInt32))
        Next
    End Sub


    ''' <summary>
    ''' Builds a character code from numeric-keypad keys released while Alt is held, and sends that
    ''' character once Alt is no longer down.
    ''' </summary>
    Private Sub frmTerminal_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Dim KeyDirection As Short
        Dim NewAltCode As Short
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData keeps its modifier flags in the upper 16 bits. Dividing by &H10000 moves them
        ' down, so Shift is 1, Control is 2 and Alt is 4, which the test below uses.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim LockedState As Short
        Dim NewCode As Short
        If (Shift And 4) <> 0 Then
            ' The low bit of GetKeyState reports whether NumLock is toggled on. That decides
            ' whether keypad keys arrive as NumPad0 to NumPad9 or as navigation keys.
            LockedState = GetKeyState(Keys.NumLock)
            If (LockedState And 1) <> 0 Then 'NumLock pressed

                If (KeyCode >= Keys.NumPad0 And KeyCode <= Keys.NumPad9) Then
                    ' Alt codes build up in decimal, one digit per key. Alt held with 6 then 5
                    ' gives 6, then 65. Past 255 the value wraps modulo 256: 30 then 0 gives 300 -
                    ' 256 = 44.
                    NewCode = ((AltCode * 10) + KeyCode) - Keys.NumPad0
                    If NewCode >= 256 Then
                        NewCode = NewCode Mod 256
                    End If
                    AltCode = NewCode
                End If
            Else 'Num Pad keys with NumLock turned off
                Dim digit As Short
                Dim ValidKeyCode As Boolean = True
                ' With NumLock off, each keypad key arrives as the navigation key printed on it.
                ' Each key is mapped back to its digit, for example End is 1 and PageUp is 9. Any
                ' other key is ignored and leaves AltCode unchanged.
                Select Case KeyCode
                    Case Keys.Insert
                        digit = 0
                    Case Keys.[End]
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
                        ValidKeyCode = False
                End Select
                If ValidKeyCode Then
                    ' Uses the same decimal build-up and modulo 256 wrap as the NumLock-on branch.
                    NewCode = (AltCode * 10) + digit
                    If NewCode >= 256 Then
                        NewCode = NewCode Mod 256
                    End If
                    AltCode = NewCode
                End If
            End If
        Else 'Alt key just released
            ' A code of 0 is never sent, so Alt with only zero digits produces nothing.
            ' AlreadySend is set before sending.
            If AltCode > 0 Then
                AlreadySend = True
                SendChar(Chr(AltCode Mod 256))
                AltCode = 0
            End If
        End If

    End Sub
    ''' <summary>
    ''' The incoming Cancel value is saved and restored at the end. ProClosed stays True while
    ''' shutdown runs, and it is cleared again on every early return.
    ''' </summary>
    Private Sub frmTerminal_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim Cancel As Boolean = eventArgs.Cancel
        ProClosed = True
        ' The save prompt appears only if the screen has content (Clear is enabled), the device is
        ' not in boot mode, and the content is unsaved. Cancel, or a failed save, stops the close.
        If (mnuClearScreen.Enabled = True) And (BootVersion = False) And (ScreenSaved = False) Then

            ret = MsgBox(LoadString(HS_SCREEN_SAV), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, LoadString(HS_SAVE))
            If ret = MsgBoxResult.Cancel Then
                ProClosed = False
                eventArgs.Cancel = True
                Exit Sub
            ElseIf ret = MsgBoxResult.Yes Then
                If SaveScreen() <> SaveScreenResult.OK Then
                    ProClosed = False
                    eventArgs.Cancel = True
                    Exit Sub
                End If
            End If

        End If

        ' Chat mode is turned off through its own handler first, so its device commands go out
        ' while the port is still open.
        If mnuChatMode.Checked = True Then
            mnuChatMode_Click(eventSender, eventArgs)
        End If

        ' A send in progress is cancelled, and its cancel dialog is closed, before the device is
        ' disconnected.
        If DoProcessShow = True Then 'cancel the send, and close
            CancelSend = True
            ProFinished = True
            frmCancelSend.DefInstance.Close()
            DoProcessShow = False
        End If

        If MBOpen = True Then
            do_mbDisconnect(False)
        End If
        ' The port is closed after do_mbDisconnect so that any disconnect traffic can still go
        ' through it. Log and send file handles are closed only when they are nonzero.
        If AxMSCom.IsOpen Then AxMSCom.Close()
        If hLogFile Then
            FileClose(hLogFile)
            hLogFile = 0
        End If

        If hSend Then
            FileClose(hSend)
            hSend = 0
        End If
        init_mbterminal(False)

        ProClosed = False
        eventArgs.Cancel = Cancel
    End Sub
    ''' <summary>
    ''' Relayouts the form. The terminal box is resized only when the client area has a positive
    ''' size, which skips minimized windows. The status frames and labels are always lined up from
    ''' the right edge.
    ''' </summary>
    Private Sub frmTerminal_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim fullRect As RECT
        Dim ret As Integer
        Dim viewRect As System.Drawing.Rectangle
        viewRect = DefInstance.ClientRectangle

        'don't do this when minimized or during frmTerminal_load)
        If (VB6.PixelsToTwipsX(viewRect.Width) > 0) And (VB6.PixelsToTwipsY(DefInstance.ClientRectangle.Height) > 0) Then
            Me.txtTerm.SetBounds(0, tbrToolbar.Height, DefInstance.ClientRectangle.Width, CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(DefInstance.ClientRectangle.Height)) - VB6.PixelsToTwipsY(sbrStatus.Height) - VB6.PixelsToTwipsY(tbrToolbar.Height))))
            ret = SendMessage(txtTerm.Handle.ToInt32, EM_GETRECT, 0, fullRect)
        End If

        ' Right-aligned layout, worked example: client width 600 and frame width 50 put Frame1(0)
        ' at 600 - 60 = 540. A Text0 width of 100 puts Text0 at 440. Frame1(1) then goes to 440 -
        ' 60 = 380, and Text1 sits just to its left.
        Frame1(CShort(0)).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - (VB6.PixelsToTwipsX(Frame1(CShort(0)).Width) * 1.2))
        Text0.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Frame1(CShort(0)).Left) - (VB6.PixelsToTwipsX(Text0.Width)))

        Frame1(CShort(1)).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Text0.Left) - VB6.PixelsToTwipsX(Frame1(CShort(1)).Width) * 1.2)
        Text1.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Frame1(CShort(1)).Left) - VB6.PixelsToTwipsX(Text1.Width))
    End Sub
    ''' <summary>
    ''' Index 0 is the device connection image and index 1 the embosser image. Clicks are ignored
    ''' while StartSending is set.
    ''' </summary>
    Private Sub imgConnected_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgConnected.Click
        Dim Index As Short = imgConnected.GetIndex(eventSender)
        If StartSending = True Then
            Exit Sub
        End If
        If Index = 0 Then
            mnuMBDisconnect_Click(mnuMBDisconnect, New System.EventArgs())
        Else
            ' With the device open, the embosser image toggles the embosser. Otherwise it
            ' disconnects the mimic.
            If MBOpen Then
                embOpen()
            Else
                mnuMimicDisconnect_Click(mnuMimicDisconnect, New System.EventArgs())
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mirrors imgConnected_Click, but runs the connect actions. Index 0 connects the device, and
    ''' index 1 toggles the embosser or connects the mimic.
    ''' </summary>
    Private Sub imgNotConnected_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgNotConnected.Click
        Dim Index As Short = imgNotConnected.GetIndex(eventSender)
        If StartSending = True Then
            Exit Sub
        End If
        If Index = 0 Then
            mnuMBConnect_Click(mnuMBConnect, New System.EventArgs())
        Else
            If MBOpen Then
                embOpen()
            Else
                mnuMimicConnect_Click(mnuMimicConnect, New System.EventArgs())
            End If

        End If
    End Sub
    ''' <summary>
    ''' Toggles the embosser according to embOff. Nothing happens when DirRet is 2 or the device is
    ''' in boot mode.
    ''' </summary>
    Private Sub embOpen()
        If DirRet = 2 Then
            Exit Sub
        End If
        If BootVersion Then
            Exit Sub
        End If

        ' Switching on needs an open device. If MBOpen is False, no command is sent and the flags
        ' and images stay as they were.
        If (embOff = True) Then
            Dim cmd As String
            Dim needChar As Boolean
            Dim bytesReceived As Short
            If MBOpen = True Then
                ' With the delimiters from Load, the command sent is "{{em on}}".
                cmd = StartCmd & "em on" & EndCmd

                needChar = False
                SendCommand2(cmd, bytesReceived, needChar)
                ' The label is enabled just long enough to set its text, then disabled again.
                Text1.Enabled = True
                Text1.Text = Module1.LoadString(HS_Embosser_on)
                Text1.Enabled = False
                mnuMimicConnect.Enabled = False
                mnuMimicDisconnect.Enabled = True
                imgConnected(CShort(1)).BringToFront()
                embOff = False
                If (MBNewVersion = True) And (BootVersion = True) Then
                    mnuUpgradeMB.Enabled = False
                    tbrToolbar.Buttons.Item("UpgradeMBSoftware").Enabled = False
                End If
            End If
        Else
            ' Switching off sends "{{em off}}" only when the device is open. The label, menus,
            ' image and embOff are reset either way.
            If (MBOpen = True) Then
                Dim cmd As String = StartCmd & "em off" & EndCmd
                Dim btr As Short
                Dim needChar As Boolean = False
                SendCommand2(cmd, btr, needChar)
            End If
            Text1.Enabled = True
            Text1.Text = Module1.LoadString(HS_Embosser_off)
            Text1.Enabled = False
            mnuMimicConnect.Enabled = True
            mnuMimicDisconnect.Enabled = False
            imgNotConnected(CShort(1)).BringToFront()
            embOff = True
            If (MBNewVersion = True And MBOpen = True And BootVersion = True) Then
                mnuUpgradeMB.Enabled = True
                tbrToolbar.Buttons.Item("UpgradeMBSoftware").Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A checked menu means chat is on and this click ends it. An unchecked menu starts it. While
    ''' the mimic is on, no device commands are sent, and only the flags and screen state change.
    ''' </summary>
    Public Sub mnuChatMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuChatMode.Click
        'Put the embosser off line or on line
        Dim sCmd As String

        Dim Bytes As Short
        Dim NeedChar As Boolean

        If mnuChatMode.Checked = True Then
            If mimicOn = False Then
                ' Newer firmware counts as VerStr starting with M or V, or a nonzero main firmware
                ' version, and it also needs Option2 above 0. That firmware gets the BOARD or chat
                ' command. Older firmware gets only "{{<MBPort> off}}".
                If ((Mid(VerStr, 1, 1) = "M" Or Mid(VerStr, 1, 1) = "V") Or mbFirmwareVersionMain > 0) And Option2 > 0 Then
                    ' When leaving chat over USB, "{{usb off}}" is sent before the BOARD or chat
                    ' command. Entering chat uses the reverse order.
                    If MBPort = "usb" Then
                        sCmd = StartCmd & MBPort & " off" & EndCmd
                        Bytes = 0
                        NeedChar = False
                        SendCommand3(sCmd, Bytes, NeedChar)
                    End If
                    If isBluetoothSupported Then
                        sCmd = StartCmd & "BOARD" & EndCmd
                        Bytes = 0
                        NeedChar = False
                        SendCommand3(sCmd, Bytes, NeedChar)
                    Else
                        'reset echo rate
                        sCmd = StartCmd & "chat" & EndCmd
                        Bytes = 0
                        NeedChar = False
                        SendCommand3(sCmd, Bytes, NeedChar)
                    End If
                    realChat = False
                Else
                    sCmd = StartCmd & MBPort & " off" & EndCmd
                    Bytes = 0
                    NeedChar = False
                    SendCommand3(sCmd, Bytes, NeedChar)

                End If
            End If

            ' After leaving chat, the terminal becomes read-only, Echo is turned on, and TestVer
            ' is reset.
            mnuChatMode.Checked = False
            txtTerm.ReadOnly = True
            sbrStatus.Panels.Item(0).Text = Module1.LoadString(HS_CAP_READY)
            TestVer = 0
            Echo = True
        Else
            If mimicOn = False Then
                If ((Mid(VerStr, 1, 1) = "M" Or Mid(VerStr, 1, 1) = "V") Or mbFirmwareVersionMain > 0) And Option2 > 0 Then
                    If isBluetoothSupported Then
                        sCmd = StartCmd & "BOARD" & EndCmd
                        Bytes = 0
                        NeedChar = False
                        SendCommand3(sCmd, Bytes, NeedChar)
                    Else
                        'reset echo rate
                        sCmd = StartCmd & "chat" & EndCmd
                        Bytes = 0
                        NeedChar = False
                        SendCommand3(sCmd, Bytes, NeedChar)
                    End If
                    realChat = True
                    ' When entering chat over USB, "{{usb on}}" goes out after the chat set-up
                    ' command.
                    If MBPort = "usb" Then
                        sCmd = StartCmd & MBPort & " on" & EndCmd
                        Bytes = 0
                        NeedChar = False
                        SendCommand3(sCmd, Bytes, NeedChar)
                    End If

                Else
                    sCmd = StartCmd & MBPort & " on" & EndCmd
                    Bytes = 0
                    NeedChar = False
                    SendCommand3(sCmd, Bytes, NeedChar)

                End If
            End If
            ' TestVer becomes 1 only when entering chat under a Korean setup. Leaving chat always
            ' resets it to 0.
            If isKorean() Then
                TestVer = 1
            End If

            mnuChatMode.Checked = True
            txtTerm.ReadOnly = False
            sbrStatus.Panels.Item(0).Text = Module1.LoadString(HS_UnabletoChat)
            Echo = False
        End If

    End Sub
    ''' <summary>
    ''' Unsaved text triggers a prompt. Yes runs the save handler and clears only if that set
    ''' ScreenSaved, and Cancel clears nothing. After clearing, the screen counts as saved, so Save
    ''' and Clear are disabled until new text arrives.
    ''' </summary>
    Public Sub mnuClearScreen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuClearScreen.Click
        Dim EnterChar As String

        If ScreenSaved = False Then
            ret = MsgBox(LoadString(HS_SAVE_BEFORE_CLEAR), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, LoadString(HS_CLEAR_SCR))
            If ret = MsgBoxResult.Yes Then
                mnuSaveScreen_Click(mnuSaveScreen, New System.EventArgs())
                If ScreenSaved = False Then Exit Sub
            ElseIf ret = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        txtTerm.Text = ""
        txtTerm.SelectionStart = 0
        ScreenSaved = True
        mnuClearScreen.Enabled = False
        mnuSaveScreen.Enabled = False
        tbrToolbar.Buttons.Item("SaveFile").Enabled = False

    End Sub
    ''' <summary>
    ''' While a transfer dialog is showing, this only asks the transfer to stop. In ReceiveNoEcho
    ''' mode it first sends StartCmd followed by "a". With no transfer showing, it closes the log
    ''' file and reenables the receive and display controls.
    ''' </summary>
    Private Sub mnuCloseLog_Click()
        Dim CRbytes As String
        If (DoProcessShow = True) Then 'cancel the send, and close
            If ReceiveNoEcho Then

                CRbytes = StartCmd & "a"

                Dim bytes As Short = 0
                Dim needChar As Boolean = False
                SendCommand3(CRbytes, bytes, needChar)



            End If

            CancelSend = True
        Else
            FileClose(hLogFile)
            hLogFile = 0
            mnuReceiveFile.Enabled = True
            tbrToolbar.Buttons.Item("OpenLogFile").Enabled = True

            txtTerm.ReadOnly = True
            mnuDisplayFile.Enabled = True
            tbrToolbar.Buttons.Item("buttonDisplayFile").Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Locks most of the UI during display, remembering whether Save and Clear were enabled so they
    ''' can be restored. StartSending blocks the connection image clicks meanwhile.
    ''' </summary>
    Public Sub mnuDisplayFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDisplayFile.Click
        tbrToolbar.Buttons.Item("buttonDisplayFile").Enabled = False
        tbrToolbar.Buttons.Item("OpenLogFile").Enabled = False
        tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = False
        mnuDisplayFile.Enabled = False
        mnuReceiveFile.Enabled = False
        mnuSendText.Enabled = False
        mnuFileExit.Enabled = False
        mnuChatMode.Enabled = False
        mnuHelpAbout.Enabled = False
        Dim ScreenEnabled As Boolean 'screen is already enabled and may be enabled again
        If mnuClearScreen.Enabled = True Then
            tbrToolbar.Buttons.Item("SaveFile").Enabled = False
            mnuClearScreen.Enabled = False
            mnuSaveScreen.Enabled = False
            ScreenEnabled = True
        Else
            ScreenEnabled = False
        End If
        StartSending = True
        ' In mimic mode, the user is warned and ReplyEndTimer is armed for 30000 ms, which is 30
        ' seconds. Controls are not reenabled on this path.
        If mimicOn Then
            ret = MsgBox(LoadString(HS_Embosser_Off1), MsgBoxStyle.OkOnly, LoadString(HS_WARNING))

            MimicDisplay = True
            mnuMimicDisconnect.Enabled = False
            ReplyEndTimer.Interval = 30000
            ReplyEndTimer.Enabled = True

        Else
            tbrToolbar.Buttons.Item("EmbossFile").Enabled = False
            tbrToolbar.Buttons.Item("Directory").Enabled = False
            mnuEmbossFile.Enabled = False
            mnuMBMemory.Enabled = False
            mnuMBDisconnect.Enabled = False
            ' A running embosser is switched off for the display. DisplayFile = 1 records that it
            ' must be switched back on afterwards.
            If embOff = False Then

                Dim sCmd As String = StartCmd & "em off" & EndCmd
                Dim Bytes As Short = 0
                Dim NeedChar As Boolean = False
                SendCommand3(sCmd, Bytes, NeedChar)
                embOff = True
                DisplayFile = 1
                mnuMimicDisconnect.Enabled = False
            Else
                DisplayFile = 0
                mnuMimicConnect.Enabled = False

            End If

            mnuMBDirectory_Click()

            ' DirRet 0 is the only result for which this method sends "{{em on}}" again (if the
            ' embosser was on), sends "{{<MBPort> off}}" if Echo is set, and reenables every
            ' control. Any other result starts the timer and leaves the UI locked.
            If DirRet = 0 Then
                If DisplayFile > 0 Then

                    Dim sCmd As String = StartCmd & "em on" & EndCmd
                    Dim Bytes As Short = 0
                    Dim NeedChar As Boolean = False
                    SendCommand3(sCmd, Bytes, NeedChar)
                    embOff = False
                End If
                If Echo = True Then
                    Dim sCmd As String = StartCmd & MBPort & " off" & EndCmd
                    Dim Bytes As Short = 0
                    Dim NeedChar As Boolean = False
                    SendCommand3(sCmd, Bytes, NeedChar)
                End If
                DisplayFile = 0
                If Not embOff Then
                    mnuMimicDisconnect.Enabled = True
                Else
                    mnuMimicConnect.Enabled = True
                End If
                tbrToolbar.Buttons.Item("EmbossFile").Enabled = True
                tbrToolbar.Buttons.Item("Directory").Enabled = True

                tbrToolbar.Buttons.Item("buttonDisplayFile").Enabled = True

                tbrToolbar.Buttons.Item("OpenLogFile").Enabled = True

                tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = True

                mnuDisplayFile.Enabled = True
                mnuReceiveFile.Enabled = True
                mnuSendText.Enabled = True
                mnuFileExit.Enabled = True
                mnuChatMode.Enabled = True
                mnuHelpAbout.Enabled = True
                mnuMBDisconnect.Enabled = True
                If ScreenEnabled = True Then
                    tbrToolbar.Buttons.Item("SaveFile").Enabled = True
                    mnuClearScreen.Enabled = True
                    mnuSaveScreen.Enabled = True

                End If

                mnuEmbossFile.Enabled = True
                mnuMBMemory.Enabled = True
                StartSending = False
            Else
                StartTiming()
            End If
        End If
        txtTerm.Focus()

    End Sub
    ''' <summary>
    ''' Shows an open dialog that starts in the saved emboss folder. It writes filename and saves
    ''' that file's folder back to the options only when the user picks OK. The caller should check
    ''' the returned result before using filename.
    ''' </summary>
    Private Function GetFileToEmboss(ByRef filename As String) As DialogResult
        Dim dlg As OpenFileDialog = New OpenFileDialog
        dlg.Title = LoadString(HS_ENTER_FILE)
        dlg.Filter = "Text File(*.TXT)|*.txt|Braille File(*.BRL)|*.brl|Braille Music File(*.BMF)|*.bmf|Braille Graphic File(*.BRG)|*.brg|Duxbury Braille File(*.BRF)|*.brf"
        dlg.FilterIndex = 1
        dlg.CheckFileExists = True

        Dim initialDir As String
        initialDir = MBUtils.Options.Paths.EmbossPath
        If Not initialDir Is Nothing Then
            dlg.InitialDirectory = initialDir
        End If
        Dim result As DialogResult = dlg.ShowDialog(Me)
        If (result = Windows.Forms.DialogResult.OK) Then
            filename = dlg.FileName
            MBUtils.Options.Paths.EmbossPath = Path.GetDirectoryName(filename)
        End If
        dlg.Dispose()
        Return result

    End Function


End Class
