''' <summary>
''' The timed message window of mxMsgBox. Its designer half is 002's (frmSplash.Designer.vb, linked).
''' </summary>
Friend Class frmSplash
    Private Shared m_vb6FormDefInstance As frmSplash

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Shared ReadOnly Property DefInstance() As frmSplash
        Get
            ' A disposed instance is replaced by a new one, so callers may keep using DefInstance
            ' after an earlier window was disposed.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_vb6FormDefInstance = New frmSplash()
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
    End Property

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    Private Sub frmSplash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        mSWGlobal.TopMost(Me)
        ' The timer starts only once the form loads. The window then closes itself on the first
        ' tick unless Command1 closes it first.
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub
End Class
