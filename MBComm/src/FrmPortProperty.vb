Imports MBUtils
Imports MBUtils.CaltelioTracing
Imports System.IO.Ports

Public Class FrmPortProperty

	''' <summary>
	''' Written in Load but not read anywhere else in this class.
	''' </summary>
	Private SpeedStr As String
	''' <summary>
	''' Holds the flow-control choice as a Handshake value. The radio-button Click handlers only
	''' record the choice here, and ConfirmClicked is what applies it to the port.
	''' </summary>
	Private iFlow As Integer
	''' <summary>
	''' Supplies the baud rate shown in the dialog and receives the new one on OK. It must be set
	''' through the ShowDialog overload before the form loads, because Load reads it.
	''' </summary>
	Private PortParams As PortParameters

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

	Private Sub FrmPortProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Captions, labels and parity names come from localized string resources, so the dialog
		' follows the UI culture.
		Me.Text = My.Resources.Strings.CommunicationPortSettings
		CommunicationSpeedBox.Text = My.Resources.Strings.CommunicationSpeed
		ConnectionPreferencesBox.Text = My.Resources.Strings.ConnectionPreferences
		DataBitsLabel.Text = My.Resources.Strings.DataBitsLabel
		ParityLabel.Text = My.Resources.Strings.ParityLabel
		' The order of these items defines the parity index. The Select in Load and IndexToParity
		' both depend on None, Even, Odd, Mark, Space being at 0 to 4.
		ParityCombo.Items.Add(My.Resources.Strings.None) '0
		ParityCombo.Items.Add(My.Resources.Strings.Even) '1
		ParityCombo.Items.Add(My.Resources.Strings.Odd) '2
		ParityCombo.Items.Add(My.Resources.Strings.Mark) '3
		ParityCombo.Items.Add(My.Resources.Strings.Space) '4

		FlowControlBox.Text = My.Resources.Strings.FlowControl
		FlowOptionHardware.Text = My.Resources.Strings.Hardware
		FlowOptionNone.Text = My.Resources.Strings.None
		CancellButton.Text = My.Resources.Strings.Cancel
		StopBitsLabel.Text = My.Resources.Strings.StopBitsLabel
		BufferSizeBox.Text = My.Resources.Strings.BufferSize
        CheckBoxSafeUSB.Text = My.Resources.Strings.SafeUSBTransfer
        GroupBoxAdvanced.Text = My.Resources.Strings.AdvancedSettings

		' Baud rate is taken from PortParams, while every other setting is read from the
		' terminal's port object.
		SpeedCombo.Text = PortParams.BaudRate.ToString()
		SpeedStr = SpeedCombo.Text

		' If the port reports a parity not listed here, no item is selected and SelectedIndex
		' stays at its default.
		Select Case FrmTerminal.DefInstance.AxMSCom.Parity
			Case Parity.None
				ParityCombo.SelectedIndex = 0
			Case Parity.Even
				ParityCombo.SelectedIndex = 1
			Case Parity.Odd
				ParityCombo.SelectedIndex = 2
			Case Parity.Mark
				ParityCombo.SelectedIndex = 3
			Case Parity.Space
				ParityCombo.SelectedIndex = 4
		End Select


		DataBitsCombo.Text = FrmTerminal.DefInstance.AxMSCom.DataBits.ToString()
        ' StopBitToIndex returns 0 for any value it does not list, so such a setting shows as
        ' "One".
        StopBitsCombo.SelectedIndex = StopBitToIndex(FrmTerminal.DefInstance.AxMSCom.StopBits)

        ' iFlow starts from the port's current handshake, so pressing OK without clicking a flow
        ' option writes the same value back. The Handshake values must match the four Click
        ' handlers.
        iFlow = FrmTerminal.DefInstance.AxMSCom.Handshake
		Select Case iFlow
			Case Handshake.None
				FlowOptionNone.Checked = True
			Case Handshake.XOnXOff
				FlowOptionXonXoff.Checked = True
			Case Handshake.RequestToSend
				FlowOptionHardware.Checked = True
			Case Handshake.RequestToSendXOnXOff
				FlowOptionXonRts.Checked = True
		End Select
        CheckBoxSafeUSB.Checked = Options.Caltelio.Port.USBReliableTransfer
    End Sub

	''' <summary>
	''' Each flow option Click handler stores its Handshake value. These values mirror the cases in
	''' Load.
	''' </summary>
	Private Sub ClickFlowHardware(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlowOptionHardware.Click
		iFlow = Handshake.RequestToSend
	End Sub

	Private Sub ClickFlowXonXoff(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlowOptionXonXoff.Click
		iFlow = Handshake.XOnXOff
	End Sub

	Private Sub ClickFlowNone(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlowOptionNone.Click
		iFlow = Handshake.None
	End Sub

	Private Sub ClickFlowXonRts(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlowOptionXonRts.Click
		iFlow = Handshake.RequestToSendXOnXOff
	End Sub

	Private Sub ConfirmClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmButton.Click
        ' set the baud rate
        PortParams.BaudRate = System.Convert.ToInt32(SpeedCombo.Text)
        FrmTerminal.DefInstance.AxMSCom.Handshake = iFlow
        PortParams.BaudRate = System.Convert.ToInt32(SpeedCombo.Text)
        ' DataBitsCombo.Text is a string, so this assignment relies on implicit conversion to the
        ' DataBits property type.
        FrmTerminal.DefInstance.AxMSCom.DataBits = DataBitsCombo.Text
        FrmTerminal.DefInstance.AxMSCom.StopBits = IndexToStopBit(StopBitsCombo.SelectedIndex)
        FrmTerminal.DefInstance.AxMSCom.Parity = IndexToParity(ParityCombo.SelectedIndex)
        ' The safe-USB checkbox is stored in the application options, not on the port.
        Options.Caltelio.Port.USBReliableTransfer = CheckBoxSafeUSB.Checked
        Me.Close()
    End Sub

    ''' <summary>
    ''' The index must follow the StopBits combo's item order. Any index other than 0, 1 or 2 falls
    ''' through and returns StopBits.None, the enum's default value.
    ''' </summary>
    Private Function IndexToStopBit(ByVal index As Integer) As StopBits
        Select Case index
            Case 0
                Return StopBits.One
            Case 1
                Return StopBits.OnePointFive
            Case 2
                Return StopBits.Two
        End Select
    End Function

    Private Function StopBitToIndex(ByVal stopBit As StopBits) As Integer
        Select Case stopBit
            Case StopBits.One
                Return 0
            Case StopBits.OnePointFive
                Return 1
            Case StopBits.Two
                Return 2
        End Select
    End Function

    ''' <summary>
    ''' An index outside 0 to 4, such as -1 when nothing is selected, falls through and returns the
    ''' default value 0, which is Parity.None.
    ''' </summary>
    Private Function IndexToParity(ByVal index As Integer) As Parity
        Select Case index
            Case 0
                Return System.IO.Ports.Parity.None
            Case 1
                Return System.IO.Ports.Parity.Even
            Case 2
                Return System.IO.Ports.Parity.Odd
            Case 3
                Return System.IO.Ports.Parity.Mark
            Case 4
                Return System.IO.Ports.Parity.Space
        End Select
    End Function

	''' <summary>
	''' Closes without writing anything, so a flow option clicked before Cancel is discarded.
	''' </summary>
	Private Sub CancelClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancellButton.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Shadows the base ShowDialog so the caller passes the parameters in. Stores them before
	''' showing the form modally, which is what lets Load find them.
	''' </summary>
	Public Shadows Function ShowDialog(ByVal parent As System.Windows.Forms.IWin32Window, ByVal pparams As PortParameters) As Windows.Forms.DialogResult
		PortParams = pparams
		Return MyBase.ShowDialog(parent)
	End Function
End Class
