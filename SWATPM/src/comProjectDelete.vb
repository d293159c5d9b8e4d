' Declares the Delete SWAT Project command, which is always enabled. COM registration runs Reg and
' Unreg to add or remove the class in the ArcMap command category. OnCreate stores the application
' hook, and OnClick passes it to a new frmProjectDelete shown as a modal dialog.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices

Namespace SWAT_PM
<ComClass("1E915214-A619-4CF5-A072-E0CCCF932D58", "99A08507-560D-406B-883A-3D28D5456FA6", "8A8A24C6-CD2F-4900-9873-A5E136E682E5")> _
<ProgId("SWAT_PM.comProjectDelete")> _
   Public Class comProjectDelete
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' Called with the registry key when the assembly is registered for COM; MxCommands.Register
    ''' records the class as an ArcMap command.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Reverses Reg when the assembly is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Bitmap, Checked, HelpContextID, HelpFile and Tooltip have empty getters, giving 0, False or
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Delete SWAT Project..."
        End Get
    End Property

    Public ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "SWAT Project Manager"
        End Get
    End Property

    Public ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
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
            ICommand_Message = "Delete files and folders of an existing SWAT project"
        End Get
    End Property

    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Project_Delete"
        End Get
    End Property

    ''' <summary>
    ''' Unlike the copy command, no shared state is checked, so the command stays available at all
    ''' times.
    ''' </summary>
    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

    Public Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' Each click builds a fresh form in the shared frmProjectDeleteForm, and ShowDialog holds
        ' OnClick until the form closes.
        frmProjectDeleteForm = New frmProjectDelete
        frmProjectDeleteForm.init(m_pApp)
        frmProjectDeleteForm.ShowDialog()


    End Sub

    ''' <summary>
    ''' Declared after its use in OnClick, which Visual Basic allows; it is set only by OnCreate.
    ''' </summary>
    Dim m_pApp As ESRI.ArcGIS.Framework.IApplication
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook


    End Sub

End Class
End Namespace
