' Provides the Read SWAT Output command, whose ProgId is the item at position 1 of the SWAT
' Simulation menu in mnuSimulation. It is enabled only while the shared bSwatRun flag is True.
' OnCreate keeps the host hook in the shared m_pApp, and OnClick opens frmSwatOutput modally.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_RunSwat
''' <summary>
''' Unlike cmdSensitivity, this class has no COM registration functions, so it is not added to a
''' component category here; the menu reaches it through its ProgId.
''' </summary>
<ComClass("97CE444E-BADA-45E2-BA50-63946D515312", "E3428D4D-F520-4E5C-9F58-F829DE42D705", "46D905ED-E719-44B6-AB51-5B14DFDCB990"), ProgId("SWAT_RunSWAT.cmdSwatOutput")> _
Public Class cmdSwatOutput
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ' Set the caption of the command
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Read SWAT Output"
        End Get
    End Property
    ''' <summary>
    ''' Getters with no body return defaults: 0 for Bitmap and False for Checked.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Tools"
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
            Return "Read SWAT Output"

        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' Each click creates a fresh form and blocks until it closes; the shared frmSwatOutputForm
        ' holds the latest one.
        frmSwatOutputForm = New frmSwatOutput
        frmSwatOutputForm.ShowDialog()
    End Sub


    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

        m_pApp = hook

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property

End Class
End Namespace
