Partial Friend Class FrmTerminal
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private ShowDataHandler As ShowDataDelegate
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ReplyEndTimer As System.Windows.Forms.Timer
	Public WithEvents WaitTimer As System.Windows.Forms.Timer
	Public WithEvents KoreanKeyTimer As System.Windows.Forms.Timer
	Public WithEvents ConnectTimeTimer As System.Windows.Forms.Timer
	Public WithEvents ImlToolbarIcons As System.Windows.Forms.ImageList
	Public WithEvents _imgNotConnected_0 As System.Windows.Forms.PictureBox
	Public WithEvents _imgConnected_0 As System.Windows.Forms.PictureBox
	Public WithEvents _Frame1_0 As System.Windows.Forms.Panel
	Public WithEvents CaltelioStatusLabel As System.Windows.Forms.TextBox
	Public WithEvents _imgNotConnected_1 As System.Windows.Forms.PictureBox
	Public WithEvents _imgConnected_1 As System.Windows.Forms.PictureBox
	Public WithEvents _Frame1_1 As System.Windows.Forms.Panel
	Public WithEvents EmbosserStatusLabel As System.Windows.Forms.TextBox
	Public WithEvents MainToolbar As System.Windows.Forms.ToolBar
	Public Frame0(2) As System.Windows.Forms.Panel
	Public ImgConnected0() As System.Windows.Forms.PictureBox
	Public ImgNotConnected0() As System.Windows.Forms.PictureBox
	Public WithEvents MnuReceiveFile As System.Windows.Forms.MenuItem
	Public WithEvents MnuDisplayFile As System.Windows.Forms.MenuItem
	Public WithEvents Bar0 As System.Windows.Forms.MenuItem
	Public WithEvents MnuSendText As System.Windows.Forms.MenuItem
	Public WithEvents MnuEmbossFile As System.Windows.Forms.MenuItem
	Public WithEvents Bar1 As System.Windows.Forms.MenuItem
	Public WithEvents MnuChatMode As System.Windows.Forms.MenuItem
	Public WithEvents MnuUpgradeMB As System.Windows.Forms.MenuItem
	Public WithEvents Bar2 As System.Windows.Forms.MenuItem
	Public WithEvents MnuSaveScreen As System.Windows.Forms.MenuItem
	Public WithEvents MnuClearScreen As System.Windows.Forms.MenuItem
	Public WithEvents Bar3 As System.Windows.Forms.MenuItem
	Public WithEvents MnuFileExit As System.Windows.Forms.MenuItem
	Public WithEvents MnuFile As System.Windows.Forms.MenuItem
	Public WithEvents MnuMBConnect As System.Windows.Forms.MenuItem
	Public WithEvents MnuMBDisconnect As System.Windows.Forms.MenuItem
	Public WithEvents MnuMimicConnect As System.Windows.Forms.MenuItem
	Public WithEvents MnuMimicDisconnect As System.Windows.Forms.MenuItem
	Public WithEvents MnuMBMemory As System.Windows.Forms.MenuItem
	Public WithEvents Bar4 As System.Windows.Forms.MenuItem
	Public WithEvents MnuCalteLio As System.Windows.Forms.MenuItem
	Public WithEvents MnuHelpAbout As System.Windows.Forms.MenuItem
	Public WithEvents MnuHelpTopics As System.Windows.Forms.MenuItem
	Public WithEvents MnuHelp As System.Windows.Forms.MenuItem
	Public MainMenu1 As System.Windows.Forms.MainMenu
	Public WithEvents TxtTerm As System.Windows.Forms.RichTextBox
	Public WithEvents Settings As System.Windows.Forms.StatusBarPanel
	Public WithEvents ConnectTime As System.Windows.Forms.StatusBarPanel
	Public WithEvents SbrStatus As System.Windows.Forms.StatusBar
	Public WithEvents Status As System.Windows.Forms.StatusBarPanel
	Public WithEvents MnuPortSettings As System.Windows.Forms.MenuItem
	Public WithEvents MenuTools As System.Windows.Forms.MenuItem
	Public WithEvents OpenLogFile As System.Windows.Forms.ToolBarButton
	Public WithEvents TransmitTextFile As System.Windows.Forms.ToolBarButton
	Public WithEvents ButtonDisplayFile As System.Windows.Forms.ToolBarButton
	Public WithEvents EmbossFile As System.Windows.Forms.ToolBarButton
	Public WithEvents SaveFile As System.Windows.Forms.ToolBarButton
	Public WithEvents Directory As System.Windows.Forms.ToolBarButton
	Public WithEvents UpgradeMBSoftware As System.Windows.Forms.ToolBarButton
	Public WithEvents AxMSCom As MBSerialPort
	Public WithEvents SepBar3 As System.Windows.Forms.ToolBarButton
	Public WithEvents SepBar4 As System.Windows.Forms.ToolBarButton
	Public WithEvents MenuFonts As System.Windows.Forms.MenuItem
	Public WithEvents MenuSelectFont As System.Windows.Forms.MenuItem
	Public WithEvents ConnectViaInternet As System.Windows.Forms.MenuItem
	Public WithEvents MnuMBInternetDisconnect As MenuItem
	Public WithEvents MenuLanguage As System.Windows.Forms.MenuItem
#End Region 
	Private Shared m_vb6FormDefInstance As FrmTerminal
	Private Shared m_InitializingDefInstance As Boolean
	Private Const WM_FONTCHANGE As Integer = &H1D
	Private Const LANGID_MASK As Integer = &HFFFF
	Friend SentCharactersCount As Integer
	Private OldEcho As Boolean
	Friend DoProcessShow As Boolean
	Friend ProFinished As Boolean
	Friend MimicDisplay As Boolean
	Friend StartSending As Boolean
	Private ScreenSaved As Boolean
	Private BrlFontInstalled As Boolean
	Private AlreadySend As Boolean
	Private checkIgn As Boolean
	Private realChat As Boolean
	Private polSpecial As Boolean
	Private Connected As Short
	Friend alertResponse As System.Windows.Forms.DialogResult
	Private SelectedFileName As String
	Private AltCode As Short
	Private KorCount As Short
	Private IncomingFileName As String = Nothing
	Private StartTime As Date
	Private flash_wait As Byte
	Private flash_cmd As String
	Private startadd As Long
	Private CurrentEncoding As System.Text.Encoding
	Private ReadOnly AccesibleName As String
	Private ReadOnly col As System.Drawing.Text.PrivateFontCollection
	Private ReadOnly col2 As System.Drawing.Text.PrivateFontCollection
	Private TermSize As Integer
	Private isConnectedNetworkMB As Boolean = False
	Private isMBInternetDisconect_FromSrv_Called As Boolean = False
	<System.STAThread()> Public Shared Sub Main()
		Application.Run(My.Forms.FrmTerminal)
	End Sub
End Class
