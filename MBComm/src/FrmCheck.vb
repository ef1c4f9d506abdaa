''' <summary>
''' Form with one shared default instance, made lazily by DefInstance or claimed by the constructor.
''' The constructor registers itself while DefInstance is building it, or when this type declares
''' the entry point. The getter rebuilds the instance after disposal.
''' </summary>
Friend Class FrmCheck
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Any failure is swallowed, such as a Nothing EntryPoint, and then no default is
                ' registered.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

#Region "Default Instance"
    Private Shared m_vb6FormDefInstance As FrmCheck
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As FrmCheck
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' This flag makes the constructor register the new form before InitializeComponent
                ' runs.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New FrmCheck()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As FrmCheck)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region
End Class
