' Adds a "Subbasins Data" button to the "SWAT Tools" category that opens frmEditSubInput modally.
' Like most of the other commands, it is enabled only while the shared bSetup flag is true. Its
' OnCreate also stores the hook in the shared m_pApp. cmdDatabases and cmdPointSource read the
' Caption of that object as the geodatabase path, so their Enabled checks rely on an OnCreate such
' as this one having run.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The three GUIDs are the class, interface and event IDs that ComClass exposes to COM. Existing
''' registrations rely on them staying the same.
''' </summary>
<ComClass("E0705A1A-A1D3-4322-989B-0DEA93F40EB6", "F1C288DD-9010-4F95-9EC3-AEFCE542D799", "D4F710E7-03B7-4B4F-B5F0-7ED41F9ACA17"), _
 ProgId("SWAT_InputFileEdit.cmdSubbasinsData")> _
Public Class cmdSubbasinsData
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' The COM registration tool calls this with the class's registry key. MxCommands.Register puts
    ''' the class into the application's command category.
    ''' </summary>
    <ComRegisterFunction()> Public Overloads Shared Sub Reg(ByVal regKey As String)

        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs at unregistration and removes the class from the command category again.
    ''' </summary>
    <ComUnregisterFunction()> Public Overloads Shared Sub Unreg(ByVal regKey As String)

        MxCommands.Unregister(regKey)
    End Sub


    Public Sub New()
        MyBase.New()
    End Sub


#Region "ICommand Members"
    'return the tool's bitmap
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property
    'return the button caption
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Subbasins Data"
        End Get
    End Property
    'return the defined category
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    'return checkmark for tool button
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Checked = False
        End Get
    End Property
    'return enabled/disabled for tool button
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Reads the shared flag without recomputing it, so this button follows whatever value
            ' was last stored there.
            If bSetup Then
                Enabled = True
            Else
                Enabled = False
            End If
        End Get
    End Property
    'return helpcontext ID for tool button
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            HelpContextID = 0
        End Get
    End Property
    'return helpfile for tool button
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            HelpFile = vbNullString
        End Get
    End Property
    'return tool's status bar message
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Message = vbNullString
        End Get
    End Property
    'return tool's name
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Subbasins Data"
        End Get
    End Property
    'return tool's tooltip
    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Tooltip = vbNullString

        End Get
    End Property
    'activated when the user clicks on the tool
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

        ' A fresh form is created on every click and stored in frmEditSubInputForm, replacing any
        ' earlier one. ShowDialog blocks until the user closes it.
        frmEditSubInputForm = New frmEditSubInput
        frmEditSubInputForm.ShowDialog()

    End Sub
    'this routine initializes the tool
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Stores the hook object that the framework passes on creation in the shared m_pApp. This
        ' overwrites any value another command stored there, and the Caption-based checks in
        ' cmdDatabases and cmdPointSource read this object.
        m_pApp = hook
    End Sub

#End Region
End Class
End Namespace
