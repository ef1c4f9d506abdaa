Partial Class SelLanguage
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

    Public WithEvents LanguageBox As System.Windows.Forms.GroupBox
	Public WithEvents LanguageCombo As System.Windows.Forms.ComboBox
	Public WithEvents CancellButton As System.Windows.Forms.Button
	Public WithEvents ConfirmButton As System.Windows.Forms.Button

    '
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.LanguageBox = New System.Windows.Forms.GroupBox()
        Me.LanguageCombo = New System.Windows.Forms.ComboBox()
        Me.CancellButton = New System.Windows.Forms.Button()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.LanguageBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'LanguageBox
        '
        Me.LanguageBox.BackColor = System.Drawing.SystemColors.Control
        Me.LanguageBox.Controls.Add(Me.LanguageCombo)
        Me.LanguageBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LanguageBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LanguageBox.Location = New System.Drawing.Point(8, 12)
        Me.LanguageBox.Name = "Frame1"
        Me.LanguageBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LanguageBox.Size = New System.Drawing.Size(240, 67)
        Me.LanguageBox.TabIndex = 23
        Me.LanguageBox.TabStop = False
        Me.LanguageBox.Text = "Valid Language"
        '
        'LanguageCombo
        '
        Me.LanguageCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LanguageCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LanguageCombo.DropDownHeight = 306
        Me.LanguageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LanguageCombo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LanguageCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LanguageCombo.IntegralHeight = False
        Me.LanguageCombo.Location = New System.Drawing.Point(20, 25)
        Me.LanguageCombo.Name = "Combo1"
        Me.LanguageCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LanguageCombo.Size = New System.Drawing.Size(200, 27)
        Me.LanguageCombo.TabIndex = 2
        '
        'CancellButton
        '
        Me.CancellButton.BackColor = System.Drawing.SystemColors.Control
        Me.CancellButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancellButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancellButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancellButton.Location = New System.Drawing.Point(263, 51)
        Me.CancellButton.Name = "Command2"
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
        Me.ConfirmButton.Location = New System.Drawing.Point(263, 23)
        Me.ConfirmButton.Name = "Command1"
        Me.ConfirmButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConfirmButton.Size = New System.Drawing.Size(73, 27)
        Me.ConfirmButton.TabIndex = 24
        Me.ConfirmButton.Text = "&OK"
        Me.ConfirmButton.UseVisualStyleBackColor = False
        '
        'SelLanguage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(348, 101)
        Me.ControlBox = False
        Me.Controls.Add(Me.CancellButton)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.LanguageBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SelLanguage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Language"
        Me.LanguageBox.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
End Class
