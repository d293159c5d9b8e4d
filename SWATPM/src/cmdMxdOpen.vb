' Declares the Open SWAT Map Document command as a COM class for ArcGIS, listed under the SWAT
' Project Manager category. COM registration calls Reg and Unreg, which pass the registry key to
' MxCommands. OnCreate keeps the application hook for the instance.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices


Namespace SWAT_PM
<ComClass("9F1968B9-8CEA-43D6-9ABF-8C836F465901", "4EFFB6FF-F561-431C-AD76-3888024D8775", "F5B3B090-71E4-4CBD-BB64-397F52A33729")> _
<ProgId("SWAT_PM.comMxdOpen")> _
   Public Class cmdMxdOpen
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' Runs when the assembly is registered for COM; MxCommands.Register places the class in the
    ''' ArcMap commands component category so ArcMap can offer it.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs on COM unregistration and removes the class from that category again.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' COM creates the class through this public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Empty getters return the type default, so Bitmap is 0 and Checked is False.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ' Assigning to the property name sets the value the getter returns.
            Caption = "Open SWAT Map Document ..."
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Project Manager"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Enabled = True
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
            Message = "Open an existing ArcSWAT Map Doc"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "MapDocument_Open"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
    End Sub

    ''' <summary>
    ''' Set once by OnCreate from the hook the framework passes in.
    ''' </summary>
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
