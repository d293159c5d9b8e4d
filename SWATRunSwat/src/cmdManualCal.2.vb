' Exposes the manual calibration helper as an ArcGIS command whose button is enabled only while
' the flag bSwatRun is True, a flag set by code outside this class. ArcGIS passes the application
' object to OnCreate, polls Enabled, and calls OnClick, which opens the helper form modally.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices
Imports Scripting
Namespace SWAT_RunSwat
<ComClass("D506F63F-C054-4E1B-B0D4-3B10D4B232CC", "7555D3DB-5E55-48CD-A3E2-C75C1382A6B8", "AE296043-CA30-49C8-83D0-7E3E5B5BC41B"), _
 ProgId("SWAT_RunSWAT.cmdManualCal")> _
Public Class cmdManualCal
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()

    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Manual Calibration Helper"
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
            ' No file system check is made here, so the button follows bSwatRun alone and changes
            ' as soon as other code flips it.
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
            Name = "Manual Calibration Helper"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Each click builds a fresh form and stores it in frmManualCalForm. ShowDialog keeps
        ' ArcGIS waiting until the user closes it.
        frmManualCalForm = New frmManualCal
        frmManualCalForm.ShowDialog()
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook is the ArcGIS application object. It is stored in m_pApp, which cmdRunSwat's
        ' Enabled later reads to find the project database.
        m_pApp = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
