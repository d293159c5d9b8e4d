' Exposes the sensitivity and calibration reports as an ArcGIS command. Enabled walks every
' scenario folder under m_wsnProject except Default and uses two flags to record whether any of
' them has a TxtInOut\AutoCal or a TxtInOut\Sensitivity folder. The button is on when either flag
' is set, and both flags stay set after the poll for any code that reads them. The registration
' hooks add the command to the ArcMap commands category, and OnClick opens the reports form
' modally.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices
Imports Scripting
Namespace SWAT_RunSwat
<ComClass("E473DAD2-3C71-4D9E-9A49-5B9DAB342202", "EF527C88-4EBB-4896-8FC5-A32615C2657F", "669E1659-307C-4E3D-81A1-54119AF100C7"), _
 ProgId("SWAT_RunSWAT.cmdReports")> _
Public Class cmdReports
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called when the assembly is registered for COM. It places the class in the ArcMap command
    ''' category so it appears among the available commands.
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
            Caption = "Sensitivity/Calibration Reports"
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
            ' Both flags start False on each poll, so results from an earlier project or from
            ' deleted folders do not linger.
            bSwatAutoCal = False
            bSensitivity = False

            With fso
                If Not m_wsnProject Is Nothing Then
                    fsoScenario = .GetFolder(m_wsnProject & "\Scenarios\")
                    fsoScenarios = fsoScenario.SubFolders
                    bSwatAutoCal = False
                    For Each fsoScenario In fsoScenarios
                        If fsoScenario.Name <> "Default" Then
                            ' The two tests are independent: one scenario can set both flags, or
                            ' different scenarios can set one each.
                            If .FolderExists(m_wsnProject & "\Scenarios\" & fsoScenario.Name & "\TxtInOut\AutoCal") Then
                                bSwatAutoCal = True
                            End If
                            If .FolderExists(m_wsnProject & "\Scenarios\" & fsoScenario.Name & "\TxtInOut\Sensitivity") Then
                                bSensitivity = True
                            End If
                        End If
                    Next
                End If
            End With

            ' Or evaluates both Booleans. For example, AutoCal absent everywhere but Sensitivity
            ' present in Sim1 gives False Or True, which enables the button.
            If bSwatAutoCal = True Or bSensitivity = True Then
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
            Name = "Sensitivity/Calibration Reports"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Each click creates a new reports form, stores it in frmReportsForm and blocks in
        ' ShowDialog until the form is closed.
        frmReportsForm = New frmReports
        frmReportsForm.ShowDialog()
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Keeps the ArcGIS application object in m_pApp for use by other code in the namespace.
        m_pApp = hook
    End Sub
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
