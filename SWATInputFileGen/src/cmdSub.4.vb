' Adds an ArcMap command that writes the subbasin general data (.sub) input files. ArcMap calls
' OnCreate first, which keeps the application hook in the shared m_pApp. OnClick later passes that
' hook to mWriteInputFiles.init, calls subb, and reports completion in a message box. Enabled only
' reads shared flags. One of them, bWritesEnabled, is set by cmdWeather.Enabled from the project's
' MasterProgress table, so the button's state follows the last time that property was evaluated.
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
<Guid("E35BAA50-4FCD-447D-A98C-8126313CAFC6"), _
 ClassInterface(ClassInterfaceType.None), _
 ComClass("E35BAA50-4FCD-447D-A98C-8126313CAFC6", "F7EBD691-9013-4D7B-8F7D-FAA77CD337CB", "6842E66E-784D-447C-A9B7-6D79C50A32BB"), _
 ProgId("SWAT_InputFileGen.cmdSub")> _
Public Class cmdSub
    Implements ESRI.ArcGIS.SystemUI.ICommand
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs during COM registration. MxCommands.Register places the class in ArcMap's commands
    ''' component category so ArcMap can offer it.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Undoes Reg when the assembly is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The empty getter returns 0, the Integer default.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Subbasin General Data (.sub)"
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
            ' And binds tighter than Or, so this reads as (bWgn And bWeat) Or bWritesEnabled. With
            ' bWgn True and bWeat False the command stays disabled unless bWritesEnabled is True.
            ' When bWritesEnabled is True, the command is enabled whatever the other two flags
            ' hold.
            If bWgn And bWeat Or bWritesEnabled Then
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
            Name = "Write Subbasin General Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init receives the application before subb writes, so the writer works against the
        ' current project.
        Call mWriteInputFiles.init(m_pApp)
        Call mWriteInputFiles.subb()
        Call MsgBox("Finished writing SUB table.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
    End Sub


    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' hook is the ArcMap application. Every command in the document stores its hook in the
        ' same shared m_pApp.
        m_pApp = hook
    End Sub


    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
