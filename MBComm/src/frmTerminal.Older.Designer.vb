Option Strict Off
Option Explicit On

Friend Partial Class frmTerminal
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTerminal))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._imgNotConnected_0 = New System.Windows.Forms.PictureBox
        Me._imgConnected_0 = New System.Windows.Forms.PictureBox
        Me._imgNotConnected_1 = New System.Windows.Forms.PictureBox
        Me._imgConnected_1 = New System.Windows.Forms.PictureBox
        Me.ReplyEndTimer = New System.Windows.Forms.Timer(Me.components)
        Me.WaitTimer = New System.Windows.Forms.Timer(Me.components)
        Me.KoreanKeyTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ConnectTimeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.imlToolbarIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.tbrToolbar = New System.Windows.Forms.ToolBar
        Me.OpenLogFile = New System.Windows.Forms.ToolBarButton
        Me.buttonDisplayFile = New System.Windows.Forms.ToolBarButton
        Me.SaveFile = New System.Windows.Forms.ToolBarButton
        Me.sepBar3 = New System.Windows.Forms.ToolBarButton
        Me.TransmitTextFile = New System.Windows.Forms.ToolBarButton
        Me.EmbossFile = New System.Windows.Forms.ToolBarButton
        Me.sepBar4 = New System.Windows.Forms.ToolBarButton
        Me.Directory = New System.Windows.Forms.ToolBarButton
        Me.UpgradeMBSoftware = New System.Windows.Forms.ToolBarButton
        Me._Frame1_0 = New System.Windows.Forms.Panel
        Me._Frame1_1 = New System.Windows.Forms.Panel
        Me.Text0 = New System.Windows.Forms.TextBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Frame1 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.imgConnected = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.imgNotConnected = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuReceiveFile = New System.Windows.Forms.MenuItem
        Me.mnuDisplayFile = New System.Windows.Forms.MenuItem
        Me.Bar0 = New System.Windows.Forms.MenuItem
        Me.mnuSendText = New System.Windows.Forms.MenuItem
        Me.mnuEmbossFile = New System.Windows.Forms.MenuItem
        Me.Bar1 = New System.Windows.Forms.MenuItem
        Me.mnuChatMode = New System.Windows.Forms.MenuItem
        Me.mnuUpgradeMB = New System.Windows.Forms.MenuItem
        Me.Bar2 = New System.Windows.Forms.MenuItem
        Me.mnuSaveScreen = New System.Windows.Forms.MenuItem
        Me.mnuClearScreen = New System.Windows.Forms.MenuItem
        Me.Bar3 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuCalteLio = New System.Windows.Forms.MenuItem
        Me.mnuMBConnect = New System.Windows.Forms.MenuItem
        Me.mnuMBDisconnect = New System.Windows.Forms.MenuItem
        Me.mnuMimicConnect = New System.Windows.Forms.MenuItem
        Me.mnuMimicDisconnect = New System.Windows.Forms.MenuItem
        Me.mnuMBMemory = New System.Windows.Forms.MenuItem
        Me.Bar4 = New System.Windows.Forms.MenuItem
        Me.mnuPortSettings = New System.Windows.Forms.MenuItem
        Me.MenuTools = New System.Windows.Forms.MenuItem
        Me.MenuLanguage = New System.Windows.Forms.MenuItem
        Me.MenuItemFonts = New System.Windows.Forms.MenuItem
        Me.MenuSelectFont = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.mnuHelpTopics = New System.Windows.Forms.MenuItem
        Me.txtTerm = New System.Windows.Forms.RichTextBox
        Me.sbrStatus = New System.Windows.Forms.StatusBar
        Me.Status = New System.Windows.Forms.StatusBarPanel
        Me.Settings = New System.Windows.Forms.StatusBarPanel
        Me.ConnectTime = New System.Windows.Forms.StatusBarPanel
        CType(Me._imgNotConnected_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgConnected_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgNotConnected_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgConnected_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbrToolbar.SuspendLayout()
        Me._Frame1_0.SuspendLayout()
        Me._Frame1_1.SuspendLayout()
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgConnected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgNotConnected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Status, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Settings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConnectTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_imgNotConnected_0
        '
        Me._imgNotConnected_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._imgNotConnected_0.Image = CType(resources.GetObject("_imgNotConnected_0.Image"), System.Drawing.Image)
        Me.imgNotConnected.SetIndex(Me._imgNotConnected_0, CType(0, Short))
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
        Me.imgConnected.SetIndex(Me._imgConnected_0, CType(0, Short))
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
        Me.imgNotConnected.SetIndex(Me._imgNotConnected_1, CType(1, Short))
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
        Me.imgConnected.SetIndex(Me._imgConnected_1, CType(1, Short))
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
        Me.imlToolbarIcons.ImageStream = CType(resources.GetObject("imlToolbarIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolbarIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.imlToolbarIcons.Images.SetKeyName(0, "01.ico")
        Me.imlToolbarIcons.Images.SetKeyName(1, "02.ico")
        Me.imlToolbarIcons.Images.SetKeyName(2, "03.ico")
        Me.imlToolbarIcons.Images.SetKeyName(3, "04.ico")
        Me.imlToolbarIcons.Images.SetKeyName(4, "05.ico")
        Me.imlToolbarIcons.Images.SetKeyName(5, "06.ico")
        Me.imlToolbarIcons.Images.SetKeyName(6, "07.ico")
        Me.imlToolbarIcons.Images.SetKeyName(7, "02a.png")
        Me.imlToolbarIcons.Images.SetKeyName(8, "03a.png")
        Me.imlToolbarIcons.Images.SetKeyName(9, "04a.png")
        Me.imlToolbarIcons.Images.SetKeyName(10, "05a.png")
        Me.imlToolbarIcons.Images.SetKeyName(11, "06a.png")
        Me.imlToolbarIcons.Images.SetKeyName(12, "07a.png")
        Me.imlToolbarIcons.Images.SetKeyName(13, "01a.png")
        '
        'tbrToolbar
        '
        Me.tbrToolbar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrToolbar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.OpenLogFile, Me.buttonDisplayFile, Me.SaveFile, Me.sepBar3, Me.TransmitTextFile, Me.EmbossFile, Me.sepBar4, Me.Directory, Me.UpgradeMBSoftware})
        Me.tbrToolbar.ButtonSize = New System.Drawing.Size(22, 22)
        Me.tbrToolbar.Controls.Add(Me._Frame1_0)
        Me.tbrToolbar.Controls.Add(Me._Frame1_1)
        Me.tbrToolbar.DropDownArrows = True
        Me.tbrToolbar.ImageList = Me.imlToolbarIcons
        Me.tbrToolbar.Location = New System.Drawing.Point(0, 0)
        Me.tbrToolbar.Name = "tbrToolbar"
        Me.tbrToolbar.ShowToolTips = True
        Me.tbrToolbar.Size = New System.Drawing.Size(692, 28)
        Me.tbrToolbar.TabIndex = 1
        '
        'OpenLogFile
        '
        Me.OpenLogFile.ImageIndex = 0
        Me.OpenLogFile.Name = "OpenLogFile"
        Me.OpenLogFile.ToolTipText = "Receive and save file from MB"
        '
        'buttonDisplayFile
        '
        Me.buttonDisplayFile.ImageIndex = 1
        Me.buttonDisplayFile.Name = "buttonDisplayFile"
        '
        'SaveFile
        '
        Me.SaveFile.ImageIndex = 2
        Me.SaveFile.Name = "SaveFile"
        '
        'sepBar3
        '
        Me.sepBar3.Name = "sepBar3"
        Me.sepBar3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        Me.sepBar4.Name = "sepBar4"
        Me.sepBar4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        Me.Frame1.SetIndex(Me._Frame1_0, CType(0, Short))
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
        Me.Frame1.SetIndex(Me._Frame1_1, CType(1, Short))
        Me._Frame1_1.Location = New System.Drawing.Point(336, 1)
        Me._Frame1_1.Name = "_Frame1_1"
        Me._Frame1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_1.Size = New System.Drawing.Size(21, 17)
        Me._Frame1_1.TabIndex = 3
        Me._Frame1_1.Text = "Frame1"
        '
        'Text0
        '
        Me.Text0.AcceptsReturn = True
        Me.Text0.BackColor = System.Drawing.SystemColors.Control
        Me.Text0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text0.Enabled = False
        Me.Text0.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text0.Location = New System.Drawing.Point(554, 8)
        Me.Text0.MaxLength = 0
        Me.Text0.Name = "Text0"
        Me.Text0.ReadOnly = True
        Me.Text0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text0.Size = New System.Drawing.Size(114, 12)
        Me.Text0.TabIndex = 4
        Me.Text0.Text = "MB Disconnected"
        Me.Text0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Control
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Enabled = False
        Me.Text1.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(363, 7)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(117, 12)
        Me.Text1.TabIndex = 2
        Me.Text1.Text = "Mimic Disconnected"
        Me.Text1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuCalteLio, Me.MenuTools, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReceiveFile, Me.mnuDisplayFile, Me.Bar0, Me.mnuSendText, Me.mnuEmbossFile, Me.Bar1, Me.mnuChatMode, Me.mnuUpgradeMB, Me.Bar2, Me.mnuSaveScreen, Me.mnuClearScreen, Me.Bar3, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuReceiveFile
        '
        Me.mnuReceiveFile.Enabled = False
        Me.mnuReceiveFile.Index = 0
        Me.mnuReceiveFile.Text = "&Receive and Save File from MB..."
        '
        'mnuDisplayFile
        '
        Me.mnuDisplayFile.Enabled = False
        Me.mnuDisplayFile.Index = 1
        Me.mnuDisplayFile.Text = "&Display File from MB..."
        '
        'Bar0
        '
        Me.Bar0.Index = 2
        Me.Bar0.Text = "-"
        '
        'mnuSendText
        '
        Me.mnuSendText.Enabled = False
        Me.mnuSendText.Index = 3
        Me.mnuSendText.Text = "&Send Text File to MB..."
        '
        'mnuEmbossFile
        '
        Me.mnuEmbossFile.Enabled = False
        Me.mnuEmbossFile.Index = 4
        Me.mnuEmbossFile.Text = "&Emboss File on MB..."
        '
        'Bar1
        '
        Me.Bar1.Index = 5
        Me.Bar1.Text = "-"
        '
        'mnuChatMode
        '
        Me.mnuChatMode.Enabled = False
        Me.mnuChatMode.Index = 6
        Me.mnuChatMode.Text = "Chat &Mode"
        '
        'mnuUpgradeMB
        '
        Me.mnuUpgradeMB.Enabled = False
        Me.mnuUpgradeMB.Index = 7
        Me.mnuUpgradeMB.Text = "&Upgrade MB Software..."
        '
        'Bar2
        '
        Me.Bar2.Index = 8
        Me.Bar2.Text = "-"
        '
        'mnuSaveScreen
        '
        Me.mnuSaveScreen.Enabled = False
        Me.mnuSaveScreen.Index = 9
        Me.mnuSaveScreen.Text = "S&ave Display to File..."
        '
        'mnuClearScreen
        '
        Me.mnuClearScreen.Enabled = False
        Me.mnuClearScreen.Index = 10
        Me.mnuClearScreen.Text = "&Clear Screen..."
        '
        'Bar3
        '
        Me.Bar3.Index = 11
        Me.Bar3.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 12
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuCalteLio
        '
        Me.mnuCalteLio.Index = 1
        Me.mnuCalteLio.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMBConnect, Me.mnuMBDisconnect, Me.mnuMimicConnect, Me.mnuMimicDisconnect, Me.mnuMBMemory, Me.Bar4, Me.mnuPortSettings})
        Me.mnuCalteLio.Text = "&Device"
        '
        'mnuMBConnect
        '
        Me.mnuMBConnect.Index = 0
        Me.mnuMBConnect.Text = "&MB Connect..."
        '
        'mnuMBDisconnect
        '
        Me.mnuMBDisconnect.Enabled = False
        Me.mnuMBDisconnect.Index = 1
        Me.mnuMBDisconnect.Text = "M&B Disconnect..."
        '
        'mnuMimicConnect
        '
        Me.mnuMimicConnect.Index = 2
        Me.mnuMimicConnect.Text = "Mimic C&onnect"
        '
        'mnuMimicDisconnect
        '
        Me.mnuMimicDisconnect.Enabled = False
        Me.mnuMimicDisconnect.Index = 3
        Me.mnuMimicDisconnect.Text = "Mimic Di&sconnect"
        '
        'mnuMBMemory
        '
        Me.mnuMBMemory.Enabled = False
        Me.mnuMBMemory.Index = 4
        Me.mnuMBMemory.Text = "MB M&emory Management"
        '
        'Bar4
        '
        Me.Bar4.Index = 5
        Me.Bar4.Text = "-"
        Me.Bar4.Visible = False
        '
        'mnuPortSettings
        '
        Me.mnuPortSettings.Index = 6
        Me.mnuPortSettings.Text = "Communication Port Settings"
        Me.mnuPortSettings.Visible = False
        '
        'MenuTools
        '
        Me.MenuTools.Index = 2
        Me.MenuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuLanguage, Me.MenuItemFonts})
        Me.MenuTools.Text = "Tools"
        '
        'MenuLanguage
        '
        Me.MenuLanguage.Index = 0
        Me.MenuLanguage.Text = "Interface Language"
        '
        'MenuItemFonts
        '
        Me.MenuItemFonts.Index = 1
        Me.MenuItemFonts.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSelectFont})
        Me.MenuItemFonts.Text = "Fonts"
        '
        'MenuSelectFont
        '
        Me.MenuSelectFont.Index = 0
        Me.MenuSelectFont.Text = "Select..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpAbout, Me.mnuHelpTopics})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 0
        Me.mnuHelpAbout.Text = "&About..."
        '
        'mnuHelpTopics
        '
        Me.mnuHelpTopics.Index = 1
        Me.mnuHelpTopics.Text = "Help &Topics"
        '
        'txtTerm
        '
        Me.txtTerm.AutoSize = True
        Me.txtTerm.BackColor = System.Drawing.SystemColors.Window
        Me.txtTerm.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTerm.Location = New System.Drawing.Point(226, 256)
        Me.txtTerm.Name = "txtTerm"
        Me.txtTerm.ReadOnly = True
        Me.txtTerm.Size = New System.Drawing.Size(144, 75)
        Me.txtTerm.TabIndex = 14
        Me.txtTerm.Text = ""
        '
        'sbrStatus
        '
        Me.sbrStatus.Location = New System.Drawing.Point(0, 516)
        Me.sbrStatus.Name = "sbrStatus"
        Me.sbrStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Status, Me.Settings, Me.ConnectTime})
        Me.sbrStatus.ShowPanels = True
        Me.sbrStatus.Size = New System.Drawing.Size(692, 18)
        Me.sbrStatus.TabIndex = 15
        Me.sbrStatus.Text = "StatusBar1"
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
        Me.Settings.Width = 555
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
        Me.Controls.Add(Me.sbrStatus)
        Me.Controls.Add(Me.Text0)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.txtTerm)
        Me.Controls.Add(Me.tbrToolbar)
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
        Me.tbrToolbar.ResumeLayout(False)
        Me._Frame1_0.ResumeLayout(False)
        Me._Frame1_1.ResumeLayout(False)
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgConnected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgNotConnected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Status, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Settings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConnectTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Public Shared Property DefInstance() As frmTerminal
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmTerminal()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmTerminal)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region 
End Class
