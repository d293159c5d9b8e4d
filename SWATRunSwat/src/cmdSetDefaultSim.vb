' Opens the dialog for setting the default simulation as an ArcGIS command. It holds no project
' state of its own. Enabled mirrors the shared bSetup flag, which cmdRunSwat's Enabled sets from
' the DoneModelSetup field of the project's MasterProgress table. So this command stays disabled
' until that getter has read a project whose model setup is marked done.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices

Namespace SWAT_RunSwat
''' <summary>
''' mnuSimulation refers to this command by the ProgId string SWAT_RunSWAT.cmdSetDefaultSim, so the
''' two must change together.
''' </summary>
<ComClass(cmdSetDefaultSim.ClassId, cmdSetDefaultSim.InterfaceId, cmdSetDefaultSim.EventsId), _
 ProgId("SWAT_RunSWAT.cmdSetDefaultSim")> _
Public Class cmdSetDefaultSim
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "5cec1c55-6c25-4f37-a30c-b39452b43fa5"
    Public Const InterfaceId As String = "70d6e204-8d21-4cb3-860b-b33113858a71"
    Public Const EventsId As String = "954bfaca-1a37-45f2-8005-cd8967e94946"
#End Region

    Public Sub New()
        MyBase.New()
        'do not register
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Set Default Simulation"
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
            'Run Swat must be depressed
            If bSetup = True Then
                ' bSetup is not refreshed here; if cmdRunSwat has not polled since the project
                ' changed, the previous value is returned.
                Enabled = True
            Else
                Enabled = False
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
            Name = "Set Default Simulation"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A fresh modal form is built per click and kept in a shared variable; ShowDialog returns
        ' only when it closes.
        frmSetDefaultSimForm = New frmSetDefault
        frmSetDefaultSimForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Overwrites the shared application reference that the other SWAT commands also set.
        m_pApp = hook

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
