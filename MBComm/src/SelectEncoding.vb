''' <summary>
''' Dialog for choosing a code page. It is reached only through Instance, because the constructor is
''' private, and Instance recreates it after disposal. On load it binds CodePages to the combo,
''' shows each entry's Name and preselects the entry whose Value equals FileHandler.CurrentEncoding.
''' Confirm writes the selected Value back to FileHandler.CurrentEncoding and returns OK. Cancel
''' leaves it untouched and returns Cancel.
''' </summary>
Friend Class SelectEncoding
    Inherits Form
    Private Shared localInstance As SelectEncoding

    Private Sub New()
        MyBase.New
        Me.InitializeComponent
    End Sub

    Public Shared ReadOnly Property Instance() As SelectEncoding
        Get
            If ((localInstance Is Nothing) OrElse localInstance.IsDisposed) Then
                localInstance = New SelectEncoding
            End If
            Return localInstance
        End Get
    End Property

    Private Sub ConfirmClicked(sender As Object, e As EventArgs) Handles ConfirmButton.Click
        FileHandler.CurrentEncoding = DirectCast(EncodingsCombo.SelectedItem, CodePageFormat).Value
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub CancelClicked(sender As Object, e As EventArgs) Handles CancellButton.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub LoadFrame(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = My.Resources.Strings.EmbossingSettings

        EncodingGroup.Text = My.Resources.Strings.Encoding

        ConfirmButton.Text = My.Resources.Strings.NextI
        CancellButton.Text = My.Resources.Strings.Cancel

        DialogResult = DialogResult.None

        EncodingsCombo.DataSource = Nothing
        EncodingsCombo.DisplayMember = "Name"
        EncodingsCombo.DataSource = CodePages.ToArray()

        ' If no entry's Value matches, the selection stays wherever the data binding put it.
        For Each Cp As CodePageFormat In EncodingsCombo.Items
            If Cp.Value = FileHandler.CurrentEncoding Then
                EncodingsCombo.SelectedItem = Cp
            End If
        Next
    End Sub

End Class
