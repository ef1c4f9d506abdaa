Option Strict Off
Option Explicit On
''' <summary>
''' A dialog that edits a device version and a serial number held in HVersion, SerialTxt and
''' NoChange, which are declared outside this class. Load selects the radio button that matches the
''' current HVersion code. Confirm writes the chosen code and the serial text back. The class keeps
''' a shared default instance that DefInstance lazily creates and recreates.
''' </summary>
Friend Class PagingSet
	Inherits System.Windows.Forms.Form

    Private Shared m_vb6FormDefInstance As PagingSet
    Private Shared m_InitializingDefInstance As Boolean

    Public Sub New()
        MyBase.New()
        ' A new form becomes the default instance only when DefInstance is creating it, or when
        ' this form's type declares the entry point. Any reflection failure is ignored.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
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

    Public Shared Property DefInstance() As PagingSet
        Get
            ' A disposed form is replaced, so reading DefInstance after the dialog has closed
            ' yields a fresh form.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag tells the constructor to adopt the instance being built.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New PagingSet()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As PagingSet)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub ConfirmClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ConfirmButton.Click
        SerialTxt = ""
        ' Professional maps to "F", Writer to "P", WriterPlus to "W" and LearningSystem to "L". If
        ' no button is checked, HVersion keeps its old value.
        If VersionProfessional.Checked Then
            HVersion = "F"
        ElseIf VersionWriter.Checked Then
            HVersion = "P"
        ElseIf VersionWriterPlus.Checked Then
            HVersion = "W"
        ElseIf VersionLearningSystem.Checked Then
            HVersion = "L"

        End If
        SerialTxt = Text3.Text
        NoChange = False
        ' On a modal form, setting DialogResult closes it, and ShowDialog returns OK.
        DialogResult = Windows.Forms.DialogResult.OK
        Trace.WriteLine(HVersion)
    End Sub
    Private Sub CancelClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancellButton.Click
        ' Closing without setting a result leaves HVersion, SerialTxt and NoChange untouched.
        Close()
    End Sub

    Private Sub PagingSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Resources.Strings.DeviceVersionAndSerialNumber
        VersionGroup.Text = My.Resources.Strings.VersionLabel
        VersionProfessional.Text = My.Resources.Strings.Professional
        VersionWriter.Text = My.Resources.Strings.Writer
        VersionWriterPlus.Text = My.Resources.Strings.WriterPlus
        VersionLearningSystem.Text = My.Resources.Strings.LearningSystem
        SerialNumbersLabel.Text = My.Resources.Strings.SerialNumbersLabel
        CancellButton.Text = My.Resources.Strings.Cancel
        ' The serial box is cleared on every load, so earlier input is never shown again.
        Text3.Text = ""
        Trace.WriteLine(HVersion)
        ' Professional is checked first as the fallback. For example, an HVersion of "X" matches
        ' no case, leaves Professional selected, and becomes "F" on confirm.
        VersionProfessional.Checked = True
        Select Case HVersion
            Case "F"
                VersionProfessional.Checked = True
            Case "P"
                VersionWriter.Checked = True
            Case "W"
                VersionWriterPlus.Checked = True
            Case "L"
                VersionLearningSystem.Checked = True
        End Select
    End Sub

    Private Sub KeyboardHandler(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CancellButton.KeyPress, ConfirmButton.KeyPress, Text3.KeyPress, VersionProfessional.KeyPress, VersionWriter.KeyPress, VersionWriterPlus.KeyPress, VersionLearningSystem.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Esc closes the dialog from any of the handled controls.
        If KeyAscii = 27 Then 'Esc
            Close()
        End If
        ' A zero character code is marked handled, so the control does not process it.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
