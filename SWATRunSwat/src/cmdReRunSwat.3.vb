' Exposes the rerun of a calibrated model as an ArcGIS command. Enabled scans the scenarios under
' the project folder in m_wsnProject and turns the button on only when some non-Default scenario
' already holds a TxtInOut\AutoCal folder. It records that result in the flag bSwatAutoCal, and
' OnClick then opens the rerun form modally.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices
Imports Scripting
Namespace SWAT_RunSwat
<ComClass("70B90070-69CD-4D8A-97F0-F0B6E5DC3FF3", "9D5446E3-53BE-4EB4-916A-449ED28514CB", "F145D945-73FD-4F98-BCBA-37B57AFA1B46"), _
 ProgId("SWAT_RunSWAT.cmdReRunSwat")> _
Public Class cmdReRunSwat
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()

    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "ReRun Calibrated Model"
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
            ' The flag is cleared on every poll, so a scenario whose AutoCal folder was deleted
            ' stops enabling the button. cmdReports writes the same flag using the same test.
            bSwatAutoCal = False

            With fso
                If Not m_wsnProject Is Nothing Then
                    fsoScenario = .GetFolder(m_wsnProject & "\Scenarios\")
                    fsoScenarios = fsoScenario.SubFolders
                    ' fsoScenario is reused here: it held the Scenarios folder and now walks that
                    ' folder's subfolders.
                    For Each fsoScenario In fsoScenarios
                        If fsoScenario.Name <> "Default" Then
                            ' One match is enough, and later scenarios cannot clear it. For
                            ' example, Sim1 without AutoCal and Sim2 with it leave the flag True.
                            If .FolderExists(m_wsnProject & "\Scenarios\" & fsoScenario.Name & "\TxtInOut\AutoCal") Then
                                bSwatAutoCal = True
                            End If

                        End If
                    Next
                End If
            End With

            ' While m_wsnProject is still Nothing the loop never runs, so the flag stays False and
            ' the button is disabled.
            If bSwatAutoCal = True Then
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
            Name = "ReRun Calibrated Model"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A new form is created on each click, kept in frmReRunSwatForm and shown modally until
        ' closed.
        frmReRunSwatForm = New frmReRunSwat
        frmReRunSwatForm.ShowDialog()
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
