''' <summary>
''' Dialog that collects three tracing settings: cell side, flow length threshold and number of
''' trace arcs. Each text box copies valid input into a private field as it changes, and the
''' read-only properties expose those fields. OK passes the three values to persistvar against gxdic
''' and hides the form rather than closing it, so the values stay readable. DefInstance keeps one
''' shared instance, recreating it when it is missing or disposed.
''' </summary>
Friend Class frmURN
    Inherits System.Windows.Forms.Form
    Private m_dblCellside As Double
    Private m_dblThrehold As Double
    Private m_lngTraceArc As Integer

    Public Sub New()
        MyBase.New()
        ' The first instance becomes the default one only when built by DefInstance or when this
        ' form's type declares the program entry point.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' In a library EntryPoint is Nothing, and the resulting exception is ignored
                    ' by the empty Catch.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Call persistvar(gxdic, mxePST.ePST_ntmCellside, m_dblCellside)
        Call persistvar(gxdic, mxePST.ePST_ntmFlowLenThreshold, m_dblThrehold)
        Call persistvar(gxdic, mxePST.ePST_ntmNumTraceArc, m_lngTraceArc)

        ' Hiding keeps the instance alive, so callers can still read cellside, Threshold and
        ' TraceArc.
        Me.Hide()
    End Sub

    Private Sub frmURN_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' No text is assigned to txtNumTracArcs here, so the trace arc count defaults to 30
        ' directly.
        m_lngTraceArc = 30
        ' Setting the text raises TextChanged, which stores 59 in m_dblCellside.
        txtCellside.Text = 59
        ' The default threshold is 1.4 DEM cells, e.g. a cell size of 30 gives 42.
        txtThreshold.Text = frmMainForm.DemCellSize * 1.4
    End Sub

    Private Sub txtCellside_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCellside.TextChanged
        ' Non-numeric text leaves the last valid value in place.
        If IsNumeric(txtCellside.Text) Then m_dblCellside = txtCellside.Text
    End Sub

    Private Sub txtNumTracArcs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNumTracArcs.TextChanged
        If txtNumTracArcs.Text <> vbNullString Then
            ' The bounds check runs before the assignment so an oversized number gives a warning
            ' instead of an overflow.
            If Not IsNumeric(txtNumTracArcs.Text) OrElse CDbl(txtNumTracArcs.Text) > Integer.MaxValue OrElse CDbl(txtNumTracArcs.Text) < Integer.MinValue Then
                MsgBox("input correct value")
                Exit Sub
            End If
            ' The implicit conversion rounds, e.g. "12.6" becomes 13.
            m_lngTraceArc = txtNumTracArcs.Text
            ' Values outside 1 to 32766 raise a warning but are still kept.
            If m_lngTraceArc <= 0 Or m_lngTraceArc >= 32767 Then
                MsgBox("input correct value")
            End If
        End If
    End Sub

    Private Sub txtThreshold_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtThreshold.TextChanged
        If IsNumeric(txtThreshold.Text) Then m_dblThrehold = txtThreshold.Text
    End Sub

    Public ReadOnly Property cellside() As Double
        Get
            cellside = m_dblCellside
        End Get
    End Property

    Public ReadOnly Property Threshold() As Double
        Get
            Threshold = m_dblThrehold
        End Get
    End Property

    Public ReadOnly Property TraceArc() As Integer
        Get
            TraceArc = m_lngTraceArc
        End Get
    End Property

    Public Shared Property DefInstance() As frmURN
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag lets the constructor register the new form as the default instance.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmURN()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set
            m_vb6FormDefInstance = Value
        End Set
    End Property

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmURN
    Private Shared m_InitializingDefInstance As Boolean
#End Region
End Class
