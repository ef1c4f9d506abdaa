<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents SelectionBox As System.Windows.Forms.GroupBox
    Friend WithEvents UpgradeModelOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpgradeSoftwareOption As System.Windows.Forms.RadioButton
    Friend WithEvents ConfirmButton As System.Windows.Forms.Button
    Friend WithEvents CancellButton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUpdate))
        Me.SelectionBox = New System.Windows.Forms.GroupBox()
        Me.UpgradeModelOption = New System.Windows.Forms.RadioButton()
        Me.UpgradeSoftwareOption = New System.Windows.Forms.RadioButton()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.CancellButton = New System.Windows.Forms.Button()
        Me.SelectionBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'SelectionBox
        '
        Me.SelectionBox.Controls.Add(Me.UpgradeModelOption)
        Me.SelectionBox.Controls.Add(Me.UpgradeSoftwareOption)
        Me.SelectionBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectionBox.Location = New System.Drawing.Point(12, 1)
        Me.SelectionBox.Name = "GroupBox1"
        Me.SelectionBox.Size = New System.Drawing.Size(351, 119)
        Me.SelectionBox.TabIndex = 1
        Me.SelectionBox.TabStop = False
        Me.SelectionBox.Text = "Selection"
        '
        'UpgradeModelOption
        '
        Me.UpgradeModelOption.AutoSize = True
        Me.UpgradeModelOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpgradeModelOption.Location = New System.Drawing.Point(18, 76)
        Me.UpgradeModelOption.Name = "RadioButton2"
        Me.UpgradeModelOption.Size = New System.Drawing.Size(164, 24)
        Me.UpgradeModelOption.TabIndex = 3
        Me.UpgradeModelOption.Text = "Upgrade MB Model"
        '
        'UpgradeSoftwareOption
        '
        Me.UpgradeSoftwareOption.AutoSize = True
        Me.UpgradeSoftwareOption.Checked = True
        Me.UpgradeSoftwareOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpgradeSoftwareOption.Location = New System.Drawing.Point(18, 35)
        Me.UpgradeSoftwareOption.Name = "RadioButton1"
        Me.UpgradeSoftwareOption.Size = New System.Drawing.Size(185, 24)
        Me.UpgradeSoftwareOption.TabIndex = 2
        Me.UpgradeSoftwareOption.TabStop = True
        Me.UpgradeSoftwareOption.Text = "Upgrade MB Software"
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(108, 126)
        Me.ConfirmButton.Name = "Button1"
        Me.ConfirmButton.Size = New System.Drawing.Size(80, 27)
        Me.ConfirmButton.TabIndex = 4
        Me.ConfirmButton.Text = "OK"
        '
        'CancellButton
        '
        Me.CancellButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancellButton.Location = New System.Drawing.Point(194, 126)
        Me.CancellButton.Name = "Button2"
        Me.CancellButton.Size = New System.Drawing.Size(80, 27)
        Me.CancellButton.TabIndex = 5
        Me.CancellButton.Text = "Cancel"
        '
        'frmUpdate
        '
        Me.AcceptButton = Me.ConfirmButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(375, 166)
        Me.Controls.Add(Me.CancellButton)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.SelectionBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Caltelio Upgrade"
        Me.SelectionBox.ResumeLayout(False)
        Me.SelectionBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
