' Adds an "Inlet Discharges" button to the "SWAT Tools" category. Clicking it opens the selection
' form frmSelPtSrc, set up for inlets. cmdPointSource opens the same form class with a different
' title and label and with the type code "pp" instead of "ppi", so which variant the form serves
' is decided by the values assigned before ShowDialog. The button is enabled only while the shared
' bSetup flag is true.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The three GUIDs are the class, interface and event IDs that ComClass publishes to COM.
''' Registrations made with them depend on their staying unchanged.
''' </summary>
<ComClass("4056FDD8-2E8F-49BD-AB38-93E530DE5C91", "670FE32E-98BE-4E2A-BAF2-8A7A501C687F", "7B920A6C-BEB6-48FC-8B3A-6DA8BD03499A"), _
 ProgId("SWAT_InputFileEdit.cmdInlet")> _
Public Class cmdInlet
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ''' <summary>
    ''' The COM registration tool calls this with the class's registry key. MxCommands.Register adds
    ''' the class to the application's command category.
    ''' </summary>
    <ComRegisterFunction()> Public Overloads Shared Sub Reg(ByVal regKey As String)

        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs at unregistration and reverses Reg by taking the class out of the command category.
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
            Caption = "Inlet Discharges"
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
            ' Reads the shared bSetup flag as last stored. Nothing in this class sets it.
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
            Name = "Inlet Discharges"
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

        ' A new form instance is created on every click and replaces whatever frmSelPtSrcForm held
        ' before.
        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Inlet"
        frmSelPtSrcForm.mLabelText = "Select Inlet"
        ' The code "ppi" is the only value here that distinguishes the inlet variant from the
        ' point-source variant, which passes "pp". All three settings must be assigned before
        ' ShowDialog, because that call does not return until the dialog closes.
        frmSelPtSrcForm.mType = "ppi"
        frmSelPtSrcForm.ShowDialog()
    End Sub
    'this routine initializes the tool
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Nothing set
    End Sub

#End Region
End Class
End Namespace
