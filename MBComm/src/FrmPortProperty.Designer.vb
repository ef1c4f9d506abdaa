<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPortProperty
	Inherits System.Windows.Forms.Form

	Friend WithEvents BufferSizeBox As System.Windows.Forms.GroupBox
	Friend WithEvents CboBuffer As System.Windows.Forms.ComboBox
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
    Friend WithEvents GroupBoxAdvanced As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxSafeUSB As System.Windows.Forms.CheckBox

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPortProperty))
        Me.CommunicationSpeedBox = New System.Windows.Forms.GroupBox()
        Me.SpeedCombo = New System.Windows.Forms.ComboBox()
        Me.ConnectionPreferencesBox = New System.Windows.Forms.GroupBox()
        Me.StopBitsCombo = New System.Windows.Forms.ComboBox()
        Me.StopBitsLabel = New System.Windows.Forms.Label()
        Me.ParityCombo = New System.Windows.Forms.ComboBox()
        Me.ParityLabel = New System.Windows.Forms.Label()
        Me.DataBitsCombo = New System.Windows.Forms.ComboBox()
        Me.DataBitsLabel = New System.Windows.Forms.Label()
        Me.BufferSizeBox = New System.Windows.Forms.GroupBox()
        Me.CboBuffer = New System.Windows.Forms.ComboBox()
        Me.FlowControlBox = New System.Windows.Forms.GroupBox()
        Me.FlowOptionXonRts = New System.Windows.Forms.RadioButton()
        Me.FlowOptionNone = New System.Windows.Forms.RadioButton()
        Me.FlowOptionXonXoff = New System.Windows.Forms.RadioButton()
        Me.FlowOptionHardware = New System.Windows.Forms.RadioButton()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.CancellButton = New System.Windows.Forms.Button()
        Me.GroupBoxAdvanced = New System.Windows.Forms.GroupBox()
        Me.CheckBoxSafeUSB = New System.Windows.Forms.CheckBox()
        Me.CommunicationSpeedBox.SuspendLayout()
        Me.ConnectionPreferencesBox.SuspendLayout()
        Me.BufferSizeBox.SuspendLayout()
        Me.FlowControlBox.SuspendLayout()
        Me.GroupBoxAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'CommunicationSpeedBox
        '
        Me.CommunicationSpeedBox.Controls.Add(Me.SpeedCombo)
        Me.CommunicationSpeedBox.Location = New System.Drawing.Point(9, 11)
        Me.CommunicationSpeedBox.Name = "GroupBox1"
        Me.CommunicationSpeedBox.Size = New System.Drawing.Size(200, 62)
        Me.CommunicationSpeedBox.TabIndex = 0
        Me.CommunicationSpeedBox.TabStop = False
        Me.CommunicationSpeedBox.Text = "Communication Speed"
        '
        'SpeedCombo
        '
        Me.SpeedCombo.Items.AddRange(New Object() {"300", "600", "1200", "2400", "4800", "9600", "38400", "57600", "115200", "128000"})
        Me.SpeedCombo.Location = New System.Drawing.Point(16, 28)
        Me.SpeedCombo.Name = "cboSpeed"
        Me.SpeedCombo.Size = New System.Drawing.Size(156, 21)
        Me.SpeedCombo.TabIndex = 0
        Me.SpeedCombo.Text = "cboSpeed"
        '
        'ConnectionPreferencesBox
        '
        Me.ConnectionPreferencesBox.Controls.Add(Me.StopBitsCombo)
        Me.ConnectionPreferencesBox.Controls.Add(Me.StopBitsLabel)
        Me.ConnectionPreferencesBox.Controls.Add(Me.ParityCombo)
        Me.ConnectionPreferencesBox.Controls.Add(Me.ParityLabel)
        Me.ConnectionPreferencesBox.Controls.Add(Me.DataBitsCombo)
        Me.ConnectionPreferencesBox.Controls.Add(Me.DataBitsLabel)
        Me.ConnectionPreferencesBox.Location = New System.Drawing.Point(9, 91)
        Me.ConnectionPreferencesBox.Name = "GroupBox2"
        Me.ConnectionPreferencesBox.Size = New System.Drawing.Size(200, 143)
        Me.ConnectionPreferencesBox.TabIndex = 1
        Me.ConnectionPreferencesBox.TabStop = False
        Me.ConnectionPreferencesBox.Text = "Connection Preferences"
        '
        'StopBitsCombo
        '
        Me.StopBitsCombo.Items.AddRange(New Object() {"1", "1.5", "2"})
        Me.StopBitsCombo.Location = New System.Drawing.Point(92, 104)
        Me.StopBitsCombo.Name = "cboStopBits"
        Me.StopBitsCombo.Size = New System.Drawing.Size(80, 21)
        Me.StopBitsCombo.TabIndex = 5
        Me.StopBitsCombo.Text = "cboStopBits"
        '
        'StopBitsLabel
        '
        Me.StopBitsLabel.Location = New System.Drawing.Point(13, 111)
        Me.StopBitsLabel.Name = "Label3"
        Me.StopBitsLabel.Size = New System.Drawing.Size(74, 14)
        Me.StopBitsLabel.TabIndex = 4
        Me.StopBitsLabel.Text = "Stop Bits:"
        '
        'ParityCombo
        '
        Me.ParityCombo.Location = New System.Drawing.Point(92, 69)
        Me.ParityCombo.Name = "cboParity"
        Me.ParityCombo.Size = New System.Drawing.Size(80, 21)
        Me.ParityCombo.TabIndex = 3
        Me.ParityCombo.Text = "cboParity"
        '
        'ParityLabel
        '
        Me.ParityLabel.Location = New System.Drawing.Point(13, 76)
        Me.ParityLabel.Name = "Label2"
        Me.ParityLabel.Size = New System.Drawing.Size(74, 14)
        Me.ParityLabel.TabIndex = 2
        Me.ParityLabel.Text = "Parity:"
        '
        'DataBitsCombo
        '
        Me.DataBitsCombo.Items.AddRange(New Object() {"4", "5", "6", "7", "8"})
        Me.DataBitsCombo.Location = New System.Drawing.Point(92, 35)
        Me.DataBitsCombo.Name = "cboDataBits"
        Me.DataBitsCombo.Size = New System.Drawing.Size(80, 21)
        Me.DataBitsCombo.TabIndex = 1
        Me.DataBitsCombo.Text = "cboDataBits"
        '
        'DataBitsLabel
        '
        Me.DataBitsLabel.Location = New System.Drawing.Point(13, 42)
        Me.DataBitsLabel.Name = "Label1"
        Me.DataBitsLabel.Size = New System.Drawing.Size(74, 13)
        Me.DataBitsLabel.TabIndex = 0
        Me.DataBitsLabel.Text = "Data Bits:"
        '
        'BufferSizeBox
        '
        Me.BufferSizeBox.Controls.Add(Me.CboBuffer)
        Me.BufferSizeBox.Location = New System.Drawing.Point(131, 10)
        Me.BufferSizeBox.Name = "GroupBox4"
        Me.BufferSizeBox.Size = New System.Drawing.Size(120, 57)
        Me.BufferSizeBox.TabIndex = 5
        Me.BufferSizeBox.TabStop = False
        Me.BufferSizeBox.Text = "Buffer Size"
        Me.BufferSizeBox.Visible = False
        '
        'CboBuffer
        '
        Me.CboBuffer.Items.AddRange(New Object() {"16", "32", "64", "128", "192", "256"})
        Me.CboBuffer.Location = New System.Drawing.Point(22, 31)
        Me.CboBuffer.Name = "CboBuffer"
        Me.CboBuffer.Size = New System.Drawing.Size(60, 21)
        Me.CboBuffer.TabIndex = 0
        Me.CboBuffer.Text = "cboBuffer"
        '
        'FlowControlBox
        '
        Me.FlowControlBox.Controls.Add(Me.FlowOptionXonRts)
        Me.FlowControlBox.Controls.Add(Me.FlowOptionNone)
        Me.FlowControlBox.Controls.Add(Me.FlowOptionXonXoff)
        Me.FlowControlBox.Controls.Add(Me.FlowOptionHardware)
        Me.FlowControlBox.Location = New System.Drawing.Point(233, 11)
        Me.FlowControlBox.Name = "GroupBox3"
        Me.FlowControlBox.Size = New System.Drawing.Size(200, 144)
        Me.FlowControlBox.TabIndex = 2
        Me.FlowControlBox.TabStop = False
        Me.FlowControlBox.Text = "Flow Control"
        '
        'FlowOptionXonRts
        '
        Me.FlowOptionXonRts.AllowDrop = True
        Me.FlowOptionXonRts.Location = New System.Drawing.Point(22, 106)
        Me.FlowOptionXonRts.Name = "optFlow3"
        Me.FlowOptionXonRts.Size = New System.Drawing.Size(120, 21)
        Me.FlowOptionXonRts.TabIndex = 3
        Me.FlowOptionXonRts.Text = "Xon/RTS"
        '
        'FlowOptionNone
        '
        Me.FlowOptionNone.AllowDrop = True
        Me.FlowOptionNone.Location = New System.Drawing.Point(22, 80)
        Me.FlowOptionNone.Name = "optFlow2"
        Me.FlowOptionNone.Size = New System.Drawing.Size(120, 21)
        Me.FlowOptionNone.TabIndex = 2
        Me.FlowOptionNone.Text = "None"
        '
        'FlowOptionXonXoff
        '
        Me.FlowOptionXonXoff.AllowDrop = True
        Me.FlowOptionXonXoff.Location = New System.Drawing.Point(22, 54)
        Me.FlowOptionXonXoff.Name = "optFlow1"
        Me.FlowOptionXonXoff.Size = New System.Drawing.Size(120, 21)
        Me.FlowOptionXonXoff.TabIndex = 1
        Me.FlowOptionXonXoff.Text = "Xon/Xoff"
        '
        'FlowOptionHardware
        '
        Me.FlowOptionHardware.AllowDrop = True
        Me.FlowOptionHardware.Location = New System.Drawing.Point(22, 27)
        Me.FlowOptionHardware.Name = "optFlow0"
        Me.FlowOptionHardware.Size = New System.Drawing.Size(120, 21)
        Me.FlowOptionHardware.TabIndex = 0
        Me.FlowOptionHardware.Text = "Hardware"
        '
        'ConfirmButton
        '
        Me.ConfirmButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ConfirmButton.Location = New System.Drawing.Point(58, 252)
        Me.ConfirmButton.Name = "Button1"
        Me.ConfirmButton.Size = New System.Drawing.Size(146, 28)
        Me.ConfirmButton.TabIndex = 3
        Me.ConfirmButton.Text = "OK"
        '
        'CancellButton
        '
        Me.CancellButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancellButton.Location = New System.Drawing.Point(235, 252)
        Me.CancellButton.Name = "Button2"
        Me.CancellButton.Size = New System.Drawing.Size(146, 28)
        Me.CancellButton.TabIndex = 4
        Me.CancellButton.Text = "Cancel"
        '
        'GroupBoxAdvanced
        '
        Me.GroupBoxAdvanced.Controls.Add(Me.CheckBoxSafeUSB)
        Me.GroupBoxAdvanced.Location = New System.Drawing.Point(233, 167)
        Me.GroupBoxAdvanced.Name = "GroupBoxAdvanced"
        Me.GroupBoxAdvanced.Size = New System.Drawing.Size(200, 67)
        Me.GroupBoxAdvanced.TabIndex = 6
        Me.GroupBoxAdvanced.TabStop = False
        Me.GroupBoxAdvanced.Text = "Advanced"
        '
        'CheckBoxSafeUSB
        '
        Me.CheckBoxSafeUSB.AutoSize = True
        Me.CheckBoxSafeUSB.Location = New System.Drawing.Point(22, 29)
        Me.CheckBoxSafeUSB.Name = "CheckBoxSafeUSB"
        Me.CheckBoxSafeUSB.Size = New System.Drawing.Size(111, 17)
        Me.CheckBoxSafeUSB.TabIndex = 0
        Me.CheckBoxSafeUSB.Text = "Safe USB transfer"
        Me.CheckBoxSafeUSB.UseVisualStyleBackColor = True
        '
        'FrmPortProperty
        '
        Me.AcceptButton = Me.ConfirmButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CancellButton
        Me.ClientSize = New System.Drawing.Size(442, 293)
        Me.Controls.Add(Me.GroupBoxAdvanced)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.CancellButton)
        Me.Controls.Add(Me.BufferSizeBox)
        Me.Controls.Add(Me.FlowControlBox)
        Me.Controls.Add(Me.ConnectionPreferencesBox)
        Me.Controls.Add(Me.CommunicationSpeedBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPortProperty"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CommPort Properties"
        Me.CommunicationSpeedBox.ResumeLayout(False)
        Me.ConnectionPreferencesBox.ResumeLayout(False)
        Me.BufferSizeBox.ResumeLayout(False)
        Me.FlowControlBox.ResumeLayout(False)
        Me.GroupBoxAdvanced.ResumeLayout(False)
        Me.GroupBoxAdvanced.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents CommunicationSpeedBox As System.Windows.Forms.GroupBox
	Friend WithEvents ConnectionPreferencesBox As System.Windows.Forms.GroupBox
	Friend WithEvents DataBitsLabel As System.Windows.Forms.Label
	Friend WithEvents ParityLabel As System.Windows.Forms.Label
	Friend WithEvents StopBitsLabel As System.Windows.Forms.Label
	Friend WithEvents FlowControlBox As System.Windows.Forms.GroupBox
	Friend WithEvents ConfirmButton As System.Windows.Forms.Button
	Friend WithEvents CancellButton As System.Windows.Forms.Button
	Friend WithEvents SpeedCombo As System.Windows.Forms.ComboBox
	Friend WithEvents StopBitsCombo As System.Windows.Forms.ComboBox
	Friend WithEvents ParityCombo As System.Windows.Forms.ComboBox
	Friend WithEvents DataBitsCombo As System.Windows.Forms.ComboBox
	Friend WithEvents FlowOptionXonRts As System.Windows.Forms.RadioButton
	Friend WithEvents FlowOptionNone As System.Windows.Forms.RadioButton
	Friend WithEvents FlowOptionXonXoff As System.Windows.Forms.RadioButton
	Friend WithEvents FlowOptionHardware As System.Windows.Forms.RadioButton
End Class
