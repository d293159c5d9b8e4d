' Opens the rerun-calibrated-model dialog as an ArcGIS command. The command is offered only when
' some scenario other than Default holds a TxtInOut\AutoCal folder. Enabled does that check and
' reads the project folder m_wsnProject, which cmdRunSwat's Enabled derives from the open
' database, so this command stays off until that getter has found a project. Enabled also writes
' the shared bSwatAutoCal flag as a side effect. OnCreate stores the host application and OnClick
' shows the form modally.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Namespace SWAT_RunSwat


''' <summary>
''' The ProgId string identifies this command to the framework, so renaming it breaks any toolbar or
''' menu entry that refers to it.
''' </summary>
<ComClass(cmdReRunSwat.ClassId, cmdReRunSwat.InterfaceId, cmdReRunSwat.EventsId), _
 ProgId("SWAT_RunSWAT.cmdReRunSwat")> _
Public Class cmdReRunSwat
    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "70B90070-69CD-4D8A-97F0-F0B6E5DC3FF3"
    Public Const InterfaceId As String = "9D5446E3-53BE-4EB4-916A-449ED28514CB"
    Public Const EventsId As String = "F145D945-73FD-4F98-BCBA-37B57AFA1B46"
#End Region

    Public Sub New()
        MyBase.New()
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
    'Enabled when AutoCal Folder Exists
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim FSO As Scripting.FileSystemObject
            Dim FolderCollection As Scripting.Folders
            Dim SubFolder As Scripting.Folder
            Dim MyFolder As Scripting.Folder

            ' With Option Strict Off, the late-bound CreateObject result can be assigned to the
            ' typed FileSystemObject variable.
            FSO = CreateObject("Scripting.FileSystemObject")

            ' The flag is reset on every poll, so it reflects only the current folder scan.
            ' GetFolder throws if the project has no Scenarios folder.
            bSwatAutoCal = False

            'Check for AutoCal Directory
            If Not m_wsnProject Is Nothing Then
                MyFolder = FSO.GetFolder(m_wsnProject & "\Scenarios\")
                FolderCollection = MyFolder.SubFolders
                For Each SubFolder In FolderCollection
                    'Ignore Default Scenario
                    If SubFolder.Name <> "Default" Then
                        If FSO.FolderExists(m_wsnProject & "\Scenarios\" & SubFolder.Name & "\TxtInOut\AutoCal") Then
                            bSwatAutoCal = True
                        End If
                    End If
                Next

            End If

            'Enabled if AutoCal Folder Exists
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
        ' A new form is built on every click and ShowDialog blocks until it closes; the reference
        ' stays in the shared variable afterwards.
        frmReRunSwatForm = New frmReRunSwat
        frmReRunSwatForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' hook is the host application; this overwrites the shared m_pApp whose caption
        ' cmdRunSwat's Enabled reads.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
        End Get
    End Property
End Class
End Namespace
