' ArcMap command that opens the Watershed Water Quality (.WWQ) editor. Unlike the commands gated
' by bSetup, it stays enabled at all times. It is exposed to COM with a fixed GUID and no
' generated class interface rather than through ComClass. Registration adds it to the ArcMap
' command category, and OnClick creates a new frmWwqEdit in the module field and shows it modally.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem

Imports System
Imports System.ComponentModel
Imports ESRI.ArcGIS.DataSourcesFile
Imports Scripting
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_InputFileEdit
''' <summary>
''' ClassInterface None means COM clients reach the object only through ICommand, and the Guid fixes
''' its CLSID.
''' </summary>
<Guid("F4B5ED4C-498B-4E81-A73B-282A57554EF3"), _
 ClassInterface(ClassInterfaceType.None)> _
Public Class cmdWwqData
    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "Registration and Unregistration"
    ''' <summary>
    ''' Runs during COM registration with the class's key and adds the class to the MxCommands
    ''' category so ArcMap lists it.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Unregister
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' An empty getter returns 0, so no bitmap is supplied.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Watershed Water Quality (.WWQ)"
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

    ''' <summary>
    ''' Always True, so the editor can be opened before bSetup is set.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Enabled even if not setup
            Return True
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
            Return "Watershed Water Quality (.WWQ)"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        frmWwqEditForm = New frmWwqEdit
        frmWwqEditForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
