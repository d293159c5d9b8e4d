' Adds a "Water Quality Data (.WWQ)" button to the "SWAT Tools" category that opens frmWwqEdit as
' a modal dialog. Unlike the other command files, it declares no Option statements, so the
' project-level Option settings apply to its code. Reg and Unreg add the class to the
' application's command category through MxCommands, or remove it, at COM registration time.
' Enabled simply follows the shared bSetup flag.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The three GUIDs are the class, interface and event IDs that ComClass exposes to COM. Existing
''' registrations depend on them staying unchanged.
''' </summary>
<ComClass("931F1FDD-072F-402F-B76C-9767669F6142", "07FCD9EC-FE24-4447-9143-3E761CD251B9", "789C6CAE-FF47-453A-A5E9-60AFB1F5A37A"), _
 ProgId("SWAT_InputFileEdit.cmdWwqData")> _
Public Class cmdWwqData
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' The COM registration tool calls this with the class's registry key. MxCommands.Register
    ''' files the class under the application's command category.
    ''' </summary>
    <ComRegisterFunction()> Public Overloads Shared Sub Reg(ByVal regKey As String)

        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs at unregistration and takes the class back out of the command category.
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
            Caption = "Water Quality Data (.WWQ)"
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
            ' Reads the shared flag as last stored. Nothing in this class recomputes it.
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
            Name = "Water Quality Data (.WWQ)"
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
        ' A fresh form is created on every click and stored in frmWwqEditForm in place of any
        ' earlier instance. ShowDialog blocks until the user closes the form.
        frmWwqEditForm = New frmWwqEdit
        frmWwqEditForm.ShowDialog()

    End Sub
    'this routine initializes the tool
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Nothing set
    End Sub

#End Region
End Class
End Namespace
