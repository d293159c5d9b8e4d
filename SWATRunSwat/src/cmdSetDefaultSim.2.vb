' Adds the Set Default Simulation command, which the SWAT Simulation menu lists third and which
' opens the frmSetDefault form as a modal dialog. It is enabled exactly when the shared bSetup
' flag is True. That flag is set by cmdRunSwat's Enabled getter from the DoneModelSetup column of
' MasterProgress, so this command tracks whatever that getter last read.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_RunSwat
''' <summary>
''' The Guid attribute and the first ComClass GUID are the same class ID, and the ProgId is the
''' identifier mnuSimulation uses to place this item.
''' </summary>
<System.Runtime.InteropServices.Guid("5cec1c55-6c25-4f37-a30c-b39452b43fa5")> _
<Microsoft.VisualBasic.ComClass("5cec1c55-6c25-4f37-a30c-b39452b43fa5", "70d6e204-8d21-4cb3-860b-b33113858a71", "954bfaca-1a37-45f2-8005-cd8967e94946"), _
System.Runtime.InteropServices.ProgId("SWAT_RunSWAT.cmdSetDefaultSim"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class cmdSetDefaultSim
    Implements ICommand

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

            ' bSetup is only read here; when the database file is missing, cmdRunSwat's getter
            ' clears it, which disables this command as well.
            If bSetup = True Then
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
        ' The form is kept in the shared frmSetDefaultSimForm variable, and each click replaces it
        ' with a new instance.
        frmSetDefaultSimForm = New frmSetDefault
        frmSetDefaultSimForm.ShowDialog()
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
