Partial Class SelectEncoding
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Public WithEvents EncodingGroup As System.Windows.Forms.GroupBox
    Public WithEvents EncodingsCombo As System.Windows.Forms.ComboBox
    Public WithEvents CancellButton As System.Windows.Forms.Button
    Public WithEvents ConfirmButton As System.Windows.Forms.Button

    '
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EncodingGroup = New System.Windows.Forms.GroupBox()
        Me.EncodingsCombo = New System.Windows.Forms.ComboBox()
        Me.CancellButton = New System.Windows.Forms.Button()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.EncodingGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'EncodingGroup
        '
        Me.EncodingGroup.BackColor = System.Drawing.SystemColors.Control
        Me.EncodingGroup.Controls.Add(Me.EncodingsCombo)
        Me.EncodingGroup.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EncodingGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EncodingGroup.Location = New System.Drawing.Point(8, 12)
        Me.EncodingGroup.Name = "EncodingGroup"
        Me.EncodingGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EncodingGroup.Size = New System.Drawing.Size(312, 67)
        Me.EncodingGroup.TabIndex = 23
        Me.EncodingGroup.TabStop = False
        Me.EncodingGroup.Text = "Encoding"
        '
        'EncodingsCombo
        '
        Me.EncodingsCombo.BackColor = System.Drawing.SystemColors.Window
        Me.EncodingsCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.EncodingsCombo.DropDownHeight = 306
        Me.EncodingsCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EncodingsCombo.DropDownWidth = 666
        Me.EncodingsCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EncodingsCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EncodingsCombo.IntegralHeight = False
        Me.EncodingsCombo.Location = New System.Drawing.Point(6, 25)
        Me.EncodingsCombo.Name = "EncodingsCombo"
        Me.EncodingsCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EncodingsCombo.Size = New System.Drawing.Size(300, 22)
        Me.EncodingsCombo.TabIndex = 2
        '
        'CancellButton
        '
        Me.CancellButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancellButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancellButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancellButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancellButton.Location = New System.Drawing.Point(326, 51)
        Me.CancellButton.Name = "CancellButton"
        Me.CancellButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancellButton.Size = New System.Drawing.Size(73, 28)
        Me.CancellButton.TabIndex = 25
        Me.CancellButton.Text = "C&ancel"
        Me.CancellButton.UseVisualStyleBackColor = False
        '
        'ConfirmButton
        '
        Me.ConfirmButton.BackColor = System.Drawing.SystemColors.Control
        Me.ConfirmButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ConfirmButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfirmButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ConfirmButton.Location = New System.Drawing.Point(326, 18)
        Me.ConfirmButton.Name = "ConfirmButton"
        Me.ConfirmButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConfirmButton.Size = New System.Drawing.Size(73, 27)
        Me.ConfirmButton.TabIndex = 24
        Me.ConfirmButton.Text = "&OK"
        Me.ConfirmButton.UseVisualStyleBackColor = False
        '
        'SelectEncoding
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(410, 93)
        Me.ControlBox = False
        Me.Controls.Add(Me.CancellButton)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.EncodingGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SelectEncoding"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Embossing settings"
        Me.EncodingGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
