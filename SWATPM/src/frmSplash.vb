' Splash form that closes itself when its timer ticks or its button is clicked, and keeps a shared
' default instance. DefInstance creates a fresh form whenever the stored one is missing or
' disposed. The constructor stores itself as that instance while DefInstance is building it, or
' else when the form is the assembly's start-up type.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace SWAT_PM
Friend Partial Class frmSplash
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            ' True only while DefInstance is constructing, so the new form records itself as the
            ' default.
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

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmSplash
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmSplash
        Get
            ' A disposed form cannot be shown again, so a closed splash is replaced with a new one
            ' here.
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
        mCommon.TopMost(Me)
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub

End Class
End Namespace
