' Shared helpers that switch translation modes by sending fixed command sequences through
' SendCommand. Enabling and disabling backward translation send the same three commands in
' opposite order.
Imports Utils

Public Class CommunicationHelper

    Public Shared Sub DisableBackwardTranslation()
        SendCommand(Commands.BLIT, 0, False, True)
        SendCommand(Commands.BSH, 0, False, True)
        SendCommand(Commands.BACKWARD_TRANSLATION_ON_PREFIX & MBPort, 0, False, True)
    End Sub

    Public Shared Sub EnableBackwardTranslation()
        SendCommand(Commands.BACKWARD_TRANSLATION_ON_PREFIX & MBPort, 0, False, True)
        SendCommand(Commands.BLIT, 0, False, True)
        SendCommand(Commands.BSH, 0, False, True)
    End Sub

    Public Shared Sub DisableForwardTranslation()
        ' A LastForward of 0 is what the options dialog stores for "no forward translation", so
        ' there is nothing to turn off.
        If fileHandler.LastForward = 0 Then Exit Sub
        'Turn off forward translation
        SendCommand(Commands.RESTORE_FACTORY_FORWARD_TRANSLATION_SETTINGS, 0, False, True)
        SendCommand(Commands.FORWARD_TRANSLATION, 0, False, True)
    End Sub

End Class
