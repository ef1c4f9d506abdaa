''' <summary>
''' A single shared progress form. Instance creates a new one whenever the current one is missing or
''' disposed.
''' </summary>
Friend Class ProgressWindow

    Private Const SWP_NOMOVE As Short = &H2S
    Private Const SWP_NOSIZE As Short = &H1S

    Public Sub New()
        MyBase.New()
        ' Only an instance built through Instance, or the entry-point type, becomes the shared
        ' instance.
        If ProgressWindow.localInstance Is Nothing Then
            If ProgressWindow.initializingInstance Then
                ProgressWindow.localInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType() Then
                        ProgressWindow.localInstance = Me
                    End If
                Catch
                    'The InvalidOperationException exception can occur in the call to GetExecutingAssembly
                    'in a console application when the assembly entry point is not set.
                End Try
            End If
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared localInstance As ProgressWindow

    Public Shared Property Instance() As ProgressWindow
        Get
            ' Closing a modeless form disposes it, so the next access after Close builds a fresh
            ' window.
            If ProgressWindow.localInstance Is Nothing OrElse
                ProgressWindow.localInstance.IsDisposed Then
                ProgressWindow.initializingInstance = True
                ProgressWindow.localInstance = New ProgressWindow()
                ProgressWindow.initializingInstance = False
            End If
            Return ProgressWindow.localInstance
        End Get
        Set(ByVal value As ProgressWindow)
            ProgressWindow.localInstance = value
        End Set
    End Property
    Private Shared initializingInstance As Boolean
#End Region
    ''' <summary>
    ''' The send loop reads CancelSend between bytes, so sending stops after the current byte and
    ''' its pause.
    ''' </summary>
    Private Sub CancelClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancellButton.Click
        'Called when cancel is clicked
        If ReceiveNoEcho Then
            SendCommand(StartCmd & "a", 0, False, False)
        End If
        CommunicationHelper.DisableForwardTranslation()
        'if the cancel button is clicked during transmission
        CancelSend = True
    End Sub
    Private Sub WindowActicated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
    End Sub
    Private Sub WindowDeactivated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
        ' This re-shows the window only while a send is running.
        If Not CancelSend Then Instance.Show()
    End Sub
    Friend Sub SetProgressMaximum(ByVal maximum As Integer)
        TransmissionProgressBar.Maximum = maximum
    End Sub
    Friend Sub SetProgress(ByVal progress As Integer)
        ProgressValueLabel.Text = progress.ToString()
        ' Assigning a Value above Maximum throws, so the bar keeps its last value while the label
        ' still updates.
        If progress <= TransmissionProgressBar.Maximum Then
            TransmissionProgressBar.Value = progress
        End If
    End Sub

    Friend Sub Display(title As String, description As String, filename As String, progressLabel As String, ByVal size As Integer, ByRef terminal As FrmTerminal, Optional ByVal showCancel As Boolean = True, Optional ByVal showProgressBar As Boolean = True, Optional ByVal progressValue As Integer = 0)
        Me.Text = title
        ' No separator is inserted, so the description text must end with one.
        TransmissionTypeLabel.Text = description & filename
        TransmissionProgressLabel.Text = progressLabel
        TransmissionProgressBar.Visible = showProgressBar
        ' A size of 0, such as an empty file's, counts as 1, because Value is set to 1 before
        ' progressValue.
        TransmissionProgressBar.Maximum = Math.Max(size, 1)
        TransmissionProgressBar.Value = 1
        CancellButton.Visible = showCancel
        CancellButton.Text = My.Resources.Strings.Cancel
        TransmissionProgressBar.Value = progressValue
        Me.Show(terminal)
    End Sub
    Friend Sub ShowCancelButton(Optional ByVal show As Boolean = True)
        CancellButton.Visible = show
    End Sub

End Class
