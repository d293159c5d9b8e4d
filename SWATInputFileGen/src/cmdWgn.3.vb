' Adds an ArcMap command that writes the weather generator (.wgn) input files. ArcMap calls
' OnCreate first to store the application hook in the shared m_pApp. OnClick calls init with that
' hook, then wgn, then shows a completion message. Enabled reads shared flags only. It becomes
' true once bWritesEnabled has been set by cmdWeather.Enabled from MasterProgress.DoneModelSetup,
' or once both bSol and bWeat are True.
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
<Guid("26BC03C7-0473-4F8B-BEE6-E4AD18E9B472"), _
 ClassInterface(ClassInterfaceType.None), _
 ComClass("26BC03C7-0473-4F8B-BEE6-E4AD18E9B472", "BC97942D-FD49-4375-B0D0-BE254A186395", "AAE0CA12-6ACD-4BFA-9286-DA6913EE99C2"), _
 ProgId("SWAT_InputFileGen.cmdWgn")> _
Public Class cmdWgn
    Implements ESRI.ArcGIS.SystemUI.ICommand
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registers the class in the ArcMap commands category.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    ''' <summary>
    ''' Unregisters the class from that category.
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
    ''' Empty getter, so ArcMap receives 0.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Write Weather Generator Data (.wgn)"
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

            ' Parsed as (bSol And bWeat) Or bWritesEnabled. With bSol True and bWeat False the
            ' command is disabled unless bWritesEnabled is True.
            If bSol And bWeat Or bWritesEnabled Then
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
            Name = "Weather Generator Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init must be given the application before wgn writes. Unlike cmdSub and cmdSwq, the
        ' calls here are not qualified with a module name.
        Call init(m_pApp)
        Call wgn()
        Call MsgBox("Finished writing WGN table.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")

    End Sub


    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' The stored hook replaces the shared m_pApp that the other commands read.
        m_pApp = hook
    End Sub


    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
