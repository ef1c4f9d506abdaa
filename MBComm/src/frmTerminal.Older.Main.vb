' Sets up the terminal window form and starts the application with it: Main runs the form through
' My.Forms, while the constructor records the first instance as the shared default before building
' its controls, and Dispose releases the designer's component container.
Partial Friend Class frmTerminal
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        ' Only the first instance constructed can become the default; later instances leave the
        ' shared field unchanged.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Any failure while inspecting the entry point is swallowed, so no default
                ' instance is set.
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
        ' Base disposal runs whether or not Disposing is true, after the owned components are
        ' released.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Public WithEvents Text0 As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents tbrToolbar As System.Windows.Forms.ToolBar
    Public WithEvents Frame1 As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents imgConnected As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents imgNotConnected As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents MenuItemFonts As System.Windows.Forms.MenuItem
    Public WithEvents MenuSelectFont As System.Windows.Forms.MenuItem
#End Region

    Private SCount As Integer

    Private ret As Short
    Private preLen As Short

    Private Temp, preStr As String

    Private hSend As Short

    Private hLogFile As Integer

    Public Declare Function GetThreadLocale Lib "kernel32" () As Integer

    Private Declare Function RegisterWindowMessage Lib "user32" Alias "RegisterWindowMessageA" (ByVal lpString As String) As UInteger

    <STAThread()> Public Shared Sub Main()
        ' Application.Run blocks until this form closes, and then Main returns.
        Application.Run(My.Forms.frmTerminal)
    End Sub

End Class
