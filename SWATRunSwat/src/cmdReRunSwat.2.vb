' Adds an ArcMap command that opens the re-run form for a calibrated model. Its Enabled getter
' scans the scenario folders under the project's Scenarios directory. It turns the command on when
' any scenario other than Default has a TxtInOut\AutoCal subfolder. The result is also written to
' the shared bSwatAutoCal flag, which cmdReports recomputes the same way. The project path
' m_wsnProject is filled by cmdRunSwat's Enabled getter, and while it is Nothing this command
' stays disabled.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Scripting
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework

Namespace SWAT_RunSwat
''' <summary>
''' The Guid attribute and the first ComClass GUID are the same class ID.
''' </summary>
<Guid("70B90070-69CD-4D8A-97F0-F0B6E5DC3FF3"), _
ClassInterface(ClassInterfaceType.None), _
ComClass("70B90070-69CD-4D8A-97F0-F0B6E5DC3FF3", "9D5446E3-53BE-4EB4-916A-449ED28514CB", "F145D945-73FD-4F98-BCBA-37B57AFA1B46"), _
ProgId("SWAT_RunSWAT.cmdReRunSwat")> Public Class cmdReRunSwat
    Implements ICommand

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


            Dim fsoSwat As Scripting.FileSystemObject = New FileSystemObjectClass

            Dim scnFolders As Scripting.Folders
            Dim fdrProject As Scripting.Folder

            ' Reset on every poll, so a True left by an earlier project or by cmdReports does not
            ' carry over; the scan below can only set it back to True.
            bSwatAutoCal = False

            ' With no project path there is nothing to scan, and the command stays disabled.
            If Not (m_wsnProject Is Nothing) Then

                fdrProject = fsoSwat.GetFolder(m_wsnProject & "\Scenarios\")
                scnFolders = fdrProject.SubFolders
                Dim fdrEnumFolder As Scripting.Folder
                For Each fdrEnumFolder In scnFolders
                    ' Default is skipped. For example, an AutoCal folder only under
                    ' Scenarios\Default\TxtInOut leaves the command disabled, while one under
                    ' Scenarios\Sim1\TxtInOut enables it.
                    If fdrEnumFolder.Name <> "Default" Then
                        If fsoSwat.FolderExists(m_wsnProject & "\Scenarios\" & fdrEnumFolder.Name & "\TxtInOut\AutoCal") Then
                            bSwatAutoCal = True
                        End If
                    End If

                Next fdrEnumFolder

            End If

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
        ' Builds a new modal form per click and keeps it in the shared frmReRunSwatForm variable
        ' until the next click replaces it.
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
