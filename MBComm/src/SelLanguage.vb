' Dialog for choosing a language table for the file named in SendFileName. The fourth character of
' that name picks the series, which decides which languages follow the three English entries. On
' load it fills the combo and turns the shared SLanguage table number into a combo index. On
' confirm it turns the chosen index back into a table number and clears NoChange. A single default
' instance is kept through DefInstance and recreated when it is missing or disposed.
Option Strict Off
Option Explicit On
Friend Class SelLanguage
    Inherits System.Windows.Forms.Form
    Private Shared m_vb6FormDefInstance As SelLanguage
    ''' <summary>
    ''' Set only while DefInstance is constructing a form, so the constructor registers that form as
    ''' the default instance.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Any exception from the entry-point check is swallowed, for instance when
                ' EntryPoint is Nothing, so construction still completes.
                Try
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub
    Public Shared Property DefInstance() As SelLanguage
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New SelLanguage()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As SelLanguage)
            m_vb6FormDefInstance = Value
        End Set
    End Property
    Private Sub ConfirmButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ConfirmButton.Click
        ' Indices 0 to 2 are the English entries and equal the table number in every series.
        ' Higher indices are shifted past tables the series lacks. Series C: index 3 gives 5.
        ' Series D: index 3 gives 4. Series E: index 3 gives 4 and index 4 gives 7. Series G: only
        ' 5 gives 7. Series S: 4 and 5 give 6 and 7.
        SLanguage = LanguageCombo.SelectedIndex
        If SLanguage > 2 Then
            ' Mid is 1-based, so this reads the same character as ToUpper()(3) in
            ' SelLanguage_Load.
            Select Case Mid(SendFileName, 4, 1).ToUpper
                Case "C"
                    SLanguage = SLanguage + 2
                Case "D"
                    SLanguage = SLanguage + 1
                Case "E"
                    If SLanguage = 3 Then
                        SLanguage = 4
                    Else
                        SLanguage = 7
                    End If
                Case "G"
                    If SLanguage > 4 Then
                        SLanguage = SLanguage + 2
                    End If
                Case "S"
                    If SLanguage > 3 Then
                        SLanguage = SLanguage + 2
                    End If
            End Select
        End If
        ' A False value marks that a selection was confirmed. Load sets it to True.
        NoChange = False
        Close()
    End Sub
    ''' <summary>
    ''' Closing here leaves SLanguage unchanged and NoChange True, as load left them.
    ''' </summary>
    Private Sub CancellButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancellButton.Click
        Close()
    End Sub
    Private Sub SelLanguage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LanguageCombo.Items.Clear()
        LanguageCombo.Items.Add(My.Resources.Strings.EnglishAustralia)
        LanguageCombo.Items.Add(My.Resources.Strings.EnglishUK)
        LanguageCombo.Items.Add(My.Resources.Strings.EnglishUSA)
        ' This needs SendFileName to have at least four characters, otherwise indexing throws.
        ' With Option Strict Off, the Char is compared to the one-letter strings.
        Select Case SendFileName.ToUpper()(3)
            Case "A"
                LanguageCombo.Items.Add(My.Resources.Strings.French)
                LanguageCombo.Items.Add(My.Resources.Strings.Spanish)
                LanguageCombo.Items.Add(My.Resources.Strings.Italian)
            Case "B"
                LanguageCombo.Items.Add(My.Resources.Strings.Lithuanian)
                LanguageCombo.Items.Add(My.Resources.Strings.Czech)
                LanguageCombo.Items.Add(My.Resources.Strings.Russian)
                LanguageCombo.Items.Add(My.Resources.Strings.German)
                LanguageCombo.Items.Add(My.Resources.Strings.Polish)
                LanguageCombo.Items.Add(My.Resources.Strings.Latvian)
                LanguageCombo.Items.Add(My.Resources.Strings.Slovenian)
            Case "C"
                LanguageCombo.Items.Add(My.Resources.Strings.Brazilian)
                LanguageCombo.Items.Add(My.Resources.Strings.Portuguese)
                LanguageCombo.Items.Add(My.Resources.Strings.Greek)
            Case "D"
                LanguageCombo.Items.Add(My.Resources.Strings.Finnish)
                LanguageCombo.Items.Add(My.Resources.Strings.Swedish)
                LanguageCombo.Items.Add(My.Resources.Strings.Norwegian)
                LanguageCombo.Items.Add(My.Resources.Strings.Dutch)
            Case "E"
                LanguageCombo.Items.Add(My.Resources.Strings.Korean)
                LanguageCombo.Items.Add(My.Resources.Strings.Chinese)
            Case "F"
                LanguageCombo.Items.Add(My.Resources.Strings.Turkish)
            Case "G"
                LanguageCombo.Items.Add(My.Resources.Strings.French)
                LanguageCombo.Items.Add(My.Resources.Strings.Arabic)
                LanguageCombo.Items.Add(My.Resources.Strings.Dutch)
            Case "H"
                LanguageCombo.Items.Add(My.Resources.Strings.SriLanka)
            Case "S"
                LanguageCombo.Items.Add(My.Resources.Strings.French)
                LanguageCombo.Items.Add(My.Resources.Strings.Canadian)
                LanguageCombo.Items.Add(My.Resources.Strings.German)
        End Select
        ' Reverses the mapping in ConfirmButton_Click, e.g. series C table 5 shows at index 3. Series
        ' A, B, F and H use SLanguage unchanged.
        Dim language As Integer = SLanguage
        If language > 2 Then
            Select Case SendFileName.ToUpper()(3)
                Case "C"
                    language = SLanguage - 2
                Case "D"
                    language = SLanguage - 1
                Case "E"
                    If SLanguage = 4 Then
                        language = 3
                    Else
                        language = 4
                    End If
                Case "G"
                    ' G only shifts table numbers above 4, so tables 3 and 4 show at indices 3 and
                    ' 4.
                    If language > 4 Then
                        language = SLanguage - 2
                    End If
                Case "S"
                    If language > 3 Then
                        language = SLanguage - 2
                    End If
                Case "F"
            End Select
        End If
        ' The resulting index must exist among the items just added, otherwise the setter throws.
        LanguageCombo.SelectedIndex = language
        NoChange = True
    End Sub
End Class
