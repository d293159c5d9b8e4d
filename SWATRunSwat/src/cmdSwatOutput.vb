' Opens the Read SWAT Output dialog as an ArcGIS command, and mnuSimulation lists it by its
' ProgId. OnCreate stores the host application in the shared m_pApp, and OnClick builds the form
' and shows it modally.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Namespace SWAT_RunSwat

''' <summary>
''' The menu definition finds this command by the ProgId SWAT_RunSWAT.cmdSwatOutput, so changing it
''' breaks that menu entry.
''' </summary>
<ComClass(cmdSwatOutput.ClassId, cmdSwatOutput.InterfaceId, cmdSwatOutput.EventsId), _
 ProgId("SWAT_RunSWAT.cmdSwatOutput")> _
Public Class cmdSwatOutput
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "97CE444E-BADA-45E2-BA50-63946D515312"
    Public Const InterfaceId As String = "E3428D4D-F520-4E5C-9F58-F829DE42D705"
    Public Const EventsId As String = "46D905ED-E719-44B6-AB51-5B14DFDCB990"
#End Region

    Public Sub New()
        MyBase.New()
        'do not register
    End Sub

    ''' <summary>
    ''' An empty getter returns its type's default, so the command supplies no bitmap, help, message
    ''' or tooltip and is never shown checked.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Read SWAT Output"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If bSwatRun = True Then
                Enabled = True
            Else
                Enabled = True
            End If
        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Read SWAT Output"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A new instance is made on each click; ShowDialog keeps the form modal and blocks the
        ' host window until it is closed.
        frmSwatOutputForm = New frmSwatOutput
        frmSwatOutputForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' hook is the host application object. Storing it in the shared m_pApp means the most
        ' recently created command sets the reference that cmdRunSwat's Enabled reads.
        m_pApp = hook

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
