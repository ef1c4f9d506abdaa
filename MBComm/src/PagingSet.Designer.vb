Partial Class PagingSet
#Region "Windows Form Designer generated code"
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
    Public WithEvents CancellButton As System.Windows.Forms.Button
    Public WithEvents ConfirmButton As System.Windows.Forms.Button
    Public WithEvents Text3 As System.Windows.Forms.TextBox
    Public WithEvents SerialNumbersLabel As System.Windows.Forms.Label
    Friend WithEvents VersionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents VersionWriter As System.Windows.Forms.RadioButton
    Friend WithEvents VersionProfessional As System.Windows.Forms.RadioButton
    Friend WithEvents VersionWriterPlus As System.Windows.Forms.RadioButton
    Friend WithEvents VersionLearningSystem As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PagingSet))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.VersionGroup = New System.Windows.Forms.GroupBox()
        Me.VersionLearningSystem = New System.Windows.Forms.RadioButton()
        Me.VersionWriterPlus = New System.Windows.Forms.RadioButton()
        Me.VersionWriter = New System.Windows.Forms.RadioButton()
        Me.VersionProfessional = New System.Windows.Forms.RadioButton()
        Me.CancellButton = New System.Windows.Forms.Button()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.Text3 = New System.Windows.Forms.TextBox()
        Me.SerialNumbersLabel = New System.Windows.Forms.Label()
        Me.VersionGroup.SuspendLayout
        Me.SuspendLayout
        '
        'VersionGroup
        '
        Me.VersionGroup.Controls.Add(Me.VersionLearningSystem)
        Me.VersionGroup.Controls.Add(Me.VersionWriterPlus)
        Me.VersionGroup.Controls.Add(Me.VersionWriter)
        Me.VersionGroup.Controls.Add(Me.VersionProfessional)
        Me.VersionGroup.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.VersionGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VersionGroup.Location = New System.Drawing.Point(24, 16)
        Me.VersionGroup.Name = "GroupBox3"
        Me.VersionGroup.Size = New System.Drawing.Size(200, 176)
        Me.VersionGroup.TabIndex = 21
        Me.VersionGroup.TabStop = false
        Me.VersionGroup.Text = "Version"
        Me.ToolTip1.SetToolTip(Me.VersionGroup, "Version Select")
        '
        'VersionLearningSystem
        '
        Me.VersionLearningSystem.AllowDrop = true
        Me.VersionLearningSystem.Font = New System.Drawing.Font("Arial", 10!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.VersionLearningSystem.Location = New System.Drawing.Point(24, 144)
        Me.VersionLearningSystem.Name = "optFlow3"
        Me.VersionLearningSystem.Size = New System.Drawing.Size(160, 24)
        Me.VersionLearningSystem.TabIndex = 4
        Me.VersionLearningSystem.Text = "Learning System"
        '
        'VersionWriterPlus
        '
        Me.VersionWriterPlus.AllowDrop = true
        Me.VersionWriterPlus.Font = New System.Drawing.Font("Arial", 10!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.VersionWriterPlus.Location = New System.Drawing.Point(24, 112)
        Me.VersionWriterPlus.Name = "optFlow2"
        Me.VersionWriterPlus.Size = New System.Drawing.Size(144, 24)
        Me.VersionWriterPlus.TabIndex = 3
        Me.VersionWriterPlus.Text = "Writer"
        '
        'VersionWriter
        '
        Me.VersionWriter.AllowDrop = true
        Me.VersionWriter.Font = New System.Drawing.Font("Arial", 10!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.VersionWriter.Location = New System.Drawing.Point(24, 80)
        Me.VersionWriter.Name = "optFlow1"
        Me.VersionWriter.Size = New System.Drawing.Size(136, 24)
        Me.VersionWriter.TabIndex = 1
        Me.VersionWriter.Text = "Writer Plus"
        '
        'VersionProfessional
        '
        Me.VersionProfessional.AllowDrop = true
        Me.VersionProfessional.Checked = true
        Me.VersionProfessional.Font = New System.Drawing.Font("Arial", 10!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.VersionProfessional.Location = New System.Drawing.Point(24, 48)
        Me.VersionProfessional.Name = "optFlow0"
        Me.VersionProfessional.Size = New System.Drawing.Size(136, 24)
        Me.VersionProfessional.TabIndex = 0
        Me.VersionProfessional.TabStop = true
        Me.VersionProfessional.Text = "Professional"
        '
        'CancellButton
        '
        Me.CancellButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancellButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancellButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.CancellButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancellButton.Location = New System.Drawing.Point(336, 144)
        Me.CancellButton.Name = "Command2"
        Me.CancellButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancellButton.Size = New System.Drawing.Size(88, 32)
        Me.CancellButton.TabIndex = 5
        Me.CancellButton.Text = "C&ancel"
        Me.CancellButton.UseVisualStyleBackColor = false
        '
        'ConfirmButton
        '
        Me.ConfirmButton.BackColor = System.Drawing.SystemColors.Control
        Me.ConfirmButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConfirmButton.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ConfirmButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConfirmButton.Location = New System.Drawing.Point(240, 144)
        Me.ConfirmButton.Name = "Command1"
        Me.ConfirmButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConfirmButton.Size = New System.Drawing.Size(88, 32)
        Me.ConfirmButton.TabIndex = 4
        Me.ConfirmButton.Text = "&OK"
        Me.ConfirmButton.UseVisualStyleBackColor = false
        '
        'Text3
        '
        Me.Text3.AcceptsReturn = true
        Me.Text3.BackColor = System.Drawing.SystemColors.Window
        Me.Text3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text3.Font = New System.Drawing.Font("Arial", 14!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Text3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text3.Location = New System.Drawing.Point(256, 80)
        Me.Text3.MaxLength = 0
        Me.Text3.Name = "Text3"
        Me.Text3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text3.Size = New System.Drawing.Size(160, 34)
        Me.Text3.TabIndex = 3
        Me.Text3.Text = "01234567890"
        '
        'SerialNumbersLabel
        '
        Me.SerialNumbersLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SerialNumbersLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SerialNumbersLabel.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SerialNumbersLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SerialNumbersLabel.Location = New System.Drawing.Point(240, 24)
        Me.SerialNumbersLabel.Name = "Label3"
        Me.SerialNumbersLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SerialNumbersLabel.Size = New System.Drawing.Size(104, 48)
        Me.SerialNumbersLabel.TabIndex = 2
        Me.SerialNumbersLabel.Text = "Serial Number:"
        '
        'PagingSet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(11, 27)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(442, 202)
        Me.Controls.Add(Me.VersionGroup)
        Me.Controls.Add(Me.SerialNumbersLabel)
        Me.Controls.Add(Me.Text3)
        Me.Controls.Add(Me.CancellButton)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "PagingSet"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.VersionGroup.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
#End Region
End Class
