Partial Class ProgressWindow
    Inherits System.Windows.Forms.Form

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
    Public WithEvents TransmissionProgressBar As System.Windows.Forms.ProgressBar
    Public WithEvents CancellButton As System.Windows.Forms.Button
    Public WithEvents ProgressValueLabel As System.Windows.Forms.Label
    Public WithEvents TransmissionProgressLabel As System.Windows.Forms.Label
    Public WithEvents TransmissionTypeLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgressWindow))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TransmissionProgressBar = New System.Windows.Forms.ProgressBar()
        Me.CancellButton = New System.Windows.Forms.Button()
        Me.ProgressValueLabel = New System.Windows.Forms.Label()
        Me.TransmissionProgressLabel = New System.Windows.Forms.Label()
        Me.TransmissionTypeLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.TransmissionProgressBar.Location = New System.Drawing.Point(60, 84)
        Me.TransmissionProgressBar.Name = "ProgressBar1"
        Me.TransmissionProgressBar.Size = New System.Drawing.Size(260, 19)
        Me.TransmissionProgressBar.TabIndex = 4
        '
        'Command1
        '
        Me.CancellButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancellButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancellButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancellButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancellButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancellButton.Location = New System.Drawing.Point(160, 117)
        Me.CancellButton.Name = "Command1"
        Me.CancellButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancellButton.Size = New System.Drawing.Size(67, 27)
        Me.CancellButton.TabIndex = 1
        Me.CancellButton.Text = "Cancel"
        Me.CancellButton.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.ProgressValueLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ProgressValueLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProgressValueLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressValueLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProgressValueLabel.Location = New System.Drawing.Point(233, 58)
        Me.ProgressValueLabel.Name = "Label3"
        Me.ProgressValueLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProgressValueLabel.Size = New System.Drawing.Size(77, 19)
        Me.ProgressValueLabel.TabIndex = 3
        '
        'Label2
        '
        Me.TransmissionProgressLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TransmissionProgressLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TransmissionProgressLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransmissionProgressLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TransmissionProgressLabel.Location = New System.Drawing.Point(16, 58)
        Me.TransmissionProgressLabel.Name = "Label2"
        Me.TransmissionProgressLabel.Size = New System.Drawing.Size(217, 19)
        Me.TransmissionProgressLabel.TabIndex = 2
        Me.TransmissionProgressLabel.Text = "Character send..."
        '
        'Label1
        '
        Me.TransmissionTypeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TransmissionTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TransmissionTypeLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransmissionTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TransmissionTypeLabel.Location = New System.Drawing.Point(13, 9)
        Me.TransmissionTypeLabel.Name = "Label1"
        Me.TransmissionTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TransmissionTypeLabel.Size = New System.Drawing.Size(354, 37)
        Me.TransmissionTypeLabel.TabIndex = 0
        '
        'frmCancelSend
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CancellButton
        Me.ClientSize = New System.Drawing.Size(450, 192)
        Me.ControlBox = False
        Me.Controls.Add(Me.TransmissionProgressBar)
        Me.Controls.Add(Me.CancellButton)
        Me.Controls.Add(Me.ProgressValueLabel)
        Me.Controls.Add(Me.TransmissionProgressLabel)
        Me.Controls.Add(Me.TransmissionTypeLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(122, 317)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCancelSend"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Send File to Caltelio"
        Me.ResumeLayout(False)

    End Sub
End Class
