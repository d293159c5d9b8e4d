' Adds an ArcMap command that writes the stream water quality (.swq) input files. ArcMap calls
' OnCreate once and the application hook is kept in the shared m_pApp. OnClick gives that hook to
' mWriteInputFiles.init, calls swq, and then shows a completion message. Enabled depends only on
' shared flags. bWritesEnabled is refreshed by cmdWeather.Enabled from
' MasterProgress.DoneModelSetup, so running Write All and having that flag stored is what turns
' this command on by itself.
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
Imports System.IO
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileGen
<Guid("4DE4986F-979F-4B0C-A9DF-CE6451D98C19"), _
 ClassInterface(ClassInterfaceType.None), _
 ComClass("4DE4986F-979F-4B0C-A9DF-CE6451D98C19", "BCC710B8-C9B5-4CD8-96CE-66CD0A6E369F", "CBA18B89-0899-4CB9-8EC5-39C8245AE5DD"), _
 ProgId("SWAT_InputFileGen.cmdSwq")> _
Public Class cmdSwq
    Implements ESRI.ArcGIS.SystemUI.ICommand
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' COM registration hook. It lists the class in the ArcMap commands category.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' COM unregistration hook, the reverse of Reg.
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
    ''' Returns the Integer default of 0 because the getter is empty.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Stream Water Quality Data (.swq)"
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
            ' Evaluated as (bPnd And bWeat) Or bWritesEnabled. For example, bPnd True with bWeat
            ' True enables the command even when bWritesEnabled is False. bPnd False disables it
            ' unless bWritesEnabled is True.
            If bPnd And bWeat Or bWritesEnabled Then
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
            Name = "stream water quality data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' The writer is initialised with the application before swq runs.
        Call mWriteInputFiles.init(m_pApp)
        Call mWriteInputFiles.swq()
        Call MsgBox("Finished writing SWQ table.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
    End Sub


    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The hook overwrites the shared m_pApp that the other commands also use.
        m_pApp = hook

    End Sub


    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
