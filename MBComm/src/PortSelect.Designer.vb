Partial Class PortSelect
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(Disposing As Boolean)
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
	Public WithEvents SettingsButton As System.Windows.Forms.Button
	Public WithEvents CancellButton As System.Windows.Forms.Button
	Public WithEvents ConfirmButton As System.Windows.Forms.Button
	Public WithEvents PortSelectionCombo As System.Windows.Forms.ComboBox
	Public WithEvents SelectLabel As System.Windows.Forms.Label
	Public WithEvents PortNumberWindow As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PortSelect))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.SettingsButton = New System.Windows.Forms.Button
		Me.CancellButton = New System.Windows.Forms.Button
		Me.ConfirmButton = New System.Windows.Forms.Button
		Me.PortNumberWindow = New System.Windows.Forms.GroupBox
		Me.PortSelectionCombo = New System.Windows.Forms.ComboBox
		Me.SelectLabel = New System.Windows.Forms.Label
		Me.PortNumberWindow.SuspendLayout()
		Me.SuspendLayout()
		Me.SettingsButton.BackColor = System.Drawing.SystemColors.Control
		Me.SettingsButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.SettingsButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SettingsButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SettingsButton.Location = New System.Drawing.Point(310, 78)
		Me.SettingsButton.Name = "buttonSettings"
		Me.SettingsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SettingsButton.Size = New System.Drawing.Size(77, 28)
		Me.SettingsButton.TabIndex = 5
		Me.SettingsButton.Text = "&Settings"
		Me.SettingsButton.UseVisualStyleBackColor = False
		Me.CancellButton.BackColor = System.Drawing.SystemColors.Control
		Me.CancellButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancellButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancellButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CancellButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancellButton.Location = New System.Drawing.Point(310, 43)
		Me.CancellButton.Name = "Command2"
		Me.CancellButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancellButton.Size = New System.Drawing.Size(77, 28)
		Me.CancellButton.TabIndex = 4
		Me.CancellButton.Text = "&Cancel"
		Me.CancellButton.UseVisualStyleBackColor = False
		Me.ConfirmButton.BackColor = System.Drawing.SystemColors.Control
		Me.ConfirmButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.ConfirmButton.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.ConfirmButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ConfirmButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ConfirmButton.Location = New System.Drawing.Point(310, 6)
		Me.ConfirmButton.Name = "Command1"
		Me.ConfirmButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ConfirmButton.Size = New System.Drawing.Size(77, 28)
		Me.ConfirmButton.TabIndex = 3
		Me.ConfirmButton.Text = "&OK"
		Me.ConfirmButton.UseVisualStyleBackColor = False
		Me.PortNumberWindow.BackColor = System.Drawing.SystemColors.Control
		Me.PortNumberWindow.Controls.Add(Me.PortSelectionCombo)
		Me.PortNumberWindow.Controls.Add(Me.SelectLabel)
		Me.PortNumberWindow.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PortNumberWindow.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PortNumberWindow.Location = New System.Drawing.Point(8, 6)
		Me.PortNumberWindow.Name = "Frame1"
		Me.PortNumberWindow.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PortNumberWindow.Size = New System.Drawing.Size(289, 100)
		Me.PortNumberWindow.TabIndex = 0
		Me.PortNumberWindow.TabStop = False
		Me.PortNumberWindow.Text = "Port Number"
		Me.PortSelectionCombo.BackColor = System.Drawing.SystemColors.Window
		Me.PortSelectionCombo.Cursor = System.Windows.Forms.Cursors.Default
		Me.PortSelectionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.PortSelectionCombo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.PortSelectionCombo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PortSelectionCombo.Items.AddRange(New Object(){"Com1", "Com2", "Com3", "Com4", "Com5", "Com6", "com7", "com8"})
		Me.PortSelectionCombo.Location = New System.Drawing.Point(54, 39)
		Me.PortSelectionCombo.Name = "Combo1"
		Me.PortSelectionCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PortSelectionCombo.Size = New System.Drawing.Size(217, 22)
		Me.PortSelectionCombo.TabIndex = 2
		Me.SelectLabel.BackColor = System.Drawing.SystemColors.Control
		Me.SelectLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.SelectLabel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SelectLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SelectLabel.Location = New System.Drawing.Point(6, 42)
		Me.SelectLabel.Name = "Label1"
		Me.SelectLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SelectLabel.Size = New System.Drawing.Size(76, 19)
		Me.SelectLabel.TabIndex = 1
		Me.SelectLabel.Text = "&Select:"
		Me.AcceptButton = Me.ConfirmButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CancellButton
		Me.ClientSize = New System.Drawing.Size(399, 117)
		Me.Controls.Add(Me.SettingsButton)
		Me.Controls.Add(Me.CancellButton)
		Me.Controls.Add(Me.ConfirmButton)
		Me.Controls.Add(Me.PortNumberWindow)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 28)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "PortSelect"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Select PC Comms Port"
		Me.PortNumberWindow.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
