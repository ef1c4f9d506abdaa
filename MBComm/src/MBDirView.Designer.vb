Partial Friend Class MBDirView
#Region "Windows Form Designer generated code "
	Private Sub New()
		MyBase.New()
		If localInstance Is Nothing Then
			If InitializingInstance Then
				localInstance = Me
			Else
				Try
					If System.Reflection.Assembly.GetExecutingAssembly().EntryPoint.DeclaringType Is Me.GetType() Then
						localInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents FocusTimer As System.Windows.Forms.Timer
	Public WithEvents UndeleteButton As System.Windows.Forms.Button
	Public WithEvents DeleteAllButton As System.Windows.Forms.Button
	Public WithEvents DeleteButton As System.Windows.Forms.Button
	Public WithEvents DeviceMemoryField As System.Windows.Forms.TextBox
	Public WithEvents UndeleteLabel As System.Windows.Forms.Label
	Public WithEvents DeleteAllLabel As System.Windows.Forms.Label
	Public WithEvents DeleteSelectedLabel As System.Windows.Forms.Label
	Public WithEvents FreeMemoryLabel As System.Windows.Forms.Label
	Public WithEvents MemoryBox As System.Windows.Forms.GroupBox
	Public WithEvents ExitButton As System.Windows.Forms.Button
	Public WithEvents ConfirmButton As System.Windows.Forms.Button
	Public WithEvents FilenameField As System.Windows.Forms.TextBox
	Public WithEvents SelectedFileLabel As System.Windows.Forms.Label
	Public WithEvents SelectedFileBox As System.Windows.Forms.GroupBox
	Public WithEvents SizeLabel As System.Windows.Forms.Label
	Public WithEvents FilesLabel As System.Windows.Forms.Label
	Public WithEvents DeviceFileListWindow As System.Windows.Forms.GroupBox
	Friend WithEvents EncodingBox As System.Windows.Forms.GroupBox
	Friend WithEvents EncodingsSelection As System.Windows.Forms.ComboBox
	Friend WithEvents TranslationBox As System.Windows.Forms.GroupBox
	Friend WithEvents SwitchTranslationCheckbox As System.Windows.Forms.CheckBox
    Private WithEvents DeviceFilesList As System.Windows.Forms.ListBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MBDirView))
        ToolTip1 = New ToolTip(components)
        FocusTimer = New Timer(components)
        MemoryBox = New GroupBox()
        UndeleteButton = New Button()
        DeleteAllButton = New Button()
        DeleteButton = New Button()
        DeviceMemoryField = New TextBox()
        UndeleteLabel = New Label()
        DeleteAllLabel = New Label()
        DeleteSelectedLabel = New Label()
        FreeMemoryLabel = New Label()
        SelectedFileBox = New GroupBox()
        ExitButton = New Button()
        ConfirmButton = New Button()
        FilenameField = New TextBox()
        SelectedFileLabel = New Label()
        DeviceFileListWindow = New GroupBox()
        DeviceFilesList = New ListBox()
        SizeLabel = New Label()
        FilesLabel = New Label()
        EncodingBox = New GroupBox()
        EncodingsSelection = New ComboBox()
        TranslationBox = New GroupBox()
        SwitchTranslationCheckbox = New CheckBox()
        MemoryBox.SuspendLayout()
        SelectedFileBox.SuspendLayout()
        DeviceFileListWindow.SuspendLayout()
        EncodingBox.SuspendLayout()
        TranslationBox.SuspendLayout()
        SuspendLayout()
        ' 
        ' FocusTimer
        ' 
        FocusTimer.Interval = 50
        ' 
        ' MemoryBox
        ' 
        MemoryBox.BackColor = SystemColors.Control
        MemoryBox.Controls.Add(UndeleteButton)
        MemoryBox.Controls.Add(DeleteAllButton)
        MemoryBox.Controls.Add(DeleteButton)
        MemoryBox.Controls.Add(DeviceMemoryField)
        MemoryBox.Controls.Add(UndeleteLabel)
        MemoryBox.Controls.Add(DeleteAllLabel)
        MemoryBox.Controls.Add(DeleteSelectedLabel)
        MemoryBox.Controls.Add(FreeMemoryLabel)
        MemoryBox.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        MemoryBox.ForeColor = SystemColors.ControlText
        MemoryBox.Location = New Point(283, 9)
        MemoryBox.Name = "Frame2"
        MemoryBox.RightToLeft = RightToLeft.No
        MemoryBox.Size = New Size(169, 236)
        MemoryBox.TabIndex = 8
        MemoryBox.TabStop = False
        ' 
        ' UndeleteButton
        ' 
        UndeleteButton.BackColor = SystemColors.Control
        UndeleteButton.Cursor = Cursors.Default
        UndeleteButton.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        UndeleteButton.ForeColor = SystemColors.ControlText
        UndeleteButton.Location = New Point(42, 199)
        UndeleteButton.Name = "UndeleteButton"
        UndeleteButton.RightToLeft = RightToLeft.No
        UndeleteButton.Size = New Size(91, 28)
        UndeleteButton.TabIndex = 16
        UndeleteButton.Text = "&Undelete"
        UndeleteButton.UseVisualStyleBackColor = False
        ' 
        ' DeleteAllButton
        ' 
        DeleteAllButton.BackColor = SystemColors.Control
        DeleteAllButton.Cursor = Cursors.Default
        DeleteAllButton.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DeleteAllButton.ForeColor = SystemColors.ControlText
        DeleteAllButton.Location = New Point(42, 147)
        DeleteAllButton.Name = "DeleteAllButton"
        DeleteAllButton.RightToLeft = RightToLeft.No
        DeleteAllButton.Size = New Size(91, 28)
        DeleteAllButton.TabIndex = 14
        DeleteAllButton.Text = "Delete &All"
        DeleteAllButton.UseVisualStyleBackColor = False
        ' 
        ' DeleteButton
        ' 
        DeleteButton.BackColor = SystemColors.Control
        DeleteButton.Cursor = Cursors.Default
        DeleteButton.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DeleteButton.ForeColor = SystemColors.ControlText
        DeleteButton.Location = New Point(40, 98)
        DeleteButton.Name = "DeleteButton"
        DeleteButton.RightToLeft = RightToLeft.No
        DeleteButton.Size = New Size(93, 27)
        DeleteButton.TabIndex = 12
        DeleteButton.Text = "&Delete"
        DeleteButton.UseVisualStyleBackColor = False
        ' 
        ' DeviceMemoryField
        ' 
        DeviceMemoryField.AcceptsReturn = True
        DeviceMemoryField.BackColor = SystemColors.Menu
        DeviceMemoryField.Cursor = Cursors.IBeam
        DeviceMemoryField.Font = New Font("Times New Roman", 14.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DeviceMemoryField.ForeColor = SystemColors.WindowText
        DeviceMemoryField.Location = New Point(42, 43)
        DeviceMemoryField.MaxLength = 0
        DeviceMemoryField.Name = "DeviceMemoryField"
        DeviceMemoryField.RightToLeft = RightToLeft.No
        DeviceMemoryField.Size = New Size(85, 29)
        DeviceMemoryField.TabIndex = 10
        DeviceMemoryField.Text = "Text2"
        ' 
        ' UndeleteLabel
        ' 
        UndeleteLabel.BackColor = SystemColors.Control
        UndeleteLabel.Cursor = Cursors.Default
        UndeleteLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        UndeleteLabel.ForeColor = SystemColors.ControlText
        UndeleteLabel.Location = New Point(8, 182)
        UndeleteLabel.Name = "UndeleteLabel"
        UndeleteLabel.RightToLeft = RightToLeft.No
        UndeleteLabel.Size = New Size(152, 19)
        UndeleteLabel.TabIndex = 15
        UndeleteLabel.Text = "Undelete File:"
        ' 
        ' DeleteAllLabel
        ' 
        DeleteAllLabel.BackColor = SystemColors.Control
        DeleteAllLabel.Cursor = Cursors.Default
        DeleteAllLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DeleteAllLabel.ForeColor = SystemColors.ControlText
        DeleteAllLabel.Location = New Point(8, 130)
        DeleteAllLabel.Name = "DeleteAllLabel"
        DeleteAllLabel.RightToLeft = RightToLeft.No
        DeleteAllLabel.Size = New Size(152, 19)
        DeleteAllLabel.TabIndex = 13
        DeleteAllLabel.Text = "Delete All Files:"
        ' 
        ' DeleteSelectedLabel
        ' 
        DeleteSelectedLabel.BackColor = SystemColors.Control
        DeleteSelectedLabel.Cursor = Cursors.Default
        DeleteSelectedLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DeleteSelectedLabel.ForeColor = SystemColors.ControlText
        DeleteSelectedLabel.Location = New Point(8, 78)
        DeleteSelectedLabel.Name = "DeleteSelectedLabel"
        DeleteSelectedLabel.RightToLeft = RightToLeft.No
        DeleteSelectedLabel.Size = New Size(152, 19)
        DeleteSelectedLabel.TabIndex = 11
        DeleteSelectedLabel.Text = "Delete Selected File:"
        ' 
        ' FreeMemoryLabel
        ' 
        FreeMemoryLabel.BackColor = SystemColors.Control
        FreeMemoryLabel.Cursor = Cursors.Default
        FreeMemoryLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FreeMemoryLabel.ForeColor = SystemColors.ControlText
        FreeMemoryLabel.Location = New Point(8, 26)
        FreeMemoryLabel.Name = "FreeMemoryLabel"
        FreeMemoryLabel.RightToLeft = RightToLeft.No
        FreeMemoryLabel.Size = New Size(152, 19)
        FreeMemoryLabel.TabIndex = 9
        FreeMemoryLabel.Text = "&Memory Free(Byte):"
        ' 
        ' SelectedFileBox
        ' 
        SelectedFileBox.BackColor = SystemColors.Control
        SelectedFileBox.Controls.Add(ExitButton)
        SelectedFileBox.Controls.Add(ConfirmButton)
        SelectedFileBox.Controls.Add(FilenameField)
        SelectedFileBox.Controls.Add(SelectedFileLabel)
        SelectedFileBox.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        SelectedFileBox.ForeColor = SystemColors.ControlText
        SelectedFileBox.Location = New Point(8, 243)
        SelectedFileBox.Name = "Frame3"
        SelectedFileBox.RightToLeft = RightToLeft.No
        SelectedFileBox.Size = New Size(444, 80)
        SelectedFileBox.TabIndex = 3
        SelectedFileBox.TabStop = False
        ' 
        ' ExitButton
        ' 
        ExitButton.BackColor = SystemColors.Control
        ExitButton.Cursor = Cursors.Default
        ExitButton.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ExitButton.ForeColor = SystemColors.ControlText
        ExitButton.Location = New Point(350, 26)
        ExitButton.Name = "ExitButton"
        ExitButton.RightToLeft = RightToLeft.No
        ExitButton.Size = New Size(85, 37)
        ExitButton.TabIndex = 7
        ExitButton.Text = "E&xit"
        ExitButton.UseVisualStyleBackColor = False
        ' 
        ' ConfirmButton
        ' 
        ConfirmButton.BackColor = SystemColors.Control
        ConfirmButton.Cursor = Cursors.Default
        ConfirmButton.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ConfirmButton.ForeColor = SystemColors.ControlText
        ConfirmButton.Location = New Point(260, 26)
        ConfirmButton.Name = "ConfirmButton"
        ConfirmButton.RightToLeft = RightToLeft.No
        ConfirmButton.Size = New Size(85, 37)
        ConfirmButton.TabIndex = 6
        ConfirmButton.Text = "&Open"
        ConfirmButton.UseVisualStyleBackColor = False
        ' 
        ' FilenameField
        ' 
        FilenameField.AcceptsReturn = True
        FilenameField.BackColor = SystemColors.Window
        FilenameField.Cursor = Cursors.IBeam
        FilenameField.Font = New Font("Times New Roman", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FilenameField.ForeColor = SystemColors.WindowText
        FilenameField.Location = New Point(8, 35)
        FilenameField.MaxLength = 0
        FilenameField.Name = "FilenameField"
        FilenameField.RightToLeft = RightToLeft.No
        FilenameField.Size = New Size(244, 22)
        FilenameField.TabIndex = 5
        ' 
        ' SelectedFileLabel
        ' 
        SelectedFileLabel.BackColor = SystemColors.Control
        SelectedFileLabel.Cursor = Cursors.Default
        SelectedFileLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        SelectedFileLabel.ForeColor = SystemColors.ControlText
        SelectedFileLabel.Location = New Point(17, 17)
        SelectedFileLabel.Name = "SelectedFileLabel"
        SelectedFileLabel.RightToLeft = RightToLeft.No
        SelectedFileLabel.Size = New Size(110, 20)
        SelectedFileLabel.TabIndex = 4
        SelectedFileLabel.Text = "File Selec&ted:"
        ' 
        ' DeviceFileListWindow
        ' 
        DeviceFileListWindow.BackColor = SystemColors.Control
        DeviceFileListWindow.Controls.Add(DeviceFilesList)
        DeviceFileListWindow.Controls.Add(SizeLabel)
        DeviceFileListWindow.Controls.Add(FilesLabel)
        DeviceFileListWindow.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DeviceFileListWindow.ForeColor = SystemColors.ControlText
        DeviceFileListWindow.Location = New Point(8, 9)
        DeviceFileListWindow.Name = "DeviceFileListWindow"
        DeviceFileListWindow.RightToLeft = RightToLeft.No
        DeviceFileListWindow.Size = New Size(269, 236)
        DeviceFileListWindow.TabIndex = 0
        DeviceFileListWindow.TabStop = False
        DeviceFileListWindow.Text = "MB Directory List"
        ' 
        ' DeviceFilesList
        ' 
        DeviceFilesList.BackColor = SystemColors.Window
        DeviceFilesList.Cursor = Cursors.Default
        DeviceFilesList.Font = New Font("Courier New", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        DeviceFilesList.ForeColor = SystemColors.WindowText
        DeviceFilesList.ItemHeight = 16
        DeviceFilesList.Location = New Point(8, 43)
        DeviceFilesList.Name = "DeviceFilesList"
        DeviceFilesList.RightToLeft = RightToLeft.No
        DeviceFilesList.ScrollAlwaysVisible = True
        DeviceFilesList.Size = New Size(252, 148)
        DeviceFilesList.TabIndex = 2
        ' 
        ' SizeLabel
        ' 
        SizeLabel.BackColor = SystemColors.Control
        SizeLabel.Cursor = Cursors.Default
        SizeLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        SizeLabel.ForeColor = SystemColors.ControlText
        SizeLabel.Location = New Point(193, 26)
        SizeLabel.Name = "SizeLabel"
        SizeLabel.RightToLeft = RightToLeft.No
        SizeLabel.Size = New Size(52, 19)
        SizeLabel.TabIndex = 17
        SizeLabel.Text = "Size"
        ' 
        ' FilesLabel
        ' 
        FilesLabel.BackColor = SystemColors.Control
        FilesLabel.Cursor = Cursors.Default
        FilesLabel.Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FilesLabel.ForeColor = SystemColors.ControlText
        FilesLabel.Location = New Point(17, 26)
        FilesLabel.Name = "FilesLabel"
        FilesLabel.RightToLeft = RightToLeft.No
        FilesLabel.Size = New Size(85, 19)
        FilesLabel.TabIndex = 1
        FilesLabel.Text = "&Files:"
        ' 
        ' EncodingBox
        ' 
        EncodingBox.Controls.Add(EncodingsSelection)
        EncodingBox.Location = New Point(8, 337)
        EncodingBox.Name = "GroupBox1"
        EncodingBox.Size = New Size(444, 49)
        EncodingBox.TabIndex = 9
        EncodingBox.TabStop = False
        EncodingBox.Text = "Encoding"
        ' 
        ' EncodingsSelection
        ' 
        EncodingsSelection.DropDownWidth = 666
        EncodingsSelection.FormattingEnabled = True
        EncodingsSelection.Location = New Point(8, 14)
        EncodingsSelection.Name = "EncodingsSelection"
        EncodingsSelection.Size = New Size(427, 22)
        EncodingsSelection.TabIndex = 0
        ' 
        ' TranslationBox
        ' 
        TranslationBox.Controls.Add(SwitchTranslationCheckbox)
        TranslationBox.Location = New Point(8, 392)
        TranslationBox.Name = "GroupBox2"
        TranslationBox.Size = New Size(444, 43)
        TranslationBox.TabIndex = 10
        TranslationBox.TabStop = False
        TranslationBox.Text = "Translation"
        ' 
        ' SwitchTranslationCheckbox
        ' 
        SwitchTranslationCheckbox.AutoSize = True
        SwitchTranslationCheckbox.Location = New Point(8, 19)
        SwitchTranslationCheckbox.Name = "SwitchTranslationCheckbox"
        SwitchTranslationCheckbox.Size = New Size(227, 18)
        SwitchTranslationCheckbox.TabIndex = 0
        SwitchTranslationCheckbox.Text = "Switch translation during file transmission"
        SwitchTranslationCheckbox.UseVisualStyleBackColor = True
        ' 
        ' MBDirView
        ' 
        AutoScaleBaseSize = New Size(5, 13)
        BackColor = SystemColors.Control
        ClientSize = New Size(552, 447)
        Controls.Add(TranslationBox)
        Controls.Add(EncodingBox)
        Controls.Add(MemoryBox)
        Controls.Add(SelectedFileBox)
        Controls.Add(DeviceFileListWindow)
        Cursor = Cursors.Default
        Font = New Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        FormBorderStyle = FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Location = New Point(4, 28)
        MaximizeBox = False
        MinimizeBox = False
        Name = "MBDirView"
        RightToLeft = RightToLeft.No
        StartPosition = FormStartPosition.Manual
        Text = "MB Memory Management"
        MemoryBox.ResumeLayout(False)
        MemoryBox.PerformLayout()
        SelectedFileBox.ResumeLayout(False)
        SelectedFileBox.PerformLayout()
        DeviceFileListWindow.ResumeLayout(False)
        EncodingBox.ResumeLayout(False)
        TranslationBox.ResumeLayout(False)
        TranslationBox.PerformLayout()
        ResumeLayout(False)

    End Sub
#End Region
End Class
