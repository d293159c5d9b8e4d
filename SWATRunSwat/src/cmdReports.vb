' Opens the sensitivity and calibration reports dialog as an ArcGIS command. The command is
' offered once any non-Default scenario has a TxtInOut\AutoCal or TxtInOut\Sensitivity folder.
' Enabled, which the framework polls, runs that scan against m_wsnProject, which cmdRunSwat's
' Enabled sets from the open database. After each scan, the shared bSwatAutoCal and bSensitivity
' flags hold the latest result. Reg and Unreg add and remove the class in the ArcMap command
' category when the assembly is registered or unregistered for COM.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Namespace SWAT_RunSwat

<ComClass(cmdReports.ClassId, cmdReports.InterfaceId, cmdReports.EventsId), _
 ProgId("SWAT_RunSWAT.cmdReports")> _
Public Class cmdReports
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "E473DAD2-3C71-4D9E-9A49-5B9DAB342202"
    Public Const InterfaceId As String = "EF527C88-4EBB-4896-8FC5-A32615C2657F"
    Public Const EventsId As String = "669E1659-307C-4E3D-81A1-54119AF100C7"
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Component Category Registration"

    ''' <summary>
    ''' Called during COM registration; MxCommands.Register files the class under the ArcMap
    ''' commands component category so the application can list it among its commands.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)

        MxCommands.Register(regKey)

    End Sub

    ''' <summary>
    ''' Runs on COM unregistration and removes the category entry that Reg added, so the two must
    ''' stay paired.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)

        MxCommands.Unregister(regKey)

    End Sub

#End Region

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
            Dim FSO As Scripting.FileSystemObject
            Dim FolderCollection As Scripting.Folders
            Dim SubFolder As Scripting.Folder
            Dim MyFolder As Scripting.Folder

            FSO = CreateObject("Scripting.FileSystemObject")

            ' Both flags are cleared before the scan, so a folder deleted since the last poll
            ' switches the command off on the next poll.
            bSwatAutoCal = False
            bSensitivity = False
            'Check for AutoCal Directory
            If Not m_wsnProject Is Nothing Then
                MyFolder = FSO.GetFolder(m_wsnProject & "\Scenarios\")
                FolderCollection = MyFolder.SubFolders
                bSwatAutoCal = False
                For Each SubFolder In FolderCollection
                    'Ignore Default Scenario
                    If SubFolder.Name <> "Default" Then
                        If FSO.FolderExists(m_wsnProject & "\Scenarios\" & SubFolder.Name & "\TxtInOut\AutoCal") Then
                            bSwatAutoCal = True
                        End If
                        'Check for Sensitivity Folder
                        If FSO.FolderExists(m_wsnProject & "\Scenarios\" & SubFolder.Name & "\TxtInOut\Sensitivity") Then
                            bSensitivity = True
                        End If
                    End If
                Next
            End If

            'Enabled if AutoCal Folder and/or Sensitivity Exists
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
        ' Each click builds a fresh modal form; ShowDialog returns only after the user closes it.
        frmReportsForm = New frmReports
        frmReportsForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Stores the host application in the shared m_pApp that the other SWAT commands also set
        ' and read.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
