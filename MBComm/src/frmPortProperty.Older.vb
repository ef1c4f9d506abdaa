' A modal dialog for editing serial port settings. The two-argument ShowDialog receives the
' caller's PortParameters and keeps it in PortParams before the form loads. Load then fills the
' controls from PortParams and from the terminal form's serial control. The flow radio buttons
' record the chosen handshake in iFlow, and the OK button writes back the speed and the USB
' option.
Option Strict Off
Option Explicit On
Imports System.IO.Ports
Imports MBUtils
Public Class frmPortProperty
  Inherits System.Windows.Forms.Form

	Dim SpeedStr As String
  Dim iFlow As Integer
	''' <summary>
	''' Set only by the ShowDialog overload, so that overload must be the entry point for Load to
	''' find a value here.
	''' </summary>
	Dim PortParams As PortParameters

#Region "Windows Event handlers "

  Private Sub frmPortProperty_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    Me.Text = LoadString(250)
    GroupBox1.Text = LoadString(252)
    GroupBox2.Text = LoadString(253)
    Label1.Text = LoadString(254)
    Label2.Text = LoadString(255)
    cboParity.Items.Add(LoadString(256))
    cboParity.Items.Add(LoadString(257))
    cboParity.Items.Add(LoadString(258))
    cboParity.Items.Add(LoadString(259))
    cboParity.Items.Add(LoadString(260))
    GroupBox3.Text = LoadString(262)
    optFlow0.Text = LoadString(263)
    optFlow2.Text = LoadString(256)
    Button2.Text = LoadString(26)
    Label3.Text = LoadString(261)
    GroupBox4.Text = LoadString(313)
    CheckBoxSafeUSB.Text = LoadString(316)
    GroupBoxAdvanced.Text = LoadString(317)

    ' The speed comes from the caller's parameters, but parity, data bits, stop bits and handshake
    ' below come from the terminal's serial control.
    cboSpeed.Text = PortParams.BaudRate.ToString
    SpeedStr = cboSpeed.Text
    ' The indexes match the order the parity strings were added above, so Parity.Odd selects index
    ' 2, the third string. A value not listed leaves the box with no selection.
    Select Case frmTerminal.DefInstance.AxMSCom.Parity
      Case Parity.None
        cboParity.SelectedIndex = 0
      Case Parity.Even ''Even
        cboParity.SelectedIndex = 1
      Case Parity.Odd ''odd
        cboParity.SelectedIndex = 2
      Case Parity.Mark ''mark
        cboParity.SelectedIndex = 3
      Case Parity.Space ''space
        cboParity.SelectedIndex = 4
    End Select
    cboDataBits.Text = frmTerminal.DefInstance.AxMSCom.DataBits.ToString
    cboStopBits.Text = frmTerminal.DefInstance.AxMSCom.StopBits.ToString
    iFlow = frmTerminal.DefInstance.AxMSCom.Handshake
    ' A handshake value not matched here leaves every flow button unchecked, while iFlow still
    ' holds that value.
    Select Case iFlow
      Case Handshake.None
        optFlow2.Checked = True
      Case Handshake.XOnXOff
        optFlow1.Checked = True
      Case Handshake.RequestToSend
        optFlow0.Checked = True
      Case Handshake.RequestToSendXOnXOff
        optFlow3.Checked = True
    End Select
    CheckBoxSafeUSB.Checked = Options.Caltelio.Port.USBReliableTransfer
  End Sub
#End Region

#Region "Control Events"
	''' <summary>
	''' Each click overwrites iFlow, so the last button clicked decides its value.
	''' </summary>
	Private Sub optFlow0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFlow0.Click
		iFlow = Handshake.RequestToSend
	End Sub

	Private Sub optFlow1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFlow1.Click
		iFlow = Handshake.XOnXOff
	End Sub

	Private Sub optFlow2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFlow2.Click
		iFlow = Handshake.None
	End Sub

	Private Sub optFlow3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFlow3.Click
		iFlow = Handshake.RequestToSendXOnXOff
	End Sub

	''' <summary>
	''' Only the speed and the USB option are stored here. A speed typed into the box that is not
	''' a whole number keeps the dialog open, and nothing is stored.
	''' </summary>
	Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
		Dim speed As Integer
		' TryParse rejects text such as "9600.5" or an empty box, so the Convert calls below
		' cannot fail on format.
		If Not Integer.TryParse(cboSpeed.Text, speed) Then Me.DialogResult = System.Windows.Forms.DialogResult.None : Exit Sub
		PortParams.BaudRate = Convert.ToInt32(cboSpeed.Text)
    PortParams.BaudRate = Convert.ToInt32(cboSpeed.Text)
    Options.Caltelio.Port.USBReliableTransfer = CheckBoxSafeUSB.Checked
    Me.Close()
  End Sub

  ''' <summary>
  ''' Closes without touching PortParams or the USB option.
  ''' </summary>
  Private Sub Button2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2.Click
    Me.Close()
  End Sub
#End Region

  ''' <summary>
  ''' Stores the parameters before calling the base ShowDialog, which raises Load.
  ''' </summary>
  Public Overloads Function ShowDialog(ByVal parent As System.Windows.Forms.IWin32Window, ByVal pparams As PortParameters) As System.Windows.Forms.DialogResult
    PortParams = pparams
    Return MyBase.ShowDialog(parent)
  End Function
End Class
