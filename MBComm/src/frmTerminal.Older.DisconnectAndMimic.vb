' Tears down a serial connection to the MB device, opens and closes the Mimic mode, and builds a
' version and language label for the device. The disconnect paths ask to save an unsaved screen,
' optionally send shutdown commands through SendCommand2, close AxMSCom and return menus, toolbar
' buttons and both status panels to their idle state. Mimic connect asks for a port, confirms with
' frmCheck, probes the port with one character and then swaps the MB menus for terminal and
' file-transfer items. Mimic disconnect reverses those changes and restores Echo from OldEcho, and
' comRout sets the V803 and V805 flags that do_mbDisconnect clears again.
#Region "Option Statements"
Option Strict Off
Option Explicit On
#End Region
#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32

#End Region

Partial Friend Class frmTerminal
    Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
    ''' <summary>
    ''' Shared auto-property for a default form instance, the same pattern the code uses to reach
    ''' frmCheck.DefInstance.
    ''' </summary>
    Public Shared Property DefInstance As frmTerminal
#End Region

#Region "Controls"
#End Region

#Region "Members"

    ' These two variables were defined in Terminal before, but we're handling all this
    ' stuff with forms and buttons instead.  the ports though we'll leave alone for now,
    ' although maybe we could call an "options form" with a dialog box or something.

#End Region

#Region "MB Connect/Disconnect"
    ''' <summary>
    ''' Shared teardown called by mnuMBDisconnect_Click. When port_error is False it first sends
    ''' shutdown commands over the still-open port; in either case it then disables the MB-only
    ''' items, clears the version flags, resets both panels, closes AxMSCom and sets Connected to 0.
    ''' Passing True skips only the commands, so a port whose output buffer could not be cleared is
    ''' not written to.
    ''' </summary>
    Private Sub do_mbDisconnect(ByVal port_error As Boolean)
        If Not port_error Then
            Dim sTemp As String
            Dim iSleep As Short
            Dim bResponse As Boolean
            If MBNewVersion Then
                ' When BootVersion is set, the nw off command is skipped and the flag is cleared,
                ' so it affects only one disconnect; mnuMBDisconnect_Click also reads BootVersion
                ' to skip its save prompt.
                If BootVersion Then
                    BootVersion = False
                Else
                    sTemp = StartCmd & "nw off" & EndCmd
                    iSleep = 0
                    bResponse = False
                    SendCommand2(sTemp, iSleep, bResponse)
                End If
                ' Only this last command passes a sleep of 1000 and asks for a response; every
                ' other shutdown command here passes 0 and False.
                sTemp = StartCmd & "pc " & MBPort & " off" & EndCmd
                iSleep = 1000
                bResponse = True
                SendCommand2(sTemp, iSleep, bResponse)
            Else
                ' Older firmware takes the port name directly in the command, without the pc
                ' prefix, and receives four commands in a fixed order, none of them waiting for a
                ' reply.
                sTemp = StartCmd & MBPort & " off" & EndCmd
                iSleep = 0
                bResponse = False
                SendCommand2(sTemp, iSleep, bResponse)
                sTemp = StartCmd & "em on" & EndCmd
                iSleep = 0
                bResponse = False
                SendCommand2(sTemp, iSleep, bResponse)
                sTemp = StartCmd & "nw off" & EndCmd
                iSleep = 0
                bResponse = False
                SendCommand2(sTemp, iSleep, bResponse)
                sTemp = StartCmd & "pc off" & EndCmd
                iSleep = 0
                bResponse = False
                SendCommand2(sTemp, iSleep, bResponse)
            End If
        End If
        ' The UI reset below runs even after a port error, so the menus return to the
        ' not-connected state on every disconnect.
        mnuMBConnect.Enabled = True
        mnuMBDisconnect.Enabled = False

        mnuMBMemory.Enabled = False
        tbrToolbar.Buttons.Item("Directory").Enabled = False
        mnuSendText.Enabled = False
        mnuEmbossFile.Enabled = False
        tbrToolbar.Buttons.Item("EmbossFile").Enabled = False
        tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = False
        mnuChatMode.Enabled = False
        mnuChatMode.Checked = False
        mnuUpgradeMB.Enabled = False
        tbrToolbar.Buttons.Item("UpgradeMBSoftware").Enabled = False
        mnuReceiveFile.Enabled = False
        mnuDisplayFile.Enabled = False
        tbrToolbar.Buttons.Item("OpenLogFile").Enabled = False
        tbrToolbar.Buttons.Item("buttonDisplayFile").Enabled = False
        ' With MBOpen False, the Mimic menu handlers act directly instead of routing to the
        ' imgConnected and imgNotConnected click handlers.
        MBOpen = False

        If Not embOff Then embOpen()
        ' This reset is needed because comRout only ever sets V803 and V805 to True; without it, a
        ' later connection to older firmware would keep the newer flags.
        VerStr = ""
        V803 = False
        V805 = False
        'put command screen to all zeroes
        Text0.Enabled = True
        Text0.Text = LoadString(133)
        Text0.Enabled = False
        'put display screen to all ones
        Text1.Enabled = True
        Text1.Text = LoadString(135)
        Text1.Enabled = False

        Text1.Visible = True
        Frame1.Item(1).Visible = True
        mnuMimicConnect.Enabled = True
        mnuMimicConnect.Text = LoadString(14)
        mnuMimicDisconnect.Text = LoadString(15)

        ToolTip1.SetToolTip(imgNotConnected.Item(1), LoadString(134))
        ToolTip1.SetToolTip(imgConnected.Item(1), LoadString(134))

        imgNotConnected.Item(0).BringToFront()
        sbrStatus.Visible = False
        ' Close errors are swallowed so that Connected and ConnectionType are still cleared.
        If AxMSCom.IsOpen Then
            Try
                AxMSCom.Close()
            Catch ex As Exception
            End Try
        End If
        Connected = 0
        ConnectionType = MBConnectionType.No
    End Sub

    Public Sub mnuMBDisconnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBDisconnect.Click
        If mnuClearScreen.Enabled And Not BootVersion And Not ScreenSaved Then
            ' OkCancel (1) Or AbortRetryIgnore (2) gives 3, the YesNoCancel style, so the box
            ' shows Yes, No and Cancel. Cancel aborts, Yes saves first, and No falls through and
            ' disconnects without saving.
            Dim answer As Short = MsgBox(LoadString(178), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, LoadString(137))
            If answer = MsgBoxResult.Cancel Then Exit Sub
            If answer = MsgBoxResult.Yes Then
                mnuSaveScreen_Click(mnuSaveScreen, New System.EventArgs())
                ' A save that is cancelled or fails leaves ScreenSaved False, which ends the
                ' disconnect and leaves the port open.
                If ScreenSaved = False Then Exit Sub
            End If
        End If
        ' Marking the screen saved keeps a later prompt from repeating for content the user
        ' already chose to save or discard.
        ScreenSaved = True
        ' The chat mode handler is called with the same arguments while its item is checked;
        ' do_mbDisconnect then unchecks and disables it.
        If mnuChatMode.Checked Then mnuChatMode_Click(eventSender, eventArgs)

        ' A failure to discard pending output is treated as a broken port, so do_mbDisconnect is
        ' told not to send its shutdown commands.
        Dim port_error As Boolean = False
        If AxMSCom.IsOpen Then
            Try
                AxMSCom.DiscardOutBuffer()
            Catch ex As Exception
                port_error = True
            End Try
        End If
        do_mbDisconnect(port_error)
        If AxMSCom.IsOpen Then
            Try
                AxMSCom.Close()
            Catch ex As Exception

            End Try
        End If
        ' Restores the delimiters to character codes 123 and 125 twice each, that is {{ and }}.
        ' This runs after do_mbDisconnect, so the shutdown commands still used the delimiters of
        ' the session being closed.
        StartCmd = Chr(123) & Chr(123)
        EndCmd = Chr(125) & Chr(125)
        Connected = 0
        mnuHelpTopics.Enabled = True
        Text = GetDefaultCaption()
        txtTerm.Text = ""
        Me.MaximizeBox = False
        sbrStatus.Visible = False
        BufferSize = 0
        mnuPortSettings.Visible = False
    End Sub

    ''' <summary>
    ''' MBManagement is True only while mnuMBDirectory_Click runs and is False again as soon as it
    ''' returns.
    ''' </summary>
    Public Sub mnuMBMemory_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMBMemory.Click

        MBManagement = True
        mnuMBDirectory_Click()
        MBManagement = False
        ' With Echo on, a port-off command is then sent through SendCommand3, built the same way
        ' as the old-firmware command in do_mbDisconnect.
        If Echo Then
            Dim temp_str As String = StartCmd & MBPort & " off" & EndCmd
            Dim ret_val As Short = 0
            Dim response As Boolean = False
            SendCommand3(temp_str, ret_val, response)
        End If
        txtTerm.Focus()

    End Sub

#End Region

#Region "Mimic Support"
    ''' <summary>
    ''' CreateSubKey opens the per-user key if it already exists, so repeated saves overwrite the
    ''' same Port value.
    ''' </summary>
    Private Sub SaveMimicPort(ByVal portname As String)
        Dim regkey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\MB-Comm\Mimic")
        regkey.SetValue("Port", portname)
        regkey.Close()
    End Sub

    ''' <summary>
    ''' Returns Nothing when the per-user key does not exist yet.
    ''' </summary>
    Private Function ReadMimicPortFromRegistry() As String
        Dim regkey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\MB-Comm\Mimic")
        If Not (regkey Is Nothing) Then
            Dim port As String = regkey.GetValue("Port").ToString
            regkey.Close()
            Return port
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True only when a port is chosen, frmCheck is confirmed, and the port opens and
    ''' answers the probe. A failed port attempt sets DirRet to 1, while declining either dialog
    ''' leaves DirRet unchanged so the caller can stay silent.
    ''' </summary>
    Private Function mimic_connected() As Boolean
        ' change device and port names to enter in Port dialog
        Dim succeeded As Boolean = False
        Dim portparams As New PortParameters
        ' The remembered Mimic port seeds the dialog, and the choice is written back before any
        ' open, so even a failed attempt updates the remembered port.
        portparams.PortName = MBUtils.Options.Mimic.PortName
        If AskForPort(portparams, False) Then
            MBUtils.Options.Mimic.PortName = portparams.PortName
            AxMSCom.PortName = portparams.PortName
            ' Fixing the rate at 9600 decides which branch of the BaudRate test in
            ' mnuMimicConnect_Click runs.
            AxMSCom.BaudRate = 9600
            portparams = Nothing
            frmCheck.DefInstance.Text = LoadString(139)
            frmCheck.DefInstance.AlertText.Text = LoadString(183)
            frmCheck.DefInstance.Command1.Text = LoadString(34)
            frmCheck.DefInstance.Command2.Text = LoadString(26)
            'show a dialog to ask if the user has turned the Mimic computer on
            If frmCheck.DefInstance.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                succeeded = False
            Else
                Cursor.Current = Cursors.WaitCursor
                ' DoEvents lets the wait cursor and the closed dialog repaint before the open and
                ' probe run on this thread.
                System.Windows.Forms.Application.DoEvents()
                ' If the port is already open, nothing is opened or probed and succeeded stays
                ' False.
                If Not AxMSCom.IsOpen() Then
                    Try
                        AxMSCom.Open()
                        ValidPort = True
                        ' Chr(3) is sent as a probe. A False result marks the port invalid and
                        ' closes it, so a later attempt can open it again.
                        Dim bPortResponds As Boolean = SendChar(Chr(3))
                        If Not (bPortResponds) Then
                            ValidPort = False
                            If AxMSCom.IsOpen Then
                                AxMSCom.Close()
                            End If
                        Else
                            succeeded = True
                        End If
                    Catch e As Exception
                        succeeded = False
                    End Try
                End If
                Cursor.Current = Cursors.Default ' Arrow
                If Not (succeeded) Then
                    ' DirRet is set only after a port attempt, so a Cancel in frmCheck or in the
                    ' port dialog leaves it as it was.
                    DirRet = 1
                End If
            End If
        End If
        Return succeeded
    End Function

    Public Sub mnuMimicConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMimicConnect.Click
        Dim temp_str As String
        ' While MBOpen is set, the request is routed to imgConnected_Click instead of opening a
        ' Mimic session.
        If MBOpen Then
            imgConnected_Click(imgConnected.Item(1), New System.EventArgs())
        Else
            ' Echo is saved and forced off during the probe, and mnuMimicDisconnect_Click restores
            ' it from OldEcho; on the failure paths it stays False.
            OldEcho = Echo
            Echo = False
            If Not mimic_connected Then
                ' DirRet 0 means no port attempt was made, so the handler leaves silently;
                ' otherwise a warning box is shown.
                If DirRet = 0 Then Exit Sub
                ret = MessageBox.Show(Me, LoadString(184), LoadString(139), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                Text = LoadString(140)
                ' The Settings panel shows the port settings string, then a dash and the port
                ' name.
                temp_str = " - " & AxMSCom.PortName
                Settings.Text = AxMSCom.Settings & temp_str
                Settings.ToolTipText = LoadString(102)
                'put inactive text on active screen
                Text1.Enabled = True
                Text1.Text = LoadString(134)
                Text1.Enabled = False
                imgConnected.Item(1).BringToFront()
                mimicOn = True
                Text0.Visible = False
                Frame1.Item(0).Visible = False
                txtTerm.ReadOnly = False
                txtTerm.Text = ""
                txtTerm.SelectionStart = 0
                mnuMimicConnect.Enabled = False
                mnuMimicDisconnect.Enabled = True
                mnuMBConnect.Enabled = False
                ' Hides the MB-only menu and toolbar items for the Mimic session;
                ' mnuMimicDisconnect_Click makes the same items visible again.
                Bar1.Visible = False
                mnuUpgradeMB.Visible = False
                mnuMBConnect.Visible = False
                mnuMBDisconnect.Visible = False
                mnuMBMemory.Visible = False
                mnuChatMode.Enabled = False
                mnuChatMode.Checked = False
                mnuEmbossFile.Visible = False
                sbrStatus.Panels.Item(0).Text = LoadString(251) & ":"
                tbrToolbar.Buttons.Item("sepBar3").Visible = False

                tbrToolbar.Buttons.Item("Directory").Visible = False
                tbrToolbar.Buttons.Item("EmbossFile").Visible = False

                tbrToolbar.Buttons.Item("UpgradeMBSoftware").Visible = False

                ToolTip1.SetToolTip(imgNotConnected.Item(1), LoadString(105))
                ToolTip1.SetToolTip(imgConnected.Item(1), LoadString(105))
                ' At 115200 only checkIgn is set. At any other rate, including the 9600 set by
                ' mimic_connected, echo is turned on and the receive, send and display file items
                ' are relabelled and enabled.
                If AxMSCom.BaudRate = 115200 Then
                    checkIgn = True
                Else
                    Echo = True
                    mnuReceiveFile.Text = LoadString(60)
                    mnuDisplayFile.Text = LoadString(61)
                    mnuSendText.Text = LoadString(62)
                    mnuReceiveFile.Enabled = True
                    mnuSendText.Enabled = True
                    sbrStatus.Visible = True
                    tbrToolbar.Buttons.Item("OpenLogFile").Enabled = True
                    tbrToolbar.Buttons.Item("OpenLogFile").ToolTipText = LoadString(81)
                    tbrToolbar.Buttons.Item("TransmitTextFile").ToolTipText = LoadString(83)
                    tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = True
                    tbrToolbar.Buttons.Item("buttonDisplayFile").ToolTipText = LoadString(82)
                    buttonDisplayFile.Enabled = True
                    mnuDisplayFile.Enabled = True
                End If
                ' Places Frame1(1) 2.2 frame widths in from the client's right edge, and the twip
                ' round trip cancels out. For example, a width of 800 and a frame of 50 pixels
                ' give 800 - 110 = 690, and Text1 then sits flush against the frame's left side.
                Frame1.Item(1).Left = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - Compatibility.VB6.PixelsToTwipsX(Frame1.Item(1).Width) * 2.2)
                Text1.Left = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(Frame1.Item(1).Left) - Compatibility.VB6.PixelsToTwipsX(Text1.Width))
                sbrStatus.Visible = True
                ' ScreenSaved False makes the disconnect handlers ask before the terminal text is
                ' discarded.
                ScreenSaved = False
                Me.MaximizeBox = True
                ' When isKorean returns True, TestVer becomes 1 and the selection font at the
                ' caret becomes 19-point Batang before timing starts.
                If isKorean() Then
                    TestVer = 1
                    txtTerm.SelectionFont = New Font("Batang", 19, FontStyle.Regular)
                End If
                StartTiming()
            End If
        End If
    End Sub

    Public Sub mnuMimicDisconnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMimicDisconnect.Click

        ' As with connect, an open MB session sends the request to imgNotConnected_Click and
        ' nothing else here runs.
        If MBOpen Then
            imgNotConnected_Click(imgNotConnected.Item(1), New System.EventArgs())
        Else
            If mnuClearScreen.Enabled And Not BootVersion And Not ScreenSaved Then
                ' Same Yes/No/Cancel prompt as mnuMBDisconnect_Click (style value 3) with a
                ' different title; ret holds the button pressed.
                ret = MsgBox(LoadString(178), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, LoadString(179))
                If ret = MsgBoxResult.Cancel Then Exit Sub
                If ret = MsgBoxResult.Yes Then
                    mnuSaveScreen_Click(mnuSaveScreen, New System.EventArgs())
                    If ScreenSaved = False Then Exit Sub
                End If
            End If
            Text = GetDefaultCaption()
            Text1.Enabled = True
            Text1.Text = LoadString(135)
            Text1.Enabled = False
            imgNotConnected.Item(1).BringToFront()

            If AxMSCom.IsOpen Then AxMSCom.Close()
            mimicOn = False
            ' Restores the Echo value saved when the session was opened.
            Echo = OldEcho
            ' Rebuilds the row from the right. With a width of 800, frames of 50 and text boxes of
            ' 100 pixels, Frame1(0) goes to 740, Text0 to 640, Frame1(1) to 580 and Text1 to 480.
            ' Each text box is flush against its frame, and each frame leaves a gap of 0.2 of its
            ' width to its right.
            Frame1.Item(0).Left = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - Compatibility.VB6.PixelsToTwipsX(Frame1.Item(0).Width) * 1.2)
            Text0.Left = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(Frame1.Item(0).Left) - Compatibility.VB6.PixelsToTwipsX(Text0.Width))
            Frame1.Item(1).Left = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(Text0.Left) - Compatibility.VB6.PixelsToTwipsX(Frame1.Item(1).Width) * 1.2)
            Text1.Left = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(Frame1.Item(1).Left) - Compatibility.VB6.PixelsToTwipsX(Text1.Width))

            Text0.Visible = True
            Frame1.Item(0).Visible = True
            mnuMimicConnect.Enabled = True
            mnuMimicDisconnect.Enabled = False
            mnuMBConnect.Enabled = True
            mnuReceiveFile.Text = LoadString(1)
            mnuSendText.Text = LoadString(3)
            mnuDisplayFile.Text = LoadString(2)
            mnuReceiveFile.Enabled = False
            mnuDisplayFile.Enabled = False
            mnuSendText.Enabled = False
            mnuEmbossFile.Visible = True
            mnuChatMode.Enabled = False
            mnuChatMode.Checked = False
            Bar1.Visible = True
            mnuUpgradeMB.Visible = True
            mnuMBConnect.Visible = True
            mnuMBDisconnect.Visible = True
            mnuMBMemory.Visible = True
            sbrStatus.Visible = False
            tbrToolbar.Buttons.Item("sepBar3").Visible = True

            tbrToolbar.Buttons.Item("Directory").Visible = True
            tbrToolbar.Buttons.Item("EmbossFile").Visible = True

            tbrToolbar.Buttons.Item("UpgradeMBSoftware").Visible = True

            tbrToolbar.Buttons.Item("OpenLogFile").Enabled = False
            tbrToolbar.Buttons.Item("TransmitTextFile").ToolTipText = LoadString(86)
            tbrToolbar.Buttons.Item("TransmitTextFile").Enabled = False
            tbrToolbar.Buttons.Item("OpenLogFile").ToolTipText = LoadString(84)
            tbrToolbar.Buttons.Item("buttonDisplayFile").ToolTipText = LoadString(85)
            tbrToolbar.Buttons.Item("buttonDisplayFile").Enabled = False
            txtTerm.Text = ""
            ' The cleared terminal counts as saved, so the next disconnect does not prompt.
            ScreenSaved = True
            Me.MaximizeBox = False
            sbrStatus.Visible = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Joins a prefix chosen by firmware generation and Option2, a fixed string with VerStr, an
    ''' optional build number and a language name. It also sets V803 and V805, which the language
    ''' choice below reads.
    ''' </summary>
    Private Function comRout() As String
        Dim ival As Short
        Dim strText As String = Nothing
        Dim sname As String
        ' With an empty VerStr, strText stays Nothing; & treats Nothing as empty, so the result
        ' starts with the build or language part.
        If Len(VerStr) > 0 Then
            If MBNewVersion Then
                ' Only the digit before the first dot and the two after it are compared, as
                ' characters. For 8.03, ival is 2 and the trailing 3 > 2, so V803 is set but not
                ' V805; 8.05 sets both, and 9.x sets both at once.
                ival = InStr(1, VerStr, ".")
                If ival > 1 Then
                    If Mid(VerStr, ival - 1, 1) > "8" Then
                        V803 = True
                        V805 = True
                    ElseIf Mid(VerStr, ival - 1, 1) = "8" AndAlso Len(VerStr) >= (ival + 2) Then
                        If Mid(VerStr, ival + 1, 1) > "0" Then
                            V803 = True
                            V805 = True
                        ElseIf Mid(VerStr, ival + 2, 1) > "2" Then
                            V803 = True
                            If Mid(VerStr, ival + 2, 1) > "4" Then V805 = True
                        End If
                    End If
                Else 'no "." in version?
                    ' An ival of 0 (no dot) or 1 (dot first) sets both flags.
                    V803 = True
                    V805 = True 'for future versions
                End If
            End If
            ' The status bar stays visible only for new firmware with Option2 > 0, and then only
            ' if V805 is set or Option2 is 2 or more.
            sbrStatus.Visible = True
            If Option2 > 0 Then
                If MBNewVersion Then
                    sbrStatus.Visible = V805 Or Option2 >= 2
                    ival = Len(VerStr)
                    ' Option2 = 3 takes precedence, then a VerStr longer than nine characters or
                    ' Option2 = 2; otherwise the third prefix is used. For example, Option2 = 1
                    ' with the four-character 8.05 gets the third.
                    If Option2 = 3 Then
                        strText = "Caltelio Learning System "
                    ElseIf ival > 9 Or Option2 = 2 Then
                        strText = "Caltelio Professional "
                    Else
                        strText = "Caltelio Writer Plus "
                    End If
                    strText = strText & LoadString(271) & VerStr
                Else
                    strText = "Caltelio Option 2 " & LoadString(271) & VerStr
                    sbrStatus.Visible = False
                End If
            Else
                If MBNewVersion Then
                    strText = "Caltelio Writer "
                Else
                    strText = "Caltelio Standard "
                End If
                strText = strText & LoadString(271) & VerStr
                sbrStatus.Visible = False
            End If
        End If

        ' Indexes 5 and 8 swap strings 204 and 207 depending on V803. Any index outside 1 to 28
        ' leaves sname Nothing, so the label ends with a trailing space.
        Select Case ValidLanguage
            Case 1
                sname = LoadString(200)
            Case 2
                sname = LoadString(201)
            Case 3
                sname = LoadString(202)
            Case 4
                sname = LoadString(203)
            Case 5
                If V803 Then
                    sname = LoadString(204)
                Else
                    sname = LoadString(207)
                End If
            Case 6
                sname = LoadString(205)
            Case 7
                sname = LoadString(206)
            Case 8
                If V803 Then
                    sname = LoadString(207)
                Else
                    sname = LoadString(204)
                End If
            Case 9
                sname = LoadString(208)
            Case 10
                sname = LoadString(209)
            Case 11
                sname = LoadString(210)
            Case 12
                sname = LoadString(211)
            Case 13
                sname = LoadString(212)
            Case 14
                sname = LoadString(213)
            Case 15
                sname = LoadString(214)
            Case 16
                sname = LoadString(215)
            Case 17
                sname = LoadString(216)
            Case 18
                sname = LoadString(218)
            Case 19
                sname = LoadString(219)
            Case 20
                sname = LoadString(217)
            Case 21
                sname = LoadString(220)
            Case 22
                sname = LoadString(221)
            Case 23
                sname = LoadString(222)
            Case 24
                sname = LoadString(223)
            Case 25
                sname = LoadString(224)
            Case 26
                sname = LoadString(225)
            Case 27
                sname = LoadString(1062)
            Case 28
                sname = LoadString(1060)

        End Select
        ' A positive build is put in parentheses; for example, a build of 42 gives the version
        ' part, then (42), then the language name.
        If mbFirmwareBuild > 0 Then
            strText = strText & " (" & mbFirmwareBuild.ToString & ") " & sname
        Else
            strText = strText & " " & sname
        End If
        Return strText
    End Function


End Class
