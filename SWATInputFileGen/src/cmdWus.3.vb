Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileGen
''' <summary>
''' ArcMap command, listed under "SWAT Tools", that writes the water use table when clicked and then
''' reports completion. ArcMap passes the application hook to OnCreate, which keeps it in m_pApp.
''' OnClick later hands that hook to init before calling wus, so OnCreate must run before any click.
''' Enabled decides from the flags bGw, bWeat and bWritesEnabled, which this class only reads.
''' </summary>
<Guid("BAA4B85D-8B10-4F44-9B3C-A8AAAAA6F671"), _
 ClassInterface(ClassInterfaceType.None), _
 ComClass("BAA4B85D-8B10-4F44-9B3C-A8AAAAA6F671", "6C08E2E2-25FC-4D2E-888E-63AA490C0404", "3E087F80-DE0C-497A-949B-E23EA0CF1448"), _
 ProgId("SWAT_InputFileGen.cmdWus")> _
Public Class cmdWus
    Implements ESRI.ArcGIS.SystemUI.ICommand
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' COM registration calls this so that MxCommands adds the class to ArcMap's command category;
    ''' Unreg removes it again.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Water Use Data (.wus)"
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

            ' And binds tighter than Or, so this reads (bGw And bWeat) Or bWritesEnabled. With bGw
            ' True, bWeat False and bWritesEnabled False, the command is disabled. With
            ' bWritesEnabled True, it is enabled whatever the other two flags are.
            If bGw And bWeat Or bWritesEnabled Then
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
            Name = "Water Use Data"
        End Get
    End Property

    ''' <summary>
    ''' Runs init, then wus, then the message box, in that order. If wus raises an error, the
    ''' completion message is not shown.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Call init(m_pApp)
        Call wus()
        Call MsgBox("Finished writing WUS table.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
    End Sub


    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub
  ''' <summary>
  ''' Like the other empty getters, this returns its type's default (Nothing here), so no tooltip
  ''' text is supplied.
  ''' </summary>
  Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
