' Provides the ArcMap command that starts automatic watershed delineation. Registering the command
' in ArcMap's command category is handed to MxCommands when the assembly is registered or
' unregistered for COM. ArcMap polls Enabled, which allows the command only when the shared m_pApp
' caption names an existing file and the shared bolWshdFormOpen flag is not set. OnClick either
' shows the mask form again when it still has an editor, or creates a new main form, keeps it in
' the shared frmMainForm and shows it.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SpatialAnalyst

<System.Runtime.InteropServices.ProgId("SWAT_WD.ComAutoDelin"), _
Microsoft.VisualBasic.ComClass("BAFBD1AF-BEA4-4112-96B3-328B17A3862D", "A1A44CC8-E25B-4591-9F21-5EF4EB8CAD8A", "4F99383F-FE0C-4370-8310-B7C95FD9316E")> Public Class ComAutoDelin
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Const COMMAND_CAPTION As String = "Automatic Watershed Delineation"

    ''' <summary>
    ''' Runs during COM registration of the assembly; passing the key to MxCommands.Register is what
    ''' makes ArcMap list this command.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs during COM unregistration and takes the command out of the ArcMap category, so it no
    ''' longer appears.
    ''' </summary>
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    Private Sub Class_Terminate_Renamed()

    End Sub

    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = COMMAND_CAPTION
        End Get
    End Property

    ''' <summary>
    ''' The reports command returns the same category, so both commands are grouped together in
    ''' ArcMap's customize list; the ampersand marks the access key.
    ''' </summary>
    Public ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "&Watershed Delineator"
        End Get
    End Property

    Public ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get

            Dim pFSO As Scripting.FileSystemObject
            pFSO = CreateObject("Scripting.FileSystemObject")

            ' The caption is passed to FileExists as a path, so the command stays greyed out until
            ' that file exists; it is also disabled while bolWshdFormOpen is set, which keeps a
            ' second delineation form from being started.
            If pFSO.FileExists(m_pApp.Caption) = False Or bolWshdFormOpen = True Then
                ICommand_Enabled = False
            Else
                ICommand_Enabled = True
            End If

        End Get
    End Property

    Public ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property

    Public ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property

    Public ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            ICommand_Message = "Create watershed"
        End Get
    End Property

    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "WatershedDelineation"
        End Get
    End Property

    Public ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Watershed Delineation"
        End Get
    End Property

    Public Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' A mask form whose editor is not Nothing is shown again rather than replaced, so work
        ' already under way continues instead of a new main form being created.
        If frmMask.DefInstance.GetEditor Is Nothing = False Then
            frmMask.DefInstance.Show()

        Else
            'If maskform is not open then open it.
            'Open form where output watershed Grid will be defined.
            frmMainForm = New frmMain
            'Show form
            frmMainForm.Show()
        End If
    End Sub

    ''' <summary>
    ''' The hook is not stored here; Enabled reads the application through the shared m_pApp
    ''' instead.
    ''' </summary>
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub
End Class
