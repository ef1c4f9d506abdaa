Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Partial Friend Class PortSelect
	Inherits System.Windows.Forms.Form

    Private Shared m_vb6FormDefInstance As PortSelect
    Private Shared m_InitializingDefInstance As Boolean

    Dim PortParams As PortParameters

    'PortName is made to interact with the Terminal
    'The Name of the Comm Port is passed here
    Public Property PortName() As String
    Public Property SettingsButtonEnabled As Boolean
        Get
            Return SettingsButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            SettingsButton.Enabled = value
        End Set
    End Property

	Private Sub ChangedSelectedPort(eventSender As Object, eventArgs As EventArgs) Handles PortSelectionCombo.SelectedIndexChanged
		If DirRet = 0 Then
			If PortSelectionCombo.Text.IndexOf("Emulator - ") >= 0 Then
				If PortSelectionCombo.Text.IndexOf("S1") >= 0 Then
                    ' mbEmulatorMode is 1, 2 or 3 for the S1, S2 and USB emulators, and 0 for a
                    ' real port.
                    mbEmulatorMode = 1
                    FrmTerminal.AccessibleName = "s1"
                ElseIf PortSelectionCombo.Text.IndexOf("S2") >= 0 Then
                    mbEmulatorMode = 2
                    FrmTerminal.AccessibleName = "s2"
                ElseIf PortSelectionCombo.Text.IndexOf("USB") >= 0 Then
                    mbEmulatorMode = 3
                    FrmTerminal.AccessibleName = "usb"
                End If
            Else
                mbEmulatorMode = 0
                PortName = StringExtensions.SubStr(PortSelectionCombo.Text, 0, PortSelectionCombo.Text.IndexOf(" "))
                ' 14 is the length of "Caltelio (USB)", so this checks the end of the item
                ' text.
                If (StringExtensions.SubStr(PortSelectionCombo.Text, PortSelectionCombo.Text.Length - 14, 0) = "Caltelio (USB)") Then
                    FrmTerminal.AccessibleName = "usb"
                Else
                    'need to look only before the blank char
                    Dim blankIdx As Integer = PortSelectionCombo.Text.IndexOf(" ")
                    FrmTerminal.DefInstance.AccessibleName = StringExtensions.SubStr(PortSelectionCombo.Text, 0, blankIdx)
                    If (MBNewVersion = True) Then
                        MBPort = "s1"
                    Else
                        MBPort = "cs"
                    End If
                End If
            End If
        End If
	End Sub

	Private Sub SettingsClicked(eventSender As Object, eventArgs As EventArgs) Handles SettingsButton.Click
		Dim Settings As New FrmPortProperty
		' The same PortParameters object given to ShowDialog is passed on; PortParams is Nothing
		' if this form was shown by another overload.
		Settings.ShowDialog(Me, PortParams)
		Settings.Dispose()
    End Sub


    '===========================================================
    'This is called when the form is loaded. Not all of the
    'options are set. The port is not passed back until the
    'user presses OK
    '===========================================================
    Private Sub PortSelect_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
		Dim RegPortInfo As RegistryKey
        Dim selIndex As Integer

		' While DirRet is 1, ChangedSelectedPort ignores the selection changes that loading the
		' list causes; it is set back to 0 only after loading ends.
		DirRet = 1

		' The designer's fixed Com1 to com8 entries are dropped, so the list holds only ports
		' named in the registry.
		PortSelectionCombo.Items.Clear()

		'Get the set of ports available
		RegPortInfo = Registry.LocalMachine.OpenSubKey("Hardware\Devicemap\Serialcomm")
        Dim LoadPort As Boolean

        If (Not RegPortInfo Is Nothing) Then
            Dim usbIndex As Integer = -1
            'Store the hive key, to read the subkeys and values
            Dim CommPorts As String() = RegPortInfo.GetValueNames()

            Dim IElement As String
            Dim PosSlash As Integer
            Dim component As String
            Dim IElementCount As Integer = CommPorts.Length
            If IElementCount > 0 Then
                For ICnt As Integer = 0 To IElementCount - 1
                    IElement = CommPorts(ICnt)
                    PosSlash = IElement.LastIndexOf("\"c)
                    If PosSlash >= 0 Then
                        ' Only the device name after the last backslash is kept, lowercased, e.g.
                        ' "\Device\Slabser0" becomes "slabser0".
                        IElement = StringExtensions.SubStr(IElement, PosSlash + 1, 0).ToLower()
                    End If

                    'Device names starting with slab, sila or vcp are the USB to UART bridge
                    If (StringExtensions.SubStr(IElement, 0, 6) = "serial" Or StringExtensions.SubStr(IElement, 0, 3) = "com") Then
                        ' Plain serial or com devices get no description, so their item is the
                        ' port name and spaces.
                        IElement = ""
                    ElseIf (StringExtensions.SubStr(IElement, 0, 4) = "slab" Or StringExtensions.SubStr(IElement, 0, 4) = "sila" Or StringExtensions.SubStr(IElement, 0, 3) = "vcp") Then
                        usbIndex = ICnt
                        IElement = "Caltelio (USB)"
                    End If

                    component = CStr(RegPortInfo.GetValue(CommPorts(ICnt)))
                    ' Each item is the port, four spaces, then the description, e.g. "COM3
                    ' Caltelio (USB)", so the text before the first space is always the port
                    ' name. Item index equals ICnt, which usbIndex relies on.
                    PortSelectionCombo.Items.Add(component & "    " & IElement)

                    ' PortName - Main Comm port name <COM3>
                    ' component - combox values
                    If (component = PortName) Then

                        ' Only the first registry entry matching the saved port is selected; later
                        ' matches only keep LoadPort True.
                        If (LoadPort = False) Then
                            PortSelectionCombo.SelectedIndex = ICnt
                            If (StringExtensions.SubStr(PortSelectionCombo.Text, PortSelectionCombo.Text.Length - 14, 0) = "Caltelio (USB)") Then
                                FrmTerminal.AccessibleName = "usb"
                            Else
                                ' Comm port name <COM3> with the combox values <component> are matched
                                PosSlash = PortSelectionCombo.Text.IndexOf(" ")
                                FrmTerminal.AccessibleName = StringExtensions.SubStr(PortSelectionCombo.Text, 0, PosSlash)
                                FrmTerminal.DefInstance.AccessibleName = StringExtensions.SubStr(PortSelectionCombo.Text, 0, PosSlash)
                                'based on version number, default to s1 or cs
                                If (MBNewVersion = True) Then
                                    MBPort = "s1"
                                Else
                                    MBPort = "cs"
                                End If
                            End If
                        End If
                        LoadPort = True
                    End If

                Next ICnt

                ' Portselection not done
                If (LoadPort = False) Then
                    ' IElementCount is above zero here, so index 0 exists. A USB bridge, if
                    ' listed, is chosen over it.
                    PortSelectionCombo.SelectedIndex = 0
                    For selIndex = 0 To PortSelectionCombo.Items.Count - 1
                        If (Convert.ToString(PortSelectionCombo.Items(selIndex)).Contains("Caltelio (USB)")) Then
                            PortSelectionCombo.SelectedIndex = selIndex
                            Exit For
                        End If
                    Next

                    If (StringExtensions.SubStr(PortSelectionCombo.Text, PortSelectionCombo.Text.Length - 14, 0) = "Caltelio (USB)") Then
                        FrmTerminal.AccessibleName = "usb"
                    Else
                        'usb not found, use the selected port
                        FrmTerminal.DefInstance.AccessibleName = StringExtensions.SubStr(PortSelectionCombo.Text, 0, PortSelectionCombo.Text.IndexOf(" "))
                        MBPort = If(MBNewVersion = True, "s1", "cs")
                    End If

                End If

                ' With no saved port, the last bridge found in the registry is selected.
                If (PortName Is Nothing) Then
                    If (usbIndex >= 0) Then
                        PortSelectionCombo.SelectedIndex = usbIndex
                        FrmTerminal.AccessibleName = "usb"
                    End If
                End If
                ' PortName now holds only the port part of whichever item is selected, e.g.
                ' "COM3".
                PortName = StringExtensions.SubStr(PortSelectionCombo.Text, 0, PortSelectionCombo.Text.IndexOf(" "))
            End If
            RegPortInfo.Close()
        End If

		' Captions are replaced from resources, so the designer texts are never seen.
		Me.Text = My.Resources.Strings.SelectPCCommunicationPort
        ConfirmButton.Text = My.Resources.Strings.OK
        CancellButton.Text = My.Resources.Strings.Cancel
        SettingsButton.Text = My.Resources.Strings.Settings
        PortNumberWindow.Text = My.Resources.Strings.PortNumber
        SelectLabel.Text = My.Resources.Strings.SelectLabel
        DirRet = 0
	End Sub

    Public Overloads Function ShowDialog(ByVal parent As IWin32Window, pparams As PortParameters) As DialogResult
        PortParams = pparams
        ' PortName must be set before MyBase.ShowDialog, because Load compares each listed port
        ' with it.
        PortName = PortParams.PortName
        Dim res As DialogResult = MyBase.ShowDialog(parent)
        If (res = DialogResult.OK) Then
            ' The caller's PortParameters changes only on OK; Cancel leaves its PortName as it
            ' was.
            PortParams.PortName = PortName
        End If
        Return res
    End Function

    Public Sub SetSelectedTextToEmulatorUSB(pparams As PortParameters)
        mbEmulatorMode = 3
        FrmTerminal.DefInstance.AccessibleName = "usb"
    End Sub
End Class

Public Class PortParameters
    Public BaudRate As Integer
    Public PortName As String
End Class
