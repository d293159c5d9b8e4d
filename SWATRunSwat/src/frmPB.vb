' Shows a looping progress bar form with a single default instance. DefInstance lazily creates one
' shared form and recreates it after disposal, and a timer steps the bar by 10 up to 100 before
' wrapping to 0.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace SWAT_RunSwat
Friend Class frmPB
	Inherits System.Windows.Forms.Form

	Private Shared m_vb6FormDefInstance As frmPB
	Private Shared m_InitializingDefInstance As Boolean

	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			' The flag is True only while DefInstance is constructing, so that construction
			' becomes the default instance.
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' EntryPoint is Nothing for a library assembly, so the check throws and the empty
				' Catch leaves the default instance unset.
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

	Public Shared Property DefInstance() As frmPB
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmPB()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmPB)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	Private Sub frmPB_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		PrgBar.Value = 0
	End Sub
	
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Starting from 0, the bar reads 10, 20 and so on up to 100, then 0 again. This
        ' eleven-tick cycle shows activity rather than real progress.
        If PrgBar.Value < 100 Then
            PrgBar.Value = PrgBar.Value + 10
        Else
            PrgBar.Value = 0
        End If
	End Sub
End Class
End Namespace
