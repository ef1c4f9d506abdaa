''' <summary>
''' Dialog asking whether to upgrade the device software or its model; after it closes with OK the
''' caller reads ModelUpgrade. Loading localizes captions, preselects software upgrade and sets
''' NoChange.
''' </summary>
Public Class FrmUpdate
    Public ReadOnly Property ModelUpgrade() As Boolean
        Get
            Return UpgradeModelOption.Checked
        End Get
    End Property
    Private Sub FrmUpdate_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = My.Resources.Strings.DeviceUpgrade
        SelectionBox.Text = My.Resources.Strings.Selection
        UpgradeSoftwareOption.Text = My.Resources.Strings.UpgradeSoftware
        UpgradeModelOption.Text = My.Resources.Strings.UpgradeModel
        CancellButton.Text = My.Resources.Strings.Cancel
        UpgradeSoftwareOption.Checked = True
        NoChange = True
    End Sub

    Private Sub ConfirmButton_Click(sender As Object, e As EventArgs) Handles ConfirmButton.Click
        ' Setting DialogResult lets a ShowDialog caller tell confirmation apart from cancelling.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
