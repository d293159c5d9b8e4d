''' <summary>
''' Splash form that closes itself on the first tick of its timer or when Command1 is clicked.
''' Shared fields hold one default instance, reached through DefInstance and recreated after
''' disposal. The constructor records itself as that instance only when none exists yet.
''' </summary>
Friend Class frmSplash
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        ' Only an instance created while no default exists can become the default; later instances
        ' leave it unchanged.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                ' The DefInstance getter raises this flag while it constructs, so the form it
                ' builds is recorded here before the getter returns.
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

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmSplash
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmSplash
        Get
            ' A disposed form cannot be shown again, so after the splash has closed the next
            ' access builds a fresh one.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmSplash()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmSplash)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Timer1.Interval = 1
        Me.Close()
    End Sub

    Private Sub frmSplash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Call mCommon.TopMost(Me)

    End Sub
    ''' <summary>
    ''' Closing on the first tick makes the timer's interval the length of time the splash stays up.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

        Me.Close()

    End Sub

End Class
