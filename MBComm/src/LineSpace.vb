''' <summary>
''' Dialog showing the device serial number and current software version, filled in by the caller
''' through SerialNumber and Version and reached through a lazily created shared instance. Both
''' boxes start read-only; the serial number becomes editable only when the program was started with
''' the -allowserialupdate argument, and SerialNumber then returns whatever the user typed.
''' </summary>
Friend Class LineSpace

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As LineSpace
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As LineSpace
        Get
            ' A disposed form is replaced with a fresh one, so access after closing still yields a
            ' usable dialog.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New LineSpace()
                m_InitializingDefInstance = False
            End If
            Return m_vb6FormDefInstance
        End Get
        Set(ByVal Value As LineSpace)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Public Property SerialNumber() As String
        Get
            Return SerialNumberBox.Text

        End Get
        Set(ByVal Value As String)
            SerialNumberBox.Text = Value
        End Set
    End Property
    Public WriteOnly Property Version() As String
        Set(ByVal Value As String)
            VersionBox.Text = Value
        End Set
    End Property

    Private Sub LineSpace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        SerialNumberBox.ReadOnly = True
        VersionBox.ReadOnly = True
        Me.Text = My.Resources.Strings.DeviceSoftwareUpgrade
        SerialNumberLabel.Text = My.Resources.Strings.SerialNumbersLabel
        VersionLabel.Text = My.Resources.Strings.CurrentVersion
        CancellButton.Text = My.Resources.Strings.Cancel
        If My.Application.CommandLineArgs.Count > 0 Then
            For Each suppliedArg As String In My.Application.CommandLineArgs
                ' Matching ignores case, so -AllowSerialUpdate also works; it must equal the whole
                ' argument, and the first match ends the search.
                If suppliedArg.ToLower.CompareTo("-allowserialupdate") = 0 Then
                    SerialNumberBox.ReadOnly = False
                    Exit For
                End If
            Next
        End If
    End Sub
End Class
