<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmModel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents SerialNumberLabel As System.Windows.Forms.Label
    Friend WithEvents SerialNumberBox As System.Windows.Forms.TextBox
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents VersionBox As System.Windows.Forms.TextBox
    Friend WithEvents LicenseNumberLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseNumberBox As System.Windows.Forms.TextBox
    Friend WithEvents ConfirmButton As System.Windows.Forms.Button
    Friend WithEvents CancellButton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SerialNumberLabel = New System.Windows.Forms.Label
        Me.SerialNumberBox = New System.Windows.Forms.TextBox
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.VersionBox = New System.Windows.Forms.TextBox
        Me.LicenseNumberLabel = New System.Windows.Forms.Label
        Me.LicenseNumberBox = New System.Windows.Forms.TextBox
        Me.ConfirmButton = New System.Windows.Forms.Button
        Me.CancellButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'SerialNumberLabel
        '
        Me.SerialNumberLabel.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerialNumberLabel.Location = New System.Drawing.Point(13, 13)
        Me.SerialNumberLabel.Size = New System.Drawing.Size(134, 19)
        '
        'SerialNumberBox
        '
        Me.SerialNumberBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerialNumberBox.BackColor = System.Drawing.SystemColors.Info
        Me.SerialNumberBox.Location = New System.Drawing.Point(27, 39)
        Me.SerialNumberBox.ReadOnly = True
        Me.SerialNumberBox.Size = New System.Drawing.Size(120, 26)
        Me.SerialNumberBox.TabIndex = 3
        '
        'VersionLabel
        '
        Me.VersionLabel.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionLabel.Location = New System.Drawing.Point(173, 13)
        Me.VersionLabel.Size = New System.Drawing.Size(120, 19)
        '
        'VersionBox
        '
        Me.VersionBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionBox.BackColor = System.Drawing.SystemColors.Info
        Me.VersionBox.Location = New System.Drawing.Point(187, 39)
        Me.VersionBox.ReadOnly = True
        Me.VersionBox.Size = New System.Drawing.Size(113, 26)
        Me.VersionBox.TabIndex = 4
        '
        'LicenseNumberLabel
        '
        Me.LicenseNumberLabel.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseNumberLabel.Location = New System.Drawing.Point(13, 76)
        Me.LicenseNumberLabel.Size = New System.Drawing.Size(287, 19)
        '
        'LicenseNumberBox
        '
        Me.LicenseNumberBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseNumberBox.Location = New System.Drawing.Point(27, 100)
        Me.LicenseNumberBox.Size = New System.Drawing.Size(273, 26)
        Me.LicenseNumberBox.TabIndex = 0
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(47, 140)
        Me.ConfirmButton.Size = New System.Drawing.Size(100, 28)
        Me.ConfirmButton.TabIndex = 1
        Me.ConfirmButton.Text = "&OK"
        '
        'CancellButton
        '
        Me.CancellButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancellButton.Location = New System.Drawing.Point(187, 140)
        Me.CancellButton.Size = New System.Drawing.Size(73, 28)
        Me.CancellButton.TabIndex = 2
        '
        'FrmModel
        '
        Me.AcceptButton = Me.ConfirmButton
        Me.CancelButton = Me.CancellButton
        Me.ClientSize = New System.Drawing.Size(325, 185)
        Me.Controls.Add(Me.SerialNumberLabel)
        Me.Controls.Add(Me.SerialNumberBox)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.VersionBox)
        Me.Controls.Add(Me.LicenseNumberLabel)
        Me.Controls.Add(Me.LicenseNumberBox)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.CancellButton)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmModel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
