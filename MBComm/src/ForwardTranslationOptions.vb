' This dialog lets the user pick no forward translation, grade 1 or grade 2. It saves the choice
' in FileHandler and sends the matching commands only when confirmed. One form is reused through
' the Instance property. On load it restores the radio buttons from FileHandler.LastForward, so
' the stored value 0/1/2 is the contract shared with this dialog and
' CommunicationHelper.DisableForwardTranslation.
Imports Utils
Public Class ForwardTranslationOptions

    Private Shared localInstance As ForwardTranslationOptions

    Private Sub New()

        InitializeComponent()
    End Sub

    Public Shared ReadOnly Property Instance As ForwardTranslationOptions
        Get
            ' A disposed form cannot be shown again, so a closed or disposed instance is replaced
            ' with a fresh one.
            If localInstance Is Nothing OrElse localInstance.IsDisposed Then
                localInstance = New ForwardTranslationOptions()
            End If

            Return localInstance
        End Get
    End Property

    Private Sub FormLoaded(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This default covers any stored LastForward outside 0–2, which matches no case below.
        NoForwardTranslation.Checked = True
        StartPosition = FormStartPosition.CenterParent
        Text = My.Resources.Strings.ForwardTranslationOptions

        Select Case FileHandler.LastForward
            Case 0
                NoForwardTranslation.Checked = True
            Case 1
                ForwardTranslationOn.Checked = True
            Case 2
                ForwardGrade2.Checked = True
        End Select

        NoForwardTranslation.Text = My.Resources.Strings.NoForwardTranslation
        ForwardTranslationOn.Text = My.Resources.Strings.ForwardTranslationEnabled
        ForwardGrade2.Text = My.Resources.Strings.ForwardWithGrade2
        ConfirmButton.Text = My.Resources.Strings.NextI
        CancellButton.Text = My.Resources.Strings.Cancel
    End Sub

    Private Sub CancelClicked(sender As Object, e As EventArgs) Handles CancellButton.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a modally shown form, which happens on every branch.
    ''' </summary>
    Private Sub ConfirmClicked(sender As Object, e As EventArgs) Handles ConfirmButton.Click
        If ForwardTranslationOn.Checked Then
            FileHandler.LastForward = 1
            FileHandler.ForwardTranslation = True
            SendCommand(Commands.FORWARD_GRADE_1, 0, False, True)
            SendCommand(Commands.FORWARD_TRANSLATION, 0, False, True)

        ElseIf ForwardGrade2.Checked Then
            FileHandler.LastForward = 2
            FileHandler.ForwardTranslation = True
            SendCommand(Commands.FORWARD_GRADE_2, 0, False, True)
            SendCommand(Commands.FORWARD_TRANSLATION, 0, False, True)

        Else 'no forward translation selected
            FileHandler.LastForward = 0
            FileHandler.ForwardTranslation = False
        End If
        DialogResult = DialogResult.OK
    End Sub

End Class
