' Adds the Sensitivity/Calibration Reports command to ArcMap. Its Enabled getter walks the
' scenario folders under the project's Scenarios directory and records two shared flags:
' bSwatAutoCal when a non-Default scenario has TxtInOut\AutoCal, and bSensitivity when one has
' TxtInOut\Sensitivity. The command is enabled if either flag is set, and a click opens the
' reports form modally. The project path comes from m_wsnProject, which cmdRunSwat's Enabled
' getter fills. bSwatAutoCal is shared with cmdReRunSwat, which resets and recomputes it on its
' own poll.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Scripting
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs


Namespace SWAT_RunSwat
    ''' <summary>
    ''' The Guid attribute and the first ComClass GUID are the same class ID, and the ProgId is the
    ''' identifier the command is known by once registered.
    ''' </summary>
    <ProgId("SWAT_RunSWAT.cmdReports"), _
    ClassInterface(ClassInterfaceType.None), _
    ComClass("E473DAD2-3C71-4D9E-9A49-5B9DAB342202", "EF527C88-4EBB-4896-8FC5-A32615C2657F", "669E1659-307C-4E3D-81A1-54119AF100C7"), _
    Guid("E473DAD2-3C71-4D9E-9A49-5B9DAB342202")> Public Class cmdReports
        Implements ICommand

        'Registration method for COM. This call will add an entry to the ESRI
        'MxCommands key, causing the command to be automatically loaded into 
        'ArcMap on startup.
        <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
            MxCommands.Register(regKey)
        End Sub

        'Unregistration method for COM. This call will remove the command from the
        'ESRI MxCommands key, so that it is no longer loaded into ArcMap
        'on startup.
        <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
            MxCommands.Unregister(regKey)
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


                Dim fsoSwat As Scripting.FileSystemObject = New FileSystemObjectClass

                Dim scnFolders As Scripting.Folders
                Dim fdrProject As Scripting.Folder

                ' Both flags are cleared on every poll so that results from a previous project do
                ' not linger; the scan can only raise them to True.
                bSwatAutoCal = False
                bSensitivity = False

                ' Without a project path both flags stay False and the command is disabled.
                If Not (m_wsnProject Is Nothing) Then

                    fdrProject = fsoSwat.GetFolder(m_wsnProject & "\Scenarios\")
                    scnFolders = fdrProject.SubFolders
                    Dim fdrEnumFolder As Scripting.Folder
                    bSwatAutoCal = False
                    For Each fdrEnumFolder In scnFolders
                        If fdrEnumFolder.Name <> "Default" Then
                            If fsoSwat.FolderExists(m_wsnProject & "\Scenarios\" & fdrEnumFolder.Name & "\TxtInOut\AutoCal") Then
                                bSwatAutoCal = True
                            End If
                            ' Tested independently of the AutoCal check, so one scenario can set
                            ' both flags, or the two flags can come from different scenarios.
                            If fsoSwat.FolderExists(m_wsnProject & "\Scenarios\" & fdrEnumFolder.Name & "\TxtInOut\Sensitivity") Then
                                bSensitivity = True
                            End If
                        End If

                    Next fdrEnumFolder

                End If

                ' For example, with scenarios Default and Sim1 where only
                ' Scenarios\Sim1\TxtInOut\Sensitivity exists, bSensitivity is True and
                ' bSwatAutoCal is False, so the command is enabled; with only Default present it
                ' is disabled.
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
            ' Each click creates a new frmReports, stores it in the shared frmReportsForm variable
            ' and shows it as a modal dialog.
            frmReportsForm = New frmReports
            frmReportsForm.ShowDialog()
        End Sub
        Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
            ' Stores the hook in the shared m_pApp, the same field the other SWAT commands write.
            m_pApp = hook
        End Sub
        Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
            Get

            End Get
        End Property
    End Class
End Namespace
