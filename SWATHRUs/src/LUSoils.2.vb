' Provides the land use and soil definition command and gates it on the watershed delineation step
' recorded in the project database. Each Enabled call first makes sure a SwatAppPath setting
' exists. It then treats the ArcMap caption as the Access project database, reads the first
' MasterProgress row, and fills the shared path variables m_wsnRasGDB, m_wsnSwatGDB, m_wsnGrid,
' m_wsnText and m_wsnTextInOut. bWsdDel and the return value follow the DoneWSDDel flag, so these
' values are in place whenever the command is enabled and OnClick opens frmLULS.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.CatalogUI ' Gp Tool Dialog
Imports ESRI.ArcGIS.Catalog ' Gp tools
Imports ESRI.ArcGIS.Geoprocessor ' Gp
Imports ESRI.ArcGIS.Geoprocessing ' Gp
Imports ESRI.ArcGIS.Geodatabase ' Workspace
Imports ESRI.ArcGIS.DataManagementTools ' Convert arc ascii to raster
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System
Imports System.Reflection
Imports ESRI.ArcGIS.Framework

<ComClass("5AB88B8A-62E5-4269-9196-D02C921589C6", "2504669C-49F2-4279-AB47-9DA3D2FDE698", "035004E3-2BA9-4C3E-8777-9AD87CB16D32")> _
<System.Runtime.InteropServices.ProgId("SWAT_HRUs.LUSoils")> _
Partial Public Class LUSoils
    Implements ICommand

#Region "ESRI Component Category Registration"
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = COMMAND_CAPTION
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "&SWAT Tools"
        End Get
    End Property
    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            Dim aProgressCur As ICursor
            Dim fso As Scripting.FileSystemObject
            Dim pFWs As IFeatureWorkspace
            Dim tabLstProg As ITable
            Dim rowProgress As IRow
            Dim wsnCurProject As String
            Dim wsnRasGDB As String
            Dim wsnSwatGDB As String

            ' On first use the setting defaults to the folder of the running assembly with a
            ' trailing backslash; for an assembly at X\Tools\SWAT_HRUs.dll it becomes X\Tools\. A
            ' value that is already stored is not overwritten here.
            If System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath") Is Nothing Then
                Dim executingAssem As Assembly = Assembly.GetExecutingAssembly()
                Dim path2 As String = executingAssem.Location
                strSWATAppPath = System.IO.Path.GetDirectoryName(path2) & "\"
                System.Windows.Forms.Application.UserAppDataRegistry.SetValue("SwatAppPath", strSWATAppPath)
            End If
            ' Because the value is read back after any default is written, strSWATAppPath always
            ' comes from the registry past this point.
            strSWATAppPath = System.Windows.Forms.Application.UserAppDataRegistry.GetValue("SwatAppPath").ToString

            fso = CreateObject("Scripting.FileSystemObject")
            m_wsnOutGDB = m_pApp.Caption
            ' Without a project database file the command is disabled and bWsdDel is cleared
            ' before any table is opened.
            If Not fso.FileExists(m_wsnOutGDB) Then
                bWsdDel = False
                Return False
            End If
            ' The result of FileDir becomes the project folder that the derived paths below start
            ' from, except the SWAT database name.
            m_wsnProject = FileDir(m_wsnOutGDB)
            wsnCurProject = FileName(m_wsnOutGDB, False)
            pFWs = openAccessWorkspace(m_wsnOutGDB)
            tabLstProg = pFWs.OpenTable("MasterProgress")
            aProgressCur = tabLstProg.Search(Nothing, False)
            rowProgress = aProgressCur.NextRow
            wsnRasGDB = CStr(rowProgress.Value(rowProgress.Fields.FindField("RasterGDB")))
            ' RasterGDB is stored relative to the project folder, so a value R with project folder
            ' P gives P\R; SwatGDB in the next step is kept exactly as stored, with no project
            ' prefix.
            m_wsnRasGDB = m_wsnProject & "\" & wsnRasGDB
            wsnSwatGDB = CStr(rowProgress.Value(rowProgress.Fields.FindField("SwatGDB")))
            m_wsnSwatGDB = wsnSwatGDB
            ' These three folders are fixed relative to the project: P\Watershed\Grid,
            ' P\Watershed\text and P\Scenarios\Default\TxtInOut.
            m_wsnGrid = m_wsnProject & "\Watershed\Grid"
            m_wsnText = m_wsnProject & "\Watershed\text"
            m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

            ' Only a DoneWSDDel value of 1 enables the command; 0 or any other value disables it,
            ' and bWsdDel records the same outcome.
            If rowProgress.Value(rowProgress.Fields.FindField("DoneWSDDel")) = 1 Then
                aProgressCur = Nothing
                rowProgress = Nothing
                tabLstProg = Nothing
                pFWs = Nothing
                bWsdDel = True
                Return True
            Else
                aProgressCur = Nothing
                rowProgress = Nothing
                tabLstProg = Nothing
                pFWs = Nothing
                bWsdDel = False
                Return False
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
            Message = "Define Land Use and Soil data"
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Land Use and Soil Definition"
        End Get
    End Property
    Public Overloads Sub OnClick() Implements ICommand.OnClick
        frmLuSoils = New frmLULS
        frmLuSoils.init(m_pApp)
        frmLuSoils.ShowDialog()

    End Sub
    ''' <summary>
    ''' The hook is not kept, so Enabled and OnClick depend on m_pApp already holding the ArcMap
    ''' application.
    ''' </summary>
    Public Overloads Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub
    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Tooltip = "Define Land Use and Soil data"
        End Get
    End Property
End Class
