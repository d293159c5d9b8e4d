' Adds an ArcMap command that writes only the water use (.wus) file through the shared wus
' routine. Unlike the watershed water quality command, it does not update MasterProgress.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports System
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileGen
''' <summary>
''' This ProgID matches the entry at position 9 of the Write Input Tables menu.
''' </summary>
<ComClass("BAA4B85D-8B10-4F44-9B3C-A8AAAAA6F671", "6C08E2E2-25FC-4D2E-888E-63AA490C0404", "3E087F80-DE0C-497A-949B-E23EA0CF1448"), ProgIdAttribute("SWAT_InputFileGen.cmdWus")> _
Public Class cmdWus
    Implements ICommand

#Region "Component Category Registration"
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Write Water Use Data (.wus)"
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get

        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' Evaluated as (bGw And bWeat) Or bWritesEnabled. bWritesEnabled alone enables the
            ' command; otherwise both the groundwater and weather flags must be True.
            If bGw = True And bWeat = True Or bWritesEnabled = True Then
                Enabled = True
                Return Enabled
            Else
                Enabled = False
                Return Enabled
            End If
        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get

        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get

        End Get
    End Property
    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get

        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Water Use Data"
        End Get
    End Property
    ''' <summary>
    ''' init is given the stored application hook and runs before wus. The message appears once wus
    ''' returns, since no result is checked.
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick
        init(m_pApp)
        wus()
        MsgBox("Finished writing WUS table.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
