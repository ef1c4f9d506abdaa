Partial Class frmPortProperty
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents cboSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents cboStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents cboParity As System.Windows.Forms.ComboBox
    Friend WithEvents cboDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents optFlow2 As System.Windows.Forms.RadioButton
    Friend WithEvents optFlow0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPortProperty))
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.cboSpeed = New System.Windows.Forms.ComboBox
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.cboStopBits = New System.Windows.Forms.ComboBox
    Me.Label3 = New System.Windows.Forms.Label
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.cboBuffer = New System.Windows.Forms.ComboBox
    Me.cboParity = New System.Windows.Forms.ComboBox
    Me.Label2 = New System.Windows.Forms.Label
    Me.cboDataBits = New System.Windows.Forms.ComboBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.GroupBox3 = New System.Windows.Forms.GroupBox
    Me.optFlow3 = New System.Windows.Forms.RadioButton
    Me.optFlow2 = New System.Windows.Forms.RadioButton
    Me.optFlow1 = New System.Windows.Forms.RadioButton
    Me.optFlow0 = New System.Windows.Forms.RadioButton
    Me.Button1 = New System.Windows.Forms.Button
    Me.Button2 = New System.Windows.Forms.Button
    Me.GroupBoxAdvanced = New System.Windows.Forms.GroupBox
    Me.CheckBoxSafeUSB = New System.Windows.Forms.CheckBox
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.GroupBoxAdvanced.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.cboSpeed)
    Me.GroupBox1.Location = New System.Drawing.Point(9, 11)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(200, 62)
    Me.GroupBox1.TabIndex = 0
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Communication Speed"
    '
    'cboSpeed
    '
    Me.cboSpeed.Items.AddRange(New Object() {"300", "600", "1200", "2400", "4800", "9600", "38400", "57600", "115200", "128000"})
    Me.cboSpeed.Location = New System.Drawing.Point(16, 28)
    Me.cboSpeed.Name = "cboSpeed"
    Me.cboSpeed.Size = New System.Drawing.Size(156, 21)
    Me.cboSpeed.TabIndex = 0
    Me.cboSpeed.Text = "cboSpeed"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.cboStopBits)
    Me.GroupBox2.Controls.Add(Me.Label3)
    Me.GroupBox2.Controls.Add(Me.cboParity)
    Me.GroupBox2.Controls.Add(Me.Label2)
    Me.GroupBox2.Controls.Add(Me.cboDataBits)
    Me.GroupBox2.Controls.Add(Me.Label1)
    Me.GroupBox2.Location = New System.Drawing.Point(9, 91)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(200, 143)
    Me.GroupBox2.TabIndex = 1
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Connection Preferences"
    '
    'cboStopBits
    '
    Me.cboStopBits.Items.AddRange(New Object() {"1", "1.5", "2"})
    Me.cboStopBits.Location = New System.Drawing.Point(92, 104)
    Me.cboStopBits.Name = "cboStopBits"
    Me.cboStopBits.Size = New System.Drawing.Size(80, 21)
    Me.cboStopBits.TabIndex = 5
    Me.cboStopBits.Text = "cboStopBits"
    '
    'Label3
    '
    Me.Label3.Location = New System.Drawing.Point(13, 111)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(74, 14)
    Me.Label3.TabIndex = 4
    Me.Label3.Text = "Stop Bits:"
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.cboBuffer)
    Me.GroupBox4.Location = New System.Drawing.Point(131, 10)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(120, 57)
    Me.GroupBox4.TabIndex = 5
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Buffer Size"
    Me.GroupBox4.Visible = False
    '
    'cboBuffer
    '
    Me.cboBuffer.Items.AddRange(New Object() {"16", "32", "64", "128", "192", "256"})
    Me.cboBuffer.Location = New System.Drawing.Point(22, 31)
    Me.cboBuffer.Name = "cboBuffer"
    Me.cboBuffer.Size = New System.Drawing.Size(60, 21)
    Me.cboBuffer.TabIndex = 0
    Me.cboBuffer.Text = "cboBuffer"
    '
    'cboParity
    '
    Me.cboParity.Location = New System.Drawing.Point(92, 69)
    Me.cboParity.Name = "cboParity"
    Me.cboParity.Size = New System.Drawing.Size(80, 21)
    Me.cboParity.TabIndex = 3
    Me.cboParity.Text = "cboParity"
    '
    'Label2
    '
    Me.Label2.Location = New System.Drawing.Point(13, 76)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(74, 14)
    Me.Label2.TabIndex = 2
    Me.Label2.Text = "Parity:"
    '
    'cboDataBits
    '
    Me.cboDataBits.Items.AddRange(New Object() {"4", "5", "6", "7", "8"})
    Me.cboDataBits.Location = New System.Drawing.Point(92, 35)
    Me.cboDataBits.Name = "cboDataBits"
    Me.cboDataBits.Size = New System.Drawing.Size(80, 21)
    Me.cboDataBits.TabIndex = 1
    Me.cboDataBits.Text = "cboDataBits"
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(13, 42)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(74, 13)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Data Bits:"
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.optFlow3)
    Me.GroupBox3.Controls.Add(Me.optFlow2)
    Me.GroupBox3.Controls.Add(Me.optFlow1)
    Me.GroupBox3.Controls.Add(Me.optFlow0)
    Me.GroupBox3.Location = New System.Drawing.Point(233, 11)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(200, 144)
    Me.GroupBox3.TabIndex = 2
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Flow Control"
    '
    'optFlow3
    '
    Me.optFlow3.AllowDrop = True
    Me.optFlow3.Location = New System.Drawing.Point(22, 106)
    Me.optFlow3.Name = "optFlow3"
    Me.optFlow3.Size = New System.Drawing.Size(120, 21)
    Me.optFlow3.TabIndex = 3
    Me.optFlow3.Text = "Xon/RTS"
    '
    'optFlow2
    '
    Me.optFlow2.AllowDrop = True
    Me.optFlow2.Location = New System.Drawing.Point(22, 80)
    Me.optFlow2.Name = "optFlow2"
    Me.optFlow2.Size = New System.Drawing.Size(120, 21)
    Me.optFlow2.TabIndex = 2
    Me.optFlow2.Text = "None"
    '
    'optFlow1
    '
    Me.optFlow1.AllowDrop = True
    Me.optFlow1.Location = New System.Drawing.Point(22, 54)
    Me.optFlow1.Name = "optFlow1"
    Me.optFlow1.Size = New System.Drawing.Size(120, 21)
    Me.optFlow1.TabIndex = 1
    Me.optFlow1.Text = "Xon/Xoff"
    '
    'optFlow0
    '
    Me.optFlow0.AllowDrop = True
    Me.optFlow0.Location = New System.Drawing.Point(22, 27)
    Me.optFlow0.Name = "optFlow0"
    Me.optFlow0.Size = New System.Drawing.Size(120, 21)
    Me.optFlow0.TabIndex = 0
    Me.optFlow0.Text = "Hardware"
    '
    'Button1
    '
    Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Button1.Location = New System.Drawing.Point(58, 252)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(146, 28)
    Me.Button1.TabIndex = 3
    Me.Button1.Text = "OK"
    '
    'Button2
    '
    Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Button2.Location = New System.Drawing.Point(235, 252)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(146, 28)
    Me.Button2.TabIndex = 4
    Me.Button2.Text = "Cancel"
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
    'frmPortProperty
    '
    Me.AcceptButton = Me.Button1
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.CancelButton = Me.Button2
    Me.ClientSize = New System.Drawing.Size(442, 293)
    Me.Controls.Add(Me.GroupBoxAdvanced)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.GroupBox4)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmPortProperty"
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "CommPort Properties"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox4.ResumeLayout(False)
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBoxAdvanced.ResumeLayout(False)
    Me.GroupBoxAdvanced.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
#End Region
End Class
