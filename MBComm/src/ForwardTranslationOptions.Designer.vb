<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ForwardTranslationOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ForwardTranslationBox = New System.Windows.Forms.GroupBox()
        Me.ForwardGrade2 = New System.Windows.Forms.RadioButton()
        Me.ForwardTranslationOn = New System.Windows.Forms.RadioButton()
        Me.NoForwardTranslation = New System.Windows.Forms.RadioButton()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.CancellButton = New System.Windows.Forms.Button()
        Me.ForwardTranslationBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ForwardTranslationBox
        '
        Me.ForwardTranslationBox.Controls.Add(Me.ForwardGrade2)
        Me.ForwardTranslationBox.Controls.Add(Me.ForwardTranslationOn)
        Me.ForwardTranslationBox.Controls.Add(Me.NoForwardTranslation)
        Me.ForwardTranslationBox.Location = New System.Drawing.Point(13, 13)
        Me.ForwardTranslationBox.Name = "GroupBox1"
        Me.ForwardTranslationBox.Size = New System.Drawing.Size(422, 91)
        Me.ForwardTranslationBox.TabIndex = 0
        Me.ForwardTranslationBox.TabStop = False
        '
        'ForwardGrade2
        '
        Me.ForwardGrade2.AutoSize = True
        Me.ForwardGrade2.Location = New System.Drawing.Point(6, 66)
        Me.ForwardGrade2.Name = "ForwardGrade2"
        Me.ForwardGrade2.Size = New System.Drawing.Size(153, 17)
        Me.ForwardGrade2.TabIndex = 2
        Me.ForwardGrade2.TabStop = True
        Me.ForwardGrade2.Text = "Forward translation grade 2"
        Me.ForwardGrade2.UseVisualStyleBackColor = True
        '
        'ForwardTranslationOn
        '
        Me.ForwardTranslationOn.AutoSize = True
        Me.ForwardTranslationOn.Location = New System.Drawing.Point(6, 43)
        Me.ForwardTranslationOn.Name = "ForwardTranslationOn"
        Me.ForwardTranslationOn.Size = New System.Drawing.Size(129, 17)
        Me.ForwardTranslationOn.TabIndex = 1
        Me.ForwardTranslationOn.TabStop = True
        Me.ForwardTranslationOn.Text = "Forward translation on"
        Me.ForwardTranslationOn.UseVisualStyleBackColor = True
        '
        'NoForwardTranslation
        '
        Me.NoForwardTranslation.AutoSize = True
        Me.NoForwardTranslation.Location = New System.Drawing.Point(7, 20)
        Me.NoForwardTranslation.Name = "NoForwardTranslation"
        Me.NoForwardTranslation.Size = New System.Drawing.Size(128, 17)
        Me.NoForwardTranslation.TabIndex = 0
        Me.NoForwardTranslation.TabStop = True
        Me.NoForwardTranslation.Text = "No forward translation"
        Me.NoForwardTranslation.UseVisualStyleBackColor = True
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(441, 50)
        Me.ConfirmButton.Name = "ConfirmButton"
        Me.ConfirmButton.Size = New System.Drawing.Size(75, 23)
        Me.ConfirmButton.TabIndex = 5
        Me.ConfirmButton.Text = "OK"
        Me.ConfirmButton.UseVisualStyleBackColor = True
        '
        'CancellButton
        '
        Me.CancellButton.Location = New System.Drawing.Point(441, 81)
        Me.CancellButton.Name = "CancellButton"
        Me.CancellButton.Size = New System.Drawing.Size(75, 23)
        Me.CancellButton.TabIndex = 6
        Me.CancellButton.Text = "Cancel"
        Me.CancellButton.UseVisualStyleBackColor = True
        '
        'ForwardTranslationOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(528, 124)
        Me.Controls.Add(Me.CancellButton)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.ForwardTranslationBox)
        Me.Name = "ForwardTranslationOptions"
        Me.Text = "Forward Translation Options"
        Me.ForwardTranslationBox.ResumeLayout(False)
        Me.ForwardTranslationBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ForwardTranslationBox As System.Windows.Forms.GroupBox
    Friend WithEvents ForwardGrade2 As System.Windows.Forms.RadioButton
    Friend WithEvents ForwardTranslationOn As System.Windows.Forms.RadioButton
    Friend WithEvents NoForwardTranslation As System.Windows.Forms.RadioButton
    Friend WithEvents ConfirmButton As System.Windows.Forms.Button
    Friend WithEvents CancellButton As System.Windows.Forms.Button
End Class
