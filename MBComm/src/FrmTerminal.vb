Partial Friend Class FrmTerminal
    Inherits System.Windows.Forms.Form

#Region "Designer Support Code"

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTerminal))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._imgNotConnected_0 = New System.Windows.Forms.PictureBox()
        Me._imgConnected_0 = New System.Windows.Forms.PictureBox()
        Me._imgNotConnected_1 = New System.Windows.Forms.PictureBox()
        Me._imgConnected_1 = New System.Windows.Forms.PictureBox()
        Me.ReplyEndTimer = New System.Windows.Forms.Timer(Me.components)
        Me.WaitTimer = New System.Windows.Forms.Timer(Me.components)
        Me.KoreanKeyTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ConnectTimeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ImlToolbarIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.MainToolbar = New System.Windows.Forms.ToolBar()
        Me.OpenLogFile = New System.Windows.Forms.ToolBarButton()
        Me.ButtonDisplayFile = New System.Windows.Forms.ToolBarButton()
        Me.SaveFile = New System.Windows.Forms.ToolBarButton()
        Me.SepBar3 = New System.Windows.Forms.ToolBarButton()
        Me.TransmitTextFile = New System.Windows.Forms.ToolBarButton()
        Me.EmbossFile = New System.Windows.Forms.ToolBarButton()
        Me.SepBar4 = New System.Windows.Forms.ToolBarButton()
        Me.Directory = New System.Windows.Forms.ToolBarButton()
        Me.UpgradeMBSoftware = New System.Windows.Forms.ToolBarButton()
        Me._Frame1_0 = New System.Windows.Forms.Panel()
        Me._Frame1_1 = New System.Windows.Forms.Panel()
        Me.CaltelioStatusLabel = New System.Windows.Forms.TextBox()
        Me.EmbosserStatusLabel = New System.Windows.Forms.TextBox()
        Me.Frame0(0) = Me._Frame1_0
        Me.Frame0(1) = Me._Frame1_1
        Me.Frame0 = New System.Windows.Forms.Panel() {Me._Frame1_0, Me._Frame1_1}
        Me.ImgConnected0 = New System.Windows.Forms.PictureBox() {Me._imgConnected_0, Me._imgConnected_1}
        Me.ImgNotConnected0 = New System.Windows.Forms.PictureBox() {Me._imgNotConnected_0, Me._imgNotConnected_1}
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MnuFile = New System.Windows.Forms.MenuItem()
        Me.MnuReceiveFile = New System.Windows.Forms.MenuItem()
        Me.MnuDisplayFile = New System.Windows.Forms.MenuItem()
        Me.Bar0 = New System.Windows.Forms.MenuItem()
        Me.MnuSendText = New System.Windows.Forms.MenuItem()
        Me.MnuEmbossFile = New System.Windows.Forms.MenuItem()
        Me.Bar1 = New System.Windows.Forms.MenuItem()
        Me.MnuChatMode = New System.Windows.Forms.MenuItem()
        Me.MnuUpgradeMB = New System.Windows.Forms.MenuItem()
        Me.Bar2 = New System.Windows.Forms.MenuItem()
        Me.MnuSaveScreen = New System.Windows.Forms.MenuItem()
        Me.MnuClearScreen = New System.Windows.Forms.MenuItem()
        Me.Bar3 = New System.Windows.Forms.MenuItem()
        Me.MnuFileExit = New System.Windows.Forms.MenuItem()
        Me.MnuCalteLio = New System.Windows.Forms.MenuItem()
        Me.ConnectViaInternet = New System.Windows.Forms.MenuItem()
        Me.MnuMBInternetDisconnect = New System.Windows.Forms.MenuItem()
        Me.MnuMBConnect = New System.Windows.Forms.MenuItem()
        Me.MnuMBDisconnect = New System.Windows.Forms.MenuItem()
        Me.MnuMimicConnect = New System.Windows.Forms.MenuItem()
        Me.MnuMimicDisconnect = New System.Windows.Forms.MenuItem()
        Me.MnuMBMemory = New System.Windows.Forms.MenuItem()
        Me.Bar4 = New System.Windows.Forms.MenuItem()
        Me.MnuPortSettings = New System.Windows.Forms.MenuItem()
        Me.MenuTools = New System.Windows.Forms.MenuItem()
        Me.MenuLanguage = New System.Windows.Forms.MenuItem()
        Me.MenuFonts = New System.Windows.Forms.MenuItem()
        Me.MenuSelectFont = New System.Windows.Forms.MenuItem()
        Me.MnuHelp = New System.Windows.Forms.MenuItem()
        Me.MnuHelpAbout = New System.Windows.Forms.MenuItem()
        Me.MnuHelpTopics = New System.Windows.Forms.MenuItem()
        Me.TxtTerm = New System.Windows.Forms.RichTextBox()
        Me.SbrStatus = New System.Windows.Forms.StatusBar()
        Me.Status = New System.Windows.Forms.StatusBarPanel()
        Me.Settings = New System.Windows.Forms.StatusBarPanel()
        Me.ConnectTime = New System.Windows.Forms.StatusBarPanel()
        CType(Me._imgNotConnected_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgConnected_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgNotConnected_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgConnected_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainToolbar.SuspendLayout()
        Me._Frame1_0.SuspendLayout()
        Me._Frame1_1.SuspendLayout()
        CType(Me.Status, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Settings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConnectTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_imgNotConnected_0
        '
        Me._imgNotConnected_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgNotConnected_0.Image = CType(resources.GetObject("_imgNotConnected_0.Image"), System.Drawing.Image)
        Me._imgNotConnected_0.Location = New System.Drawing.Point(0, 1)
        Me._imgNotConnected_0.Name = "_imgNotConnected_0"
        Me._imgNotConnected_0.Size = New System.Drawing.Size(17, 16)
        Me._imgNotConnected_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgNotConnected_0.TabIndex = 0
        Me._imgNotConnected_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgNotConnected_0, "Toggles Port")
        '
        '_imgConnected_0
        '
        Me._imgConnected_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgConnected_0.Image = CType(resources.GetObject("_imgConnected_0.Image"), System.Drawing.Image)
        Me._imgConnected_0.Location = New System.Drawing.Point(0, 2)
        Me._imgConnected_0.Name = "_imgConnected_0"
        Me._imgConnected_0.Size = New System.Drawing.Size(17, 16)
        Me._imgConnected_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgConnected_0.TabIndex = 1
        Me._imgConnected_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgConnected_0, "Toggles Port")
        '
        '_imgNotConnected_1
        '
        Me._imgNotConnected_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgNotConnected_1.Image = CType(resources.GetObject("_imgNotConnected_1.Image"), System.Drawing.Image)
        Me._imgNotConnected_1.Location = New System.Drawing.Point(0, 0)
        Me._imgNotConnected_1.Name = "_imgNotConnected_1"
        Me._imgNotConnected_1.Size = New System.Drawing.Size(17, 16)
        Me._imgNotConnected_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgNotConnected_1.TabIndex = 0
        Me._imgNotConnected_1.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgNotConnected_1, "Toggles Mimic")
        '
        '_imgConnected_1
        '
        Me._imgConnected_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgConnected_1.Image = CType(resources.GetObject("_imgConnected_1.Image"), System.Drawing.Image)
        Me._imgConnected_1.Location = New System.Drawing.Point(0, 0)
        Me._imgConnected_1.Name = "_imgConnected_1"
        Me._imgConnected_1.Size = New System.Drawing.Size(17, 16)
        Me._imgConnected_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._imgConnected_1.TabIndex = 1
        Me._imgConnected_1.TabStop = False
        Me.ToolTip1.SetToolTip(Me._imgConnected_1, "Toggles Mimic")
        '
        'ReplyEndTimer
        '
        Me.ReplyEndTimer.Interval = 5000
        '
        'WaitTimer
        '
        Me.WaitTimer.Interval = 1000
        '
        'KoreanKeyTimer
        '
        Me.KoreanKeyTimer.Interval = 50
        '
        'ConnectTimeTimer
        '
        Me.ConnectTimeTimer.Interval = 1000
        '
        'imlToolbarIcons
        '
        Me.ImlToolbarIcons.ImageStream = CType(resources.GetObject("imlToolbarIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImlToolbarIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImlToolbarIcons.Images.SetKeyName(0, "01.ico")
        Me.ImlToolbarIcons.Images.SetKeyName(1, "02.ico")
        Me.ImlToolbarIcons.Images.SetKeyName(2, "03.ico")
        Me.ImlToolbarIcons.Images.SetKeyName(3, "04.ico")
        Me.ImlToolbarIcons.Images.SetKeyName(4, "05.ico")
        Me.ImlToolbarIcons.Images.SetKeyName(5, "06.ico")
        Me.ImlToolbarIcons.Images.SetKeyName(6, "07.ico")
        Me.ImlToolbarIcons.Images.SetKeyName(7, "02a.png")
        Me.ImlToolbarIcons.Images.SetKeyName(8, "03a.png")
        Me.ImlToolbarIcons.Images.SetKeyName(9, "04a.png")
        Me.ImlToolbarIcons.Images.SetKeyName(10, "05a.png")
        Me.ImlToolbarIcons.Images.SetKeyName(11, "06a.png")
        Me.ImlToolbarIcons.Images.SetKeyName(12, "07a.png")
        Me.ImlToolbarIcons.Images.SetKeyName(13, "01a.png")
        '
        'tbrToolbar
        '
        Me.MainToolbar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.MainToolbar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.OpenLogFile, Me.ButtonDisplayFile, Me.SaveFile, Me.SepBar3, Me.TransmitTextFile, Me.EmbossFile, Me.SepBar4, Me.Directory, Me.UpgradeMBSoftware})
        Me.MainToolbar.ButtonSize = New System.Drawing.Size(22, 22)
        Me.MainToolbar.Controls.Add(Me._Frame1_0)
        Me.MainToolbar.Controls.Add(Me._Frame1_1)
        Me.MainToolbar.DropDownArrows = True
        Me.MainToolbar.ImageList = Me.ImlToolbarIcons
        Me.MainToolbar.Location = New System.Drawing.Point(0, 0)
        Me.MainToolbar.Name = "tbrToolbar"
        Me.MainToolbar.ShowToolTips = True
        Me.MainToolbar.Size = New System.Drawing.Size(692, 28)
        Me.MainToolbar.TabIndex = 1
        '
        'OpenLogFile
        '
        Me.OpenLogFile.ImageIndex = 0
        Me.OpenLogFile.Name = "OpenLogFile"
        Me.OpenLogFile.ToolTipText = "Receive and save file from MB"
        '
        'buttonDisplayFile
        '
        Me.ButtonDisplayFile.ImageIndex = 1
        Me.ButtonDisplayFile.Name = "buttonDisplayFile"
        '
        'SaveFile
        '
        Me.SaveFile.ImageIndex = 2
        Me.SaveFile.Name = "SaveFile"
        '
        'sepBar3
        '
        Me.SepBar3.Name = "sepBar3"
        Me.SepBar3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TransmitTextFile
        '
        Me.TransmitTextFile.ImageIndex = 3
        Me.TransmitTextFile.Name = "TransmitTextFile"
        '
        'EmbossFile
        '
        Me.EmbossFile.ImageIndex = 4
        Me.EmbossFile.Name = "EmbossFile"
        '
        'sepBar4
        '
        Me.SepBar4.Name = "sepBar4"
        Me.SepBar4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Directory
        '
        Me.Directory.ImageIndex = 5
        Me.Directory.Name = "Directory"
        '
        'UpgradeMBSoftware
        '
        Me.UpgradeMBSoftware.ImageIndex = 6
        Me.UpgradeMBSoftware.Name = "UpgradeMBSoftware"
        '
        '_Frame1_0
        '
        Me._Frame1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_0.Controls.Add(Me._imgNotConnected_0)
        Me._Frame1_0.Controls.Add(Me._imgConnected_0)
        Me._Frame1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Frame1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Frame1_0.Location = New System.Drawing.Point(514, 1)
        Me._Frame1_0.Name = "_Frame1_0"
        Me._Frame1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_0.Size = New System.Drawing.Size(22, 17)
        Me._Frame1_0.TabIndex = 5
        Me._Frame1_0.Text = "Frame1"
        '
        '_Frame1_1
        '
        Me._Frame1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_1.Controls.Add(Me._imgNotConnected_1)
        Me._Frame1_1.Controls.Add(Me._imgConnected_1)
        Me._Frame1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Frame1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Frame1_1.Location = New System.Drawing.Point(336, 1)
        Me._Frame1_1.Name = "_Frame1_1"
        Me._Frame1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_1.Size = New System.Drawing.Size(21, 17)
        Me._Frame1_1.TabIndex = 3
        Me._Frame1_1.Text = "Frame1"
        '
        'CaltelioStatusLabel
        '
        Me.CaltelioStatusLabel.AcceptsReturn = True
        Me.CaltelioStatusLabel.BackColor = System.Drawing.SystemColors.Control
        Me.CaltelioStatusLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CaltelioStatusLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CaltelioStatusLabel.Enabled = False
        Me.CaltelioStatusLabel.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaltelioStatusLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CaltelioStatusLabel.Location = New System.Drawing.Point(543, 8)
        Me.CaltelioStatusLabel.MaxLength = 0
        Me.CaltelioStatusLabel.Name = "Text0"
        Me.CaltelioStatusLabel.ReadOnly = True
        Me.CaltelioStatusLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CaltelioStatusLabel.Size = New System.Drawing.Size(150, 12)
        Me.CaltelioStatusLabel.TabIndex = 4
        Me.CaltelioStatusLabel.Text = "MB Disconnected"
        Me.CaltelioStatusLabel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EmbosserStatusLabel
        '
        Me.EmbosserStatusLabel.AcceptsReturn = True
        Me.EmbosserStatusLabel.BackColor = System.Drawing.SystemColors.Control
        Me.EmbosserStatusLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EmbosserStatusLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EmbosserStatusLabel.Enabled = False
        Me.EmbosserStatusLabel.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbosserStatusLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EmbosserStatusLabel.Location = New System.Drawing.Point(363, 7)
        Me.EmbosserStatusLabel.MaxLength = 0
        Me.EmbosserStatusLabel.Name = "Text1"
        Me.EmbosserStatusLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EmbosserStatusLabel.Size = New System.Drawing.Size(130, 12)
        Me.EmbosserStatusLabel.TabIndex = 2
        Me.EmbosserStatusLabel.Text = "Mimic Disconnected"
        Me.EmbosserStatusLabel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuFile, Me.MnuCalteLio, Me.MenuTools, Me.MnuHelp})
        '
        'mnuFile
        '
        Me.MnuFile.Index = 0
        Me.MnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuReceiveFile, Me.MnuDisplayFile, Me.Bar0, Me.MnuSendText, Me.MnuEmbossFile, Me.Bar1, Me.MnuChatMode, Me.MnuUpgradeMB, Me.Bar2, Me.MnuSaveScreen, Me.MnuClearScreen, Me.Bar3, Me.MnuFileExit})
        Me.MnuFile.Text = "&File"
        '
        'mnuReceiveFile
        '
        Me.MnuReceiveFile.Enabled = False
        Me.MnuReceiveFile.Index = 0
        Me.MnuReceiveFile.Text = "&Receive and Save File from MB..."
        '
        'mnuDisplayFile
        '
        Me.MnuDisplayFile.Enabled = False
        Me.MnuDisplayFile.Index = 1
        Me.MnuDisplayFile.Text = "&Display File from MB..."
        '
        'Bar0
        '
        Me.Bar0.Index = 2
        Me.Bar0.Text = "-"
        '
        'mnuSendText
        '
        Me.MnuSendText.Enabled = False
        Me.MnuSendText.Index = 3
        Me.MnuSendText.Text = "&Send Text File to MB..."
        '
        'mnuEmbossFile
        '
        Me.MnuEmbossFile.Enabled = False
        Me.MnuEmbossFile.Index = 4
        Me.MnuEmbossFile.Text = "&Emboss File on MB..."
        '
        'Bar1
        '
        Me.Bar1.Index = 5
        Me.Bar1.Text = "-"
        '
        'mnuChatMode
        '
        Me.MnuChatMode.Enabled = False
        Me.MnuChatMode.Index = 6
        Me.MnuChatMode.Text = "Chat &Mode"
        '
        'mnuUpgradeMB
        '
        Me.MnuUpgradeMB.Enabled = False
        Me.MnuUpgradeMB.Index = 7
        Me.MnuUpgradeMB.Text = "&Upgrade MB Software..."
        '
        'Bar2
        '
        Me.Bar2.Index = 8
        Me.Bar2.Text = "-"
        '
        'mnuSaveScreen
        '
        Me.MnuSaveScreen.Enabled = False
        Me.MnuSaveScreen.Index = 9
        Me.MnuSaveScreen.Text = "S&ave Display to File..."
        '
        'mnuClearScreen
        '
        Me.MnuClearScreen.Enabled = False
        Me.MnuClearScreen.Index = 10
        Me.MnuClearScreen.Text = "&Clear Screen..."
        '
        'Bar3
        '
        Me.Bar3.Index = 11
        Me.Bar3.Text = "-"
        '
        'mnuFileExit
        '
        Me.MnuFileExit.Index = 12
        Me.MnuFileExit.Text = "E&xit"
        '
        'mnuCalteLio
        '
        Me.MnuCalteLio.Index = 1
        Me.MnuCalteLio.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ConnectViaInternet, Me.MnuMBInternetDisconnect, Me.MnuMBConnect, Me.MnuMBDisconnect, Me.MnuMimicConnect, Me.MnuMimicDisconnect, Me.MnuMBMemory, Me.Bar4, Me.MnuPortSettings})
        Me.MnuCalteLio.Text = "&Device"
        '
        'ConnectViaInternet
        '
        Me.ConnectViaInternet.Index = 0
        Me.ConnectViaInternet.Text = "&MB Internet Connect..."
        '
        'mnuMBInternetDisconnect
        '
        Me.MnuMBInternetDisconnect.Enabled = False
        Me.MnuMBInternetDisconnect.Index = 1
        Me.MnuMBInternetDisconnect.Text = "MB Internet Disconnect..."
        '
        'mnuMBConnect
        '
        Me.MnuMBConnect.Index = 2
        Me.MnuMBConnect.Text = "&MB Connect..."
        '
        'mnuMBDisconnect
        '
        Me.MnuMBDisconnect.Enabled = False
        Me.MnuMBDisconnect.Index = 3
        Me.MnuMBDisconnect.Text = "M&B Disconnect..."
        '
        'MnuMimicConnect
        '
        Me.MnuMimicConnect.Index = 4
        Me.MnuMimicConnect.Text = "Mimic C&onnect"
        '
        'MnuMimicDisconnect
        '
        Me.MnuMimicDisconnect.Enabled = False
        Me.MnuMimicDisconnect.Index = 5
        Me.MnuMimicDisconnect.Text = "Mimic Di&sconnect"
        '
        'MnuMBMemory
        '
        Me.MnuMBMemory.Enabled = False
        Me.MnuMBMemory.Index = 6
        Me.MnuMBMemory.Text = "MB M&emory Management"
        '
        'Bar4
        '
        Me.Bar4.Index = 7
        Me.Bar4.Text = "-"
        Me.Bar4.Visible = False
        '
        'MnuPortSettings
        '
        Me.MnuPortSettings.Index = 8
        Me.MnuPortSettings.Text = "Communication Port Settings"
        Me.MnuPortSettings.Visible = False
        '
        'MenuTools
        '
        Me.MenuTools.Index = 2
        Me.MenuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuLanguage, Me.MenuFonts})
        Me.MenuTools.Text = "Tools"
        '
        'MenuLanguage
        '
        Me.MenuLanguage.Index = 0
        Me.MenuLanguage.Text = "Interface Language"
        '
        'MenuFonts
        '
        Me.MenuFonts.Index = 1
        Me.MenuFonts.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSelectFont})
        Me.MenuFonts.Text = "Fonts"
        '
        'MenuSelectFont
        '
        Me.MenuSelectFont.Index = 0
        Me.MenuSelectFont.Text = "Select..."
        '
        'MnuHelp
        '
        Me.MnuHelp.Index = 3
        Me.MnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuHelpAbout, Me.MnuHelpTopics})
        Me.MnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.MnuHelpAbout.Index = 0
        Me.MnuHelpAbout.Text = "&About..."
        '
        'mnuHelpTopics
        '
        Me.MnuHelpTopics.Index = 1
        Me.MnuHelpTopics.Text = "Help &Topics"
        '
        'txtTerm
        '
        Me.TxtTerm.AutoSize = False
        Me.TxtTerm.BackColor = System.Drawing.SystemColors.Window
        Me.TxtTerm.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtTerm.Location = New System.Drawing.Point(226, 256)
        Me.TxtTerm.Name = "txtTerm"
        Me.TxtTerm.ReadOnly = True
        Me.TxtTerm.Size = New System.Drawing.Size(144, 75)
        Me.TxtTerm.TabIndex = 14
        Me.TxtTerm.Text = ""
        '
        'sbrStatus
        '
        Me.SbrStatus.Location = New System.Drawing.Point(0, 516)
        Me.SbrStatus.Name = "sbrStatus"
        Me.SbrStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Status, Me.Settings, Me.ConnectTime})
        Me.SbrStatus.ShowPanels = True
        Me.SbrStatus.Size = New System.Drawing.Size(692, 18)
        Me.SbrStatus.TabIndex = 15
        Me.SbrStatus.Text = "StatusBar1"
        '
        'Status
        '
        Me.Status.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.Status.MinWidth = 13
        Me.Status.Name = "Status"
        Me.Status.Text = "Status"
        Me.Status.ToolTipText = "status"
        Me.Status.Width = 46
        '
        'Settings
        '
        Me.Settings.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Settings.Name = "Settings"
        Me.Settings.Text = "Settings"
        Me.Settings.ToolTipText = "Communications Port Settings"
        Me.Settings.Width = 554
        '
        'ConnectTime
        '
        Me.ConnectTime.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.ConnectTime.MinWidth = 70
        Me.ConnectTime.Name = "ConnectTime"
        Me.ConnectTime.Text = "connecttime"
        Me.ConnectTime.ToolTipText = "Connect Time"
        Me.ConnectTime.Width = 75
        '
        'frmTerminal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(692, 534)
        Me.Controls.Add(Me.SbrStatus)
        Me.Controls.Add(Me.CaltelioStatusLabel)
        Me.Controls.Add(Me.EmbosserStatusLabel)
        Me.Controls.Add(Me.TxtTerm)
        Me.Controls.Add(Me.MainToolbar)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(245, 171)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmTerminal"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MB_Comm V2.2"
        CType(Me._imgNotConnected_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgConnected_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgNotConnected_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgConnected_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainToolbar.ResumeLayout(False)
        Me._Frame1_0.ResumeLayout(False)
        Me._Frame1_1.ResumeLayout(False)
        CType(Me.Status, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Settings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConnectTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

#Region "Upgrade Support "
    ''' <summary>
    ''' Builds the shared form lazily and caches it. The setter replaces the cached form, so
    ''' assigning Nothing makes the next Get build a new one.
    ''' </summary>
    Public Shared Property DefInstance() As FrmTerminal
        Get
            ' A closed form is disposed, so the next access builds a fresh one instead of
            ' returning the dead instance.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is raised only for the span of the constructor call.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New FrmTerminal()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(value As FrmTerminal)
            m_vb6FormDefInstance = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Forwards to ProgressWindow.Instance on every access and keeps no copy of its own.
    ''' </summary>
    Private Shared ReadOnly Property ProgressDisplay As ProgressWindow
        Get
            Return ProgressWindow.Instance
        End Get
    End Property

    ''' <summary>
    ''' Order matters in Load: the language and culture are chosen before ReloadResources runs, and
    ''' the saved terminal font is applied last so it wins over the designer font.
    ''' </summary>
    Private Sub FrmTerminal_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Dim myrect As RECT
        Dim ret As Integer
        ' Windows returns the same message id to every process that registers this exact string.
        mbEmulatorMessage = NativeMethods.RegisterWindowMessage("MB-Comm Network Adapter")

        ShowDataHandler = AddressOf ShowData
        AxMSCom = New MBSerialPort()
        ' Every toolbar button starts disabled.
        For Each tbrButton As ToolBarButton In MainToolbar.Buttons
            tbrButton.Enabled = False
        Next tbrButton
        InterfaceLanguage = NativeMethods.GetThreadLocale()
        ' Masks the thread locale down to its language id (the low word); a saved option
        ' above zero then overrides it, while zero means none was saved.
        InterfaceLanguage = InterfaceLanguage And LANGID_MASK
        Dim langoption = MBUtils.Options.InterfaceLanguage
        If langoption > 0 Then InterfaceLanguage = langoption


        Dim inputLang = InputLanguage.CurrentInputLanguage
        ' Text on the port is encoded with the ANSI code page of the current input language.
        CurrentEncoding = System.Text.Encoding.GetEncoding(inputLang.Culture.TextInfo.ANSICodePage)
        ' The port gets the same encoding that is kept in CurrentEncoding.
        AxMSCom.Encoding = CurrentEncoding

        Dim selectedLanguage As Boolean = False
        ' Each menu item carries its language id in Tag, and LanguageClick reads that id back with
        ' CInt.
        For Each lang In Utils.AvailableLanguages
            Dim langName As String = Utils.LanguageTagToName(lang)
            Dim langItem As MenuItem = New MenuItem(langName, AddressOf LanguageClick)
            langItem.Tag = lang
            With langItem
                If lang = InterfaceLanguage Then
                    ' The UI culture must be set before ReloadResources runs below, or the
                    ' resources load in the old language.
                    Globalization.CultureInfo.DefaultThreadCurrentUICulture = Globalization.CultureInfo.GetCultureInfo(lang)
                    langItem.Checked = True
                    selectedLanguage = True
                End If
            End With

            With MenuLanguage
                .MenuItems.Add(langItem)
            End With
        Next lang

        ' When no menu item matched, falls back to 1033, but no item gets checked and the UI
        ' culture is not set.
        If selectedLanguage = False Then
            InterfaceLanguage = Constants.LanguageCodeEnglish
        End If

        With TxtTerm
            ' Selects the whole current text; on an empty box the length is zero.
            .SelectionLength = Len(.Text)
            .AutoSize = False
            .MaxLength = 0
            .ScrollBars = RichTextBoxScrollBars.Both
        End With
        MemFlash = False
        StartCmd = "{{"
        EndCmd = "}}"
        ' ChDir alone does not switch the current drive, so ChDrive follows it to make relative
        ' paths such as the font file resolve against the application folder.
        ChDir(My.Application.Info.DirectoryPath)
        ChDrive(My.Application.Info.DirectoryPath)

        With DefInstance

            'The following line centers the window on the screen
            .SetBounds((Screen.PrimaryScreen.Bounds.Width - Me.Width) \ 2,
                       (Screen.PrimaryScreen.Bounds.Height - Me.Height) \ 2, 0, 0,
                       BoundsSpecified.X + BoundsSpecified.Y)
            ' Fills the space between toolbar and status bar. With the designer sizes, the height
            ' is 534 - 18 - 28 = 488.
            TxtTerm.SetBounds(
                0, MainToolbar.Height, DefInstance.ClientRectangle.Width,
                DefInstance.ClientRectangle.Height - SbrStatus.Height - MainToolbar.Height)
        End With


        'RevertFromScrolling
        ret = NativeMethods.SendMessage(
                    TxtTerm.Handle.ToInt32(),
                    178,
                    0,
                    myrect)

        ' Each frame holds a connected and a not-connected image. Raising the not-connected ones
        ' shows both the port and the mimic as disconnected at start.
        ImgNotConnected0(0).BringToFront()
        ImgNotConnected0(1).BringToFront()
        embOff = True
        mimicOn = False
        BufferSize = 0
        InitTerminal(True)
        ' A family named exactly AMILA_SP marks the font as present. Any family whose name
        ' contains "braille", in any case, gets an entry under Fonts.
        For Each family As FontFamily In FontFamily.Families
            If family.Name = "AMILA_SP" Then
                BrlFontInstalled = True
            End If
            If family.Name.ToLower.Contains("braille") Then
                Me.MenuFonts.MenuItems.Add(family.Name, AddressOf MenuItemFontName_Click)
            End If
        Next
        If Not BrlFontInstalled Then
            ' AddFontResource returns the number of fonts added, so only a result above zero
            ' counts as installed.
            BrlFontInstalled = NativeMethods.AddFontResource(My.Application.Info.DirectoryPath & "\AMILANO_SP.TTF") > 0
        End If
        ReloadResources()

        Dim f As Font = Nothing
        ' The Font converter parses strings of the form that ConvertToInvariantString produces,
        ' such as "Arial, 10pt".
        Dim tConverter As ComponentModel.TypeConverter =
                ComponentModel.TypeDescriptor.GetConverter(TxtTerm.Font.GetType())
        Dim fontSpec As String = MBUtils.Options.TerminalFont
        If fontSpec IsNot Nothing Then

            ' With no Catch, a malformed font spec still throws out of Load; when conversion
            ' fails, the current font stays.
            Try
                f = CType(tConverter.ConvertFromInvariantString(fontSpec), Font)
            Finally
                If f IsNot Nothing Then
                    TxtTerm.Font = f
                End If
            End Try
        End If
        Echo = False
        KoreanKeyTimer.Enabled = True
        isBluetoothSupported = False
    End Sub
    Private Sub LanguageClick(eventSender As Object, eventArgs As EventArgs)
        Dim langItem As MenuItem = eventSender
        ' Unchecks the previous language before checking the new one, so only one item stays
        ' checked.
        For Each oldlang As MenuItem In MenuLanguage.MenuItems
            ' Tags hold integer language ids, so the comparison is numeric. The loop stops at the
            ' first match.
            If CInt(oldlang.Tag) = InterfaceLanguage Then
                oldlang.Checked = False
                Exit For
            End If
        Next oldlang
        ' The culture must change before ReloadResources, or the reload would use the old
        ' language.
        InterfaceLanguage = CInt(langItem.Tag)
        langItem.Checked = True
        Globalization.CultureInfo.DefaultThreadCurrentUICulture = Globalization.CultureInfo.GetCultureInfo(InterfaceLanguage)
        ReloadResources()
        ' The choice is saved only after the resources have been reloaded.
        MBUtils.Options.InterfaceLanguage = InterfaceLanguage
    End Sub

End Class
