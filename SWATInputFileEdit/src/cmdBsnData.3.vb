' Adds a "General Data (.BSN)" button to the "SWAT Tools" category of an ArcGIS desktop
' application. Clicking the button opens frmBsnEdit as a modal dialog. Reg and Unreg run when the
' assembly is registered or unregistered for COM, and they file the class under the application's
' command category through MxCommands so the framework can find it. The button stays disabled
' until the shared bSetup flag is true. That flag is set outside this class, for example by the
' Enabled getter of cmdPointSource from the project's MasterProgress table.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The three GUIDs are the class, interface and event IDs that ComClass publishes to COM, and the
''' ProgId below is the name the class is registered under. Registrations made with these values
''' depend on them staying unchanged.
''' </summary>
<ComClass("30440172-FD29-4814-B3D9-66B2DCE26327", "34139CFC-9AC4-41E7-9D62-8833A52E732D", "ADB44695-919B-4579-B45D-8722C193191B"), _
 ProgId("SWAT_InputFileEdit.cmdBsnData")> _
Public Class cmdBsnData
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' The COM registration tool calls this with the class's registry key. MxCommands.Register then
    ''' adds the class to the application's command category.
    ''' </summary>
    <ComRegisterFunction()> Public Overloads Shared Sub Reg(ByVal regKey As String)

        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs when the assembly is unregistered and reverses Reg by removing the class from the
    ''' command category.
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
            Caption = "General Data (.BSN)"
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
            ' Only reads the shared bSetup flag and never recomputes it, so the button reflects
            ' whatever value was last stored there.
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
            ' vbNullString is a null string reference rather than an empty string, and here it
            ' means no help file.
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
            Name = "General Data (.BSN)"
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

        ' Each click builds a fresh form and stores it in frmBsnEditForm, replacing any earlier
        ' instance. ShowDialog then blocks until the user closes the dialog.
        frmBsnEditForm = New frmBsnEdit
        frmBsnEditForm.ShowDialog()
    End Sub
    'this routine initializes the tool
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Nothing set
    End Sub

#End Region
End Class
End Namespace
