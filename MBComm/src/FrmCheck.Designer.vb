Partial Class FrmCheck
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents AlertText As System.Windows.Forms.TextBox
    Public WithEvents CancellButton As System.Windows.Forms.Button
    Public WithEvents ConfirmButton As System.Windows.Forms.Button
    Friend WithEvents AlertIcon As System.Windows.Forms.PictureBox
    'Annotazione: la procedura che segue è richiesta per Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCheck))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.AlertText = New System.Windows.Forms.TextBox
    Me.CancellButton = New System.Windows.Forms.Button
    Me.ConfirmButton = New System.Windows.Forms.Button
    Me.AlertIcon = New System.Windows.Forms.PictureBox
    CType(Me.AlertIcon, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'AlertText
    '
    Me.AlertText.AcceptsReturn = True
    Me.AlertText.BackColor = System.Drawing.SystemColors.Window
    Me.AlertText.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.AlertText.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.AlertText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.AlertText.ForeColor = System.Drawing.SystemColors.WindowText
    Me.AlertText.Location = New System.Drawing.Point(100, 26)
    Me.AlertText.MaxLength = 0
    Me.AlertText.Multiline = True
    Me.AlertText.Name = "Text1"
    Me.AlertText.ReadOnly = True
    Me.AlertText.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.AlertText.Size = New System.Drawing.Size(252, 63)
    Me.AlertText.TabIndex = 0
    Me.AlertText.Text = "Text1"
    '
    'CancellButton
    '
    Me.CancellButton.BackColor = System.Drawing.SystemColors.Control
    Me.CancellButton.Cursor = System.Windows.Forms.Cursors.Default
    Me.CancellButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.CancellButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.CancellButton.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CancellButton.Location = New System.Drawing.Point(242, 104)
    Me.CancellButton.Name = "Command2"
    Me.CancellButton.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CancellButton.Size = New System.Drawing.Size(76, 28)
    Me.CancellButton.TabIndex = 2
    Me.CancellButton.Text = "Cancel"
    Me.CancellButton.UseVisualStyleBackColor = False
    '
    'ConfirmButton
    '
    Me.ConfirmButton.BackColor = System.Drawing.SystemColors.Control
    Me.ConfirmButton.Cursor = System.Windows.Forms.Cursors.Default
    Me.ConfirmButton.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.ConfirmButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ConfirmButton.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ConfirmButton.Location = New System.Drawing.Point(125, 104)
    Me.ConfirmButton.Name = "Command1"
    Me.ConfirmButton.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ConfirmButton.Size = New System.Drawing.Size(77, 28)
    Me.ConfirmButton.TabIndex = 1
    Me.ConfirmButton.Text = "Continue"
    Me.ConfirmButton.UseVisualStyleBackColor = False
    '
    'AlertIcon
    '
    Me.AlertIcon.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.AlertIcon.Location = New System.Drawing.Point(40, 32)
    Me.AlertIcon.Name = "PictureBox1"
    Me.AlertIcon.Size = New System.Drawing.Size(33, 33)
    Me.AlertIcon.TabIndex = 3
    Me.AlertIcon.TabStop = False
    '
    'frmCheck
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(457, 176)
    Me.ControlBox = False
    Me.Controls.Add(Me.AlertIcon)
    Me.Controls.Add(Me.AlertText)
    Me.Controls.Add(Me.CancellButton)
    Me.Controls.Add(Me.ConfirmButton)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(5, 29)
    Me.Name = "frmCheck"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Form1"
    CType(Me.AlertIcon, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

    End Sub
End Class
