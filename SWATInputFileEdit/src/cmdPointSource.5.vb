' Opens the point-source selection form, but its Enabled getter also finds the open project and
' fills shared state that other commands rely on. Each time the host queries it, the getter reads
' the SWAT application path from the user registry and takes the host window caption as the
' project database path. It then opens that database's MasterProgress table and sets the shared
' project, raster, SWAT and TxtInOut paths. Finally it sets the shared bSetup flag from
' DoneModelSetup, and the other commands' Enabled getters simply return that flag, so their state
' follows this getter's last run.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms

Namespace SWAT_InputFileEdit
<ComClass("1A96D358-E18D-44E7-829B-8B839E58B931", "0FBC5DAD-69E8-492B-A988-E55F1D4C51B9", "680E45F7-5A93-45DE-BEF0-AE7F717C3823"), _
 ProgId("SWAT_InputFileEdit.cmdPointSource")> _
Public Class cmdPointSource

    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "WSS MxCommand Category Registration"
<ComRegisterFunction()> _
Public Shared Sub Reg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
End Sub

<ComUnregisterFunction()> _
Public Shared Sub Unreg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
End Sub
#End Region


    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Point Source Discharges"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get

            Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
            Dim pCursor As ICursor
            Dim m_FSO As Scripting.FileSystemObject
            Dim wspProgressdb As String
            Dim pWs As IWorkspace
            Dim pWsF As IWorkspaceFactory
            Dim bWhat As Boolean
            Dim dirpath As String
            Dim wspMasterProg As String
            Dim pFWS As IFeatureWorkspace
            Dim pTab As ITable
            Dim pCur As ICursor
            Dim pRow1 As IRow
            Dim strField As String

            'Changes to retrieve swat app path from the registry
            strSWATAppPath = Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString
            'End changes

            'Changes to prevent from the command enabled when the database is not swat 2005 version.
            bSetup = False
            'End changes

            m_FSO = CreateObject("Scripting.FileSystemObject")
            m_wsnOutGDB = m_pApp.Caption
            ' bSetup was reset to False above, so when the caption is not an existing file every
            ' bSetup-driven command is disabled too, and the other shared paths keep their earlier
            ' values.
            If Not m_FSO.FileExists(m_wsnOutGDB) Then
                Enabled = False
                Exit Property
            End If

            dirpath = FileDir(m_wsnOutGDB)
            m_wsnProject = dirpath

            wspMasterProg = m_wsnOutGDB
            bWhat = False
            Dim strWhat As String
            strWhat = FileName(wspMasterProg, bWhat)
            pFWS = openAccessWorkspace(m_wsnOutGDB)
            pTab = pFWS.OpenTable("MasterProgress")

            ' This search has no filter, and only the first row is read, so the project settings
            ' come from that single row.
            pCur = pTab.Search(Nothing, False)
            pRow1 = pCur.NextRow

            ' RasterGDB is joined to the project folder, while SwatGDB is stored as given; for
            ' example, a RasterGDB of "Raster.mdb" under the project folder D:\Proj gives
            ' D:\Proj\Raster.mdb.
            strField = CStr(pRow1.Value(pRow1.Fields.FindField("RasterGDB")))
            m_wsnRasGDB = m_wsnProject & "\" & strField

            strField = CStr(pRow1.Value(pRow1.Fields.FindField("SwatGDB")))
            m_wsnSwatGDB = strField

            ' With m_wsnProject set to D:\Proj, this yields D:\Proj\Scenarios\Default\TxtInOut.
            m_wsnTextInOut = m_wsnProject + "\Scenarios\Default\TxtInOut"

            ' Only a value equal to 1 enables the dependent commands; 0 or any other number leaves
            ' bSetup False.
            If pRow1.Value(pRow1.Fields.FindField("DoneModelSetup")) = 1 Then
                bSetup = True
            Else
                bSetup = False
            End If

            ' The row and cursor are released explicitly instead of being left to finalization,
            ' the row first because it came from the cursor.
            Marshal.ReleaseComObject(pRow1)
            Marshal.ReleaseComObject(pCur)
            pCur = Nothing
            pRow1 = Nothing
            pTab = Nothing
            pFWS = Nothing

            ' The row and cursor are released above. Dropping the table and workspace references
            ' and forcing a collection lets their COM wrappers be released before the next refresh.
            GC.Collect()

            'Changes to prevent from the command enabled when the database is not swat 2005 version.
            If bSetup Then
                Enabled = True
            Else
                Enabled = False
            End If
            'End changes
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
            Name = "Point Source Discharges"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Uses the same form and shared variable as cmdInlet, with point-source text and mType
        ' "pp"; all of these are set before the modal ShowDialog.
        frmSelPtSrcForm = New frmSelPtSrc
        frmSelPtSrcForm.Text = "Select Point Source"
        frmSelPtSrcForm.mLabelText = "Select Point Source"
        frmSelPtSrcForm.mType = "pp"
        frmSelPtSrcForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Enabled above reads m_pApp, which this OnCreate leaves alone; cmdDatabases and
    ''' cmdSubbasinsData store the hook there in their own OnCreate.
    ''' </summary>
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

End Class
End Namespace
