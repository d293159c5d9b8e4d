' Provides the Sensitivity Analysis command in the SWAT Tools category and registers it as a COM
' command so the host can list it. The host calls OnCreate once with its hook, which is kept in
' the shared m_pApp. It then polls Enabled, which turns the command on only when the project path
' in the shared m_wsnProject has a Scenarios folder with at least one subfolder besides Default.
' OnClick then opens frmSa modally.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Catalog

Namespace SWAT_RunSwat
<ComClass("0F8AEF4A-8EB1-4932-AC9B-908644DDC84B", "AC2581C0-F6D9-4829-A55E-8E289D0141AD", "2C07EAFD-A8B7-4D12-9110-F370DD93C95A"), ProgId("SWAT_RunSWAT.cmdSensitivity")> _
Public Class cmdSensitivity
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called during COM registration to add this class to the Mx commands component category;
    ''' Unreg below removes it again when the assembly is unregistered.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region

    ' Set the caption of the command
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Sensitivity Analysis"
        End Get
    End Property
    ''' <summary>
    ''' Getters with no body return the type's default, so Bitmap gives 0 and Checked gives False.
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
            Dim intSenarioCount As Integer
            Dim fso As New Scripting.FileSystemObject
            Dim fsoScenariosFolder As Scripting.Folder
            Dim fsoSenariosSub As Scripting.Folder
            Dim fsoSenariosSubs As Scripting.Folders

            intSenarioCount = 0
            If m_wsnProject Is Nothing Then
            Else
                ' Every subfolder of Scenarios except one named Default counts as a saved
                ' scenario. For example, a Scenarios folder holding Default and Sim1 gives a count
                ' of 1 and enables the command, while Default alone leaves 0 and disables it.
                fsoScenariosFolder = fso.GetFolder(m_wsnProject & "\Scenarios\")

                fsoSenariosSubs = fsoScenariosFolder.SubFolders
                For Each fsoSenariosSub In fsoSenariosSubs
                    If fsoSenariosSub.Name = "Default" Then
                    Else
                        intSenarioCount = intSenarioCount + 1
                    End If
                Next
            End If

            If intSenarioCount > 0 Then
                ' Assigning to the property name sets the value the getter returns.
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
            Return "Sensitivity Analysis"

        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A new form is built on each click, and ShowDialog blocks until the user closes it; the
        ' shared frmSaForm keeps the most recent instance.
        frmSaForm = New frmSa
        frmSaForm.ShowDialog()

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
