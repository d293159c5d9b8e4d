' Declares the Open SWAT Geodatabase command for ArcGIS, always enabled and listed in the SWAT
' Project Manager category. Reg and Unreg pass the COM registry key to MxCommands, and OnCreate
' keeps the application hook. It is the only one of these commands whose Tooltip returns text.
Option Strict Off
Option Explicit On


Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices


Namespace SWAT_PM
<ComClass("FFF0712E-F179-44B2-8E7F-DAC211C57DAE", "BAE8F76B-008C-4918-802E-A7766833E7F9", "6BFE3867-FE65-49E2-BA02-59B00A5D29B8")> _
<ProgId("SWAT_PM.comProjectOpen")> _
Public Class comProjectOpen
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' Called when the assembly is registered for COM, so ArcMap can list the command in its
    ''' commands category.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Called on COM unregistration to take the class back out of that category.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Public parameterless constructor needed for COM activation.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Empty getter, so Bitmap returns 0, just as Checked, HelpContextID and HelpFile return their
    ''' defaults.
    ''' </summary>
    Public ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap

        Get
        End Get
    End Property

    Public ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption

        Get
            ICommand_Caption = "Open SWAT Geodatabase ..."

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
            ' Visual Basic strings have no escape sequences, so the backslash appears literally in
            ' the status message.
            ICommand_Message = "Open\Edit an existing ArcSWAT Project"
        End Get
    End Property

    Public ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name

        Get
            ICommand_Name = "Project_Open"
        End Get
    End Property

    Public ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled

        Get
            ' Always True, so the command is never greyed out.
            ICommand_Enabled = True
        End Get
    End Property

    Public Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
    End Sub

    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Public Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

        ' This is a late-bound conversion under Option Strict Off; a hook without IApplication
        ' raises a cast error.
        m_pApp = hook

    End Sub

    Public ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip

        Get
            ICommand_Tooltip = "Browse to an existing SWAT project and open it"
        End Get
    End Property


End Class
End Namespace
