' Exposes the auto-calibration tool as an ArcGIS command that opens a modal form. ArcGIS registers
' the class through the COM hooks, passes it the application object in OnCreate, polls Enabled to
' grey the button, and calls OnClick when the button is pressed. Enabled reads the project folder
' held in m_wsnProject, which cmdRunSwat's Enabled fills in. The button therefore stays off until
' that path is known and at least one scenario other than Default exists.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports Scripting
Namespace SWAT_RunSwat
''' <summary>
''' ComClass fixes the class, interface and event GUIDs, and ProgId fixes the name COM uses.
''' Changing any of them registers what ArcGIS treats as a different command.
''' </summary>
<ComClass("B3FC5EE7-8D9D-4C94-B3D8-99C7EC8C8F7E", "B33B0D4C-79A1-403A-A3F4-0A1EBF38DDA7", "F966A386-9E85-4A67-8FF9-58B022AB3E23"), _
 ProgId("SWAT_RunSWAT.cmdAutoCal")> _
Public Class cmdAutoCal
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs during COM registration and adds the class to the ArcMap commands component category;
    ''' Unreg below removes it again.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Required for ArcGIS Component Category Registrar support
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ' Required for ArcGIS Component Category Registrar support
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()

    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Auto Calibration and Uncertainty Analysis"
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
            Dim fso As New FileSystemObject
            Dim fsoScenarios As Folders
            Dim fsoScenario As Folder
            Dim OutCount As Integer
            OutCount = 0

            With fso
                ' A Nothing path leaves OutCount at 0, so the button is disabled before any
                ' project is known.
                If Not m_wsnProject Is Nothing Then
                    ' fsoScenario first holds the Scenarios folder itself and is then reused as
                    ' the loop variable over its subfolders.
                    fsoScenario = .GetFolder(m_wsnProject & "\Scenarios\")
                    fsoScenarios = fsoScenario.SubFolders
                    For Each fsoScenario In fsoScenarios
                        ' Every scenario folder except Default counts. For example, Default, Sim1
                        ' and Sim2 give OutCount 2 and enable the command.
                        If fsoScenario.Name <> "Default" Then
                            OutCount = OutCount + 1
                        End If
                    Next

                End If
            End With
            If OutCount > 0 Then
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
            Name = "Auto Calibration and Uncertainty Analysis"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A new form is built on each click and kept in frmAutoCalForm; ShowDialog blocks until it
        ' closes.
        frmAutoCalForm = New frmAutoCal
        frmAutoCalForm.ShowDialog()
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
