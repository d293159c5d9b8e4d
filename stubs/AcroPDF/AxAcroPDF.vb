' Stand-in for the PDF viewer ActiveX control's wrapper (AxAcroPDFLib.AxAcroPDF): names the file, renders nothing.

Namespace AxAcroPDFLib

    ''' <summary>A plain viewer: it shows the file path and the page or named destination asked
    ''' for, as text.</summary>
    Public Class AxAcroPDF
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly m_label As New Label
        Private m_src As String = ""
        Private m_namedDest As String = Nothing
        Private m_page As Integer = 0
        Private m_ocxState As AxHost.State

        Public Sub New()
            m_label.Dock = DockStyle.Fill
            m_label.TextAlign = ContentAlignment.MiddleCenter
            Controls.Add(m_label)
            ShowState()
        End Sub

        ''' <summary>The PDF file shown.</summary>
        Public Property src() As String
            Get
                Return m_src
            End Get
            Set(ByVal value As String)
                m_src = value
                ShowState()
            End Set
        End Property

        Public Sub setNamedDest(ByVal namedDest As String)
            m_namedDest = namedDest
            ShowState()
        End Sub

        Public Sub setCurrentPage(ByVal n As Integer)
            m_page = n
            ShowState()
        End Sub

        ''' <summary>The state the designer stores in resources; kept, not read.</summary>
        Public Property OcxState() As AxHost.State
            Get
                Return m_ocxState
            End Get
            Set(ByVal value As AxHost.State)
                m_ocxState = value
            End Set
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Private Sub ShowState()
            Dim s As String = "PDF document: " & If(m_src = "", "(none)", m_src)
            If m_page > 0 Then s &= vbCrLf & "Page " & m_page
            If m_namedDest IsNot Nothing Then s &= vbCrLf & "Destination: " & If(m_namedDest = "", "(start)", m_namedDest)
            m_label.Text = s
        End Sub

    End Class

End Namespace
