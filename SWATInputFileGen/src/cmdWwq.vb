' Adds an ArcMap command that writes only the watershed water quality (.wwq) file. Shared flags
' decide whether it is enabled. After writing, it sets DoneModelSetup in the first row of the
' project's MasterProgress table, the same flag the Write All command sets.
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
''' This ProgID matches the entry at position 17 of the Write Input Tables menu.
''' </summary>
<ComClass("D8539C74-613B-412A-ACAA-E021334593DA", "A83D4F7B-52F9-43C7-99E0-9D7888BEF3C2", "2714D2D4-0B41-4378-B4DD-049E3DC39FCF"), ProgIdAttribute("SWAT_InputFileGen.cmdWwq")> _
Public Class cmdWwq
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
            Caption = "Write Watershed Water Quality Data (.wwq)"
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
    ''' <summary>
    ''' And binds tighter than Or, so this reads (bBsn And bWeat) Or bWritesEnabled. With bBsn True
    ''' and bWeat False the command is disabled unless bWritesEnabled is True.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            If bBsn = True And bWeat = True Or bWritesEnabled = True Then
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
            Name = "Write Watershed Water Quality Data (.WWQ)"

        End Get
    End Property
    ''' <summary>
    ''' init must run before wwq. The completion message is shown before MasterProgress is updated,
    ''' so it appears even if that update then fails.
    ''' </summary>
    Public Sub OnClick() Implements ICommand.OnClick
        init(m_pApp)
        wwq()
        MsgBox("Finished writing WWQ table.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
        ' m_wsnOutGDB is not set in this class; it is the shared value last set elsewhere, for
        ' example by the Write All Enabled getter.
        Dim pFWS As IFeatureWorkspace = openAccessWorkspace(m_wsnOutGDB)
        Dim pITable As ITable
        pITable = pFWS.OpenTable("MasterProgress")
        Dim pcursor As ICursor
        pcursor = pITable.Search(Nothing, False)
        Dim prow As IRow
        Try
            prow = pcursor.NextRow
            'update masterprogress
            prow.Value(pITable.FindField("DoneModelSetup")) = 1
            prow.Store()
        Finally
            ' Releasing the cursor in Finally frees the COM cursor even when the row read or Store
            ' throws.
            If IsComObject(pcursor) Then ReleaseComObject(pcursor)
        End Try
        prow = Nothing
        pcursor = Nothing
        pITable = Nothing
        pFWS = Nothing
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
