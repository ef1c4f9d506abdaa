''' <summary>
''' Asks for the licence number of a model upgrade. The device checks the number: on OK it is
''' put in SerialTxt, which HandleModelUpdate sends after the version in the VCH command.
''' </summary>
Friend Class FrmModel
    Public WriteOnly Property SerialNo() As String
        Set(ByVal Value As String)
            SerialNumberBox.Text = Value
        End Set
    End Property
    Public WriteOnly Property Version() As String
        Set(ByVal Value As String)
            VersionBox.Text = Value
        End Set
    End Property

    Private Sub FrmModel_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = My.Resources.Strings.DeviceModelUpgrade
        SerialNumberLabel.Text = My.Resources.Strings.SerialNumbersLabel
        VersionLabel.Text = My.Resources.Strings.VersionLabel
        LicenseNumberLabel.Text = My.Resources.Strings.LicenseNumber
        ConfirmButton.Text = My.Resources.Strings.UpgradeModel
        CancellButton.Text = My.Resources.Strings.Cancel
    End Sub

    Private Sub ConfirmButton_Click(sender As Object, e As EventArgs) Handles ConfirmButton.Click
        If LicenseNumberBox.Text.Trim() = "" Then Exit Sub
        SerialTxt = LicenseNumberBox.Text.Trim()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
