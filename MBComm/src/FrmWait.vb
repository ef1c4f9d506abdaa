''' <summary>
''' Wait form reached through a shared default instance; while ShowWait is False, losing activation
''' pushes it back in front of other windows.
''' </summary>
Friend Class FrmWait

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As FrmWait
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As FrmWait
        Get
            ' A closed, disposed form is replaced on next access; the setter can swap or clear the
            ' stored instance.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New FrmWait()
                m_InitializingDefInstance = False
            End If
            Return m_vb6FormDefInstance
        End Get
        Set(ByVal Value As FrmWait)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub FrmWait_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
        If Not ShowWait Then
            Me.BringToFront()
        End If

    End Sub
End Class
