<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LineSpace
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    Public WithEvents CancellButton As System.Windows.Forms.Button
    Public WithEvents ConfirmButton As System.Windows.Forms.Button
    Friend WithEvents SerialNumberLabel As System.Windows.Forms.Label
    Friend WithEvents SerialNumberBox As System.Windows.Forms.TextBox
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents VersionBox As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LineSpace))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.CancellButton = New System.Windows.Forms.Button
        Me.ConfirmButton = New System.Windows.Forms.Button
        Me.SerialNumberLabel = New System.Windows.Forms.Label
        Me.SerialNumberBox = New System.Windows.Forms.TextBox
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.VersionBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'CancellButton
        '
        Me.CancellButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancellButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancellButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancellButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancellButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancellButton.Location = New System.Drawing.Point(187, 84)
        Me.CancellButton.Name = "Command2"
        Me.CancellButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancellButton.Size = New System.Drawing.Size(73, 28)
        Me.CancellButton.TabIndex = 2
        Me.CancellButton.Text = "&Cancel"
        Me.CancellButton.UseVisualStyleBackColor = False
        '
        'ConfirmButton
        '
        Me.ConfirmButton.BackColor = System.Drawing.SystemColors.Control
        Me.ConfirmButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConfirmButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ConfirmButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfirmButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConfirmButton.Location = New System.Drawing.Point(73, 84)
        Me.ConfirmButton.Name = "Command1"
        Me.ConfirmButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConfirmButton.Size = New System.Drawing.Size(74, 28)
        Me.ConfirmButton.TabIndex = 1
        Me.ConfirmButton.Text = "&OK"
        Me.ConfirmButton.UseVisualStyleBackColor = False
        '
        'SerialNumberLabel
        '
        Me.SerialNumberLabel.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerialNumberLabel.Location = New System.Drawing.Point(13, 13)
        Me.SerialNumberLabel.Name = "Label1"
        Me.SerialNumberLabel.Size = New System.Drawing.Size(134, 19)
        Me.SerialNumberLabel.TabIndex = 3
        Me.SerialNumberLabel.Text = "Serial Number:"
        '
        'SerialNumberBox
        '
        Me.SerialNumberBox.BackColor = System.Drawing.SystemColors.Info
        Me.SerialNumberBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerialNumberBox.Location = New System.Drawing.Point(27, 39)
        Me.SerialNumberBox.Name = "TextBox1"
        Me.SerialNumberBox.Size = New System.Drawing.Size(120, 26)
        Me.SerialNumberBox.TabIndex = 4
        Me.SerialNumberBox.Text = "F0B123456"
        '
        'VersionLabel
        '
        Me.VersionLabel.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionLabel.Location = New System.Drawing.Point(173, 13)
        Me.VersionLabel.Name = "Label2"
        Me.VersionLabel.Size = New System.Drawing.Size(120, 19)
        Me.VersionLabel.TabIndex = 5
        Me.VersionLabel.Text = "Current Version:"
        '
        'VersionBox
        '
        Me.VersionBox.BackColor = System.Drawing.SystemColors.Info
        Me.VersionBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionBox.Location = New System.Drawing.Point(187, 39)
        Me.VersionBox.Name = "TextBox2"
        Me.VersionBox.Size = New System.Drawing.Size(113, 26)
        Me.VersionBox.TabIndex = 6
        Me.VersionBox.Text = "F0B123456"
        '
        'lineSpace
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(325, 139)
        Me.Controls.Add(Me.VersionBox)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.SerialNumberBox)
        Me.Controls.Add(Me.SerialNumberLabel)
        Me.Controls.Add(Me.CancellButton)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "lineSpace"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MB Software Updrade"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
