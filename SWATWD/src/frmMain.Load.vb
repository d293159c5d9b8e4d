' Prepares the watershed delineation form when it loads: it finds the project database, reads the
' raster name from its MasterProgress table and opens the project workspaces. It then records in
' two hashtables which standard rasters exist in the Grid folder and which exist in the raster
' database. Grid copies win when the persisted input paths in gxdic are set. When the tool was
' used before, it reloads the rasters and feature layers that match the last step in
' gxe_btnIDClicked. It then enables the step buttons up to that step and fills the text boxes and
' labels from gxdic. gxerl is advanced through the procedure so that ErrHandler is told which
' stage failed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Runs once when the form loads and fills the shared m_ fields that the form's later step
	''' handlers read. It returns early without marking the form open if the project database is
	''' missing or GetDEMParams fails.
	''' </summary>
	Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sTmpPath As String
        Dim strFileName As String
        Dim strExtension As String
        Dim pFld As IField
        Dim pRas As IRasterLayer
        Dim bMask As Boolean
        Dim bDemFound As Boolean
        Dim bDem As Boolean
        Dim pDEMGds As IGeoDataset
        Dim pDS As IDataset
        Dim pEnumDS As IEnumDataset
        Dim lngPrjDir As Integer
        Dim pTb As ITable
        Dim pFWS As IFeatureWorkspace
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pRasWS As IRasterWorkspace
        Dim pRasDS As IRasterDataset
        Dim pConRas As IRaster
        Dim pWorkspace As IWorkspace
        Dim strProjectName As String
        Dim strGDBname As String
        Dim strtime, strdate As String
        Dim pFSO As Scripting.FileSystemObject
        Dim lastIndex As Short
        Dim strTmp As String
        Dim l As Short

        ' Any error not handled locally jumps to ErrHandler, which receives the current gxerl as
        ' its location.
        On Error GoTo ErrHandler
        bolSubParms = False
        ' Each hashtable maps a standard raster name to 0 or 1; the two dataset scans below set 1
        ' for each raster they find. bRasterInGDB covers the raster database and bRasterInGrid the
        ' Grid folder. Later reads use these flags to choose which workspace to open.
        bRasterInGDB = New System.Collections.Hashtable
        bRasterInGDB.Add("SourceDem", 0)
        bRasterInGDB.Add("Mask", 0)
        bRasterInGDB.Add("DigitStream", 0)
        bRasterInGDB.Add("TargetDem", 0)
        bRasterInGDB.Add("FillDem", 0)
        bRasterInGDB.Add("FlowDir", 0)
        bRasterInGDB.Add("FlowAcc", 0)
        bRasterInGDB.Add("StreamLink", 0)
        bRasterInGDB.Add("Watershed", 0)
        bRasterInGDB.Add("ClipDem", 0)
        bRasterInGDB.Add("Slope", 0)


        bRasterInGrid = New System.Collections.Hashtable
        bRasterInGrid.Add("SourceDem", 0)
        bRasterInGrid.Add("Mask", 0)
        bRasterInGrid.Add("DigitStream", 0)
        bRasterInGrid.Add("TargetDem", 0)
        bRasterInGrid.Add("FillDem", 0)
        bRasterInGrid.Add("FlowDir", 0)
        bRasterInGrid.Add("FlowAcc", 0)
        bRasterInGrid.Add("StreamLink", 0)
        bRasterInGrid.Add("Watershed", 0)
        bRasterInGrid.Add("ClipDem", 0)
        bRasterInGrid.Add("Slope", 0)

        m_HelpItem.Text = "Help"
        ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf Me.m_HelpItem_Click

        ' The late-bound FileSystemObject is used only for the existence check on the project
        ' database path.
        pFSO = CreateObject("Scripting.FileSystemObject")
        m_pMxDoc = m_pApp.Document

        m_pMap = m_pMxDoc.FocusMap
        m_pActView = m_pMxDoc.ActivatedView

        Call AL_checkSAL()

        l = 1000

        ' For the SWAT model, the database path is taken from the application caption. Otherwise
        ' m_wsnOutGDB keeps its earlier value.
        If m_strModel = "SWAT" Then
            m_wsnOutGDB = m_pApp.Caption
        End If

        ' Without an existing project database nothing else can be opened, so the form is hidden
        ' and closed before any workspace is touched.
        If pFSO.FileExists(m_wsnOutGDB) = False Then
            MsgBox("Project is not setup." & vbCrLf & "Set up the project first...", MsgBoxStyle.Exclamation, "ArcSWAT")
            Me.Hide()
            Me.Close()
            Exit Sub
        Else
            m_wsnProject = FileDir(m_wsnOutGDB)
        End If

        strGDBname = FileName(m_wsnOutGDB, False)
        strtime = VB6.Format(Today, "ddmmmyyyy") & "_" & VB6.Format(TimeOfDay, "hh") & "hr" & VB6.Format(TimeOfDay, "mm") & "min"

        ' Only the first row of MasterProgress is read. An empty table leaves pRow as Nothing, so
        ' the field access raises an error and control goes to ErrHandler.
        pFWS = ws_OpenAccessDatabase(m_wsnOutGDB)
        pTb = pFWS.OpenTable("MasterProgress")
        pCursor = pTb.Search(Nothing, False)
        pRow = pCursor.NextRow

        strProjectName = pRow.Value(pRow.Fields.FindField("RasterGDB"))
        ' The cursor is released as soon as the value is read so that the COM object does not hold
        ' the table open.
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        pCursor = Nothing

        ' m_wsnRasGDB has no extension; the raster database scan below appends ".mdb" when it
        ' builds dataset paths.
        m_wsnRasGDB = m_wsnProject & "\" & strProjectName

        ' A non-empty persisted input path is first pointed at the project's Grid folder. The GDB
        ' scan below changes it to the database copy only when the Grid scan finds no raster with
        ' that name.
        If gxdic.Item(mxePST.ePST_txtDemPath) <> "" Then
            persistvar(gxdic, mxePST.ePST_txtDemPath, m_wsnProject & "\Watershed\Grid\SourceDem")
        End If

        If gxdic.Item(mxePST.ePST_txtMaskPath) <> "" Then
            persistvar(gxdic, mxePST.ePST_txtMaskPath, m_wsnProject & "\Watershed\Grid\Mask")
        End If

        If gxdic.Item(mxePST.ePST_txtBurnInPath) <> "" Then
            persistvar(gxdic, mxePST.ePST_txtBurnInPath, m_wsnProject & "\Watershed\Grid\DigitStream")
        End If


        m_pWS = New SWWorkspace

        m_pApp.StatusBar.Message(0) = "Setup project directories and workspaces..."
        ' Creates the project directories and workspaces. It must run before the workspace getters
        ' below, which read from m_pWS.
        m_pWS.setupProjectDirectories(m_pApp, m_wsnProject, strGDBname, strProjectName)

        'Set project workspaces
        m_pFGDBWS = m_pWS.workspace(SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB)
        m_pRGDBWS = m_pWS.workspace(SWWorkspace.mxeSWWSType.mxeSWWSTypeRGDB)
        m_pGridWS = m_pWS.workspace(SWWorkspace.mxeSWWSType.mxeSWWSTypeRaster)
        ' The Grid workspace is also held through its raster interface so that rasters can be
        ' opened from it by name.
        pRasWS = m_pGridWS
        m_pShapeWS = m_pWS.workspace(SWWorkspace.mxeSWWSType.mxeSWWSTypeShape)

        m_pTempWS = ws_openWorkspace(m_wsnProject & "\Watershed\Temp", mxeWSType.mxeWSTypeRaster)

        ' Removes stale layers from the map before the scans and lookups below.
        lyr_deleteInvalidLayer(m_pApp)

        gxerl = 1
        pWorkspace = m_pGridWS
        ' The Grid folder is scanned for datasets of every type. The raster database scan below
        ' enumerates raster datasets only.
        pEnumDS = pWorkspace.Datasets(esriDatasetType.esriDTAny)
        pDS = pEnumDS.Next
        gxerl = 100
        Do While Not pDS Is Nothing
            ' While the scan runs, gxerl holds the current dataset name, so an error report shows
            ' which dataset failed.
            gxerl = pDS.Name
            ' Names are compared in lower case, so a dataset named "SourceDEM" or "sourcedem" sets
            ' the "SourceDem" flag. For the three input rasters the persisted path is also set to
            ' the Grid copy.
            Select Case LCase(pDS.Name)
                Case "sourcedem"
                    persistvar(gxdic, mxePST.ePST_txtDemPath, m_wsnProject & "\Watershed\Grid\SourceDem")
                    bRasterInGrid.Item("SourceDem") = 1
                Case "mask"
                    persistvar(gxdic, mxePST.ePST_txtMaskPath, m_wsnProject & "\Watershed\Grid\Mask")
                    bRasterInGrid.Item("Mask") = 1
                Case "digitstream"
                    persistvar(gxdic, mxePST.ePST_txtBurnInPath, m_wsnProject & "\Watershed\Grid\DigitStream")
                    bRasterInGrid.Item("DigitStream") = 1
                Case "targetdem"
                    bRasterInGrid.Item("TargetDem") = 1
                Case "filldem"
                    bRasterInGrid.Item("FillDem") = 1
                Case "flowdir"
                    bRasterInGrid.Item("FlowDir") = 1
                Case "flowacc"
                    bRasterInGrid.Item("FlowAcc") = 1
                Case "streamlink"
                    bRasterInGrid.Item("StreamLink") = 1
                Case "watershed"
                    bRasterInGrid.Item("Watershed") = 1
                Case "clipdem"
                    bRasterInGrid.Item("ClipDem") = 1
                Case "slope"
                    bRasterInGrid.Item("Slope") = 1
            End Select
            gxerl = "100: " & pDS.Name
            ' Errors from releasing the dataset or moving to the next one are ignored here; the
            ' normal handler is restored after the next dataset is fetched.
            On Error Resume Next
            If System.Runtime.InteropServices.Marshal.IsComObject(pDS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pDS)
            pDS = Nothing

            pDS = pEnumDS.Next
            On Error GoTo ErrHandler
        Loop

        ' This scan must run after the Grid scan, because it sets the input paths to the database
        ' copies only when the Grid flag is still 0. For example, a SourceDem in both places keeps
        ' the Grid path and still sets both flags.
        gxerl = 2
        pWorkspace = m_pRGDBWS
        pEnumDS = pWorkspace.Datasets(esriDatasetType.esriDTRasterDataset)
        pDS = pEnumDS.Next
        Do While Not pDS Is Nothing
            Select Case LCase(pDS.Name)
                Case "sourcedem"
                    If bRasterInGrid.Item("SourceDem") = 0 Then
                        persistvar(gxdic, mxePST.ePST_txtDemPath, m_wsnRasGDB & ".mdb\SourceDem")
                    End If
                    bRasterInGDB.Item("SourceDem") = 1
                Case "mask"
                    If bRasterInGrid.Item("Mask") = 0 Then
                        persistvar(gxdic, mxePST.ePST_txtMaskPath, m_wsnRasGDB & ".mdb\Mask")
                    End If
                    bRasterInGDB.Item("Mask") = 1
                Case "digitstream"
                    If bRasterInGrid.Item("DigitStream") = 0 Then
                        persistvar(gxdic, mxePST.ePST_txtBurnInPath, m_wsnRasGDB & ".mdb\DigitStream")
                    End If
                    bRasterInGDB.Item("DigitStream") = 1
                Case "targetdem"
                    bRasterInGDB.Item("TargetDem") = 1
                Case "filldem"
                    bRasterInGDB.Item("FillDem") = 1
                Case "flowdir"
                    bRasterInGDB.Item("FlowDir") = 1
                Case "flowacc"
                    bRasterInGDB.Item("FlowAcc") = 1
                Case "streamlink"
                    bRasterInGDB.Item("StreamLink") = 1
                Case "watershed"
                    bRasterInGDB.Item("Watershed") = 1
                Case "clipdem"
                    bRasterInGDB.Item("ClipDem") = 1
                Case "slope"
                    bRasterInGDB.Item("Slope") = 1
            End Select

            If System.Runtime.InteropServices.Marshal.IsComObject(pDS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pDS)
            pDS = Nothing

            pDS = pEnumDS.Next
        Loop

        gxerl = 3
        'Read a DEM
        If gxdic.Item(mxePST.ePST_dirtyWSDTool) Then
            m_pApp.StatusBar.Message(0) = "Reading dataset..."
            bDem = True
            m_pApp.StatusBar.Message(0) = "Reading source dem..."
            ' A missing TargetDem must not abort the load, so the open is done with errors ignored
            ' and pRasDS stays Nothing. TargetDem is taken from the Grid folder when the Grid scan
            ' found it and from the raster database otherwise.
            On Error Resume Next
            If bRasterInGrid.Item("TargetDem") = 1 Then
                pRasDS = pRasWS.OpenRasterDataset("TargetDem")
            Else
                pRasDS = m_pRGDBWS.OpenRasterDataset("TargetDem")
            End If

            On Error GoTo ErrHandler
            If Not pRasDS Is Nothing Then
                ' The dataset becomes a raster and then a layer. m_tdemgds is then assigned the
                ' raster held in pConRas.
                m_tdemgds = cvs_rds2r(pRasDS)
                pConRas = m_tdemgds
                m_tdemrl = cvs_r2rl(pConRas)
                m_tdemgds = pConRas
            End If

            gxerl = 4
            ' Looks up the source DEM layer by the persisted full path; bDemFound is passed along
            ' with it and is checked below.
            m_sdemrl = lyr_findByFullname(m_pApp, gxdic.Item(mxePST.ePST_txtDemPath), bDemFound)

            ' Falls back to a map layer named SOURCEDEM, compared case-insensitively. The loop
            ' does not stop at the first hit, so the last matching layer wins.
            If m_sdemrl Is Nothing Then
                For i = 0 To m_pMap.LayerCount - 1
                    If UCase(m_pMap.Layer(i).Name) = "SOURCEDEM" Then
                        m_sdemrl = m_pMap.Layer(i)
                    End If
                Next
            End If

            ' m_sdemgds is taken from the layer only when bDemFound is True.
            If bDemFound = True Then
                m_sdemgds = m_sdemrl.Raster
            End If

            m_maskrl = lyr_findByFullname(m_pApp, gxdic.Item(mxePST.ePST_txtMaskPath), bMask)


            ' The burn-in layer is looked up only when a burn-in path is stored and is not empty.
            If gxdic.Exists(mxePST.ePST_txtBurnInPath) And gxdic.Item(mxePST.ePST_txtBurnInPath) <> "" Then
                m_dsrl = lyr_findByFullname(m_pApp, gxdic.Item(mxePST.ePST_txtBurnInPath), True)
            End If


            ' The branches compare gxe_btnIDClicked against mxeBTN values and depend on the enum's
            ' declared order. Steps before flow direction/accumulation need only the DEM
            ' parameters.
            If gxe_btnIDClicked < mxeBTN.mxeBTN_flowdirAcc Then
                If Not GetDEMParams(m_sdemrl) Then
                    Exit Sub
                End If

            ElseIf gxe_btnIDClicked >= mxeBTN.mxeBTN_flowdirAcc Then
                gxerl = 5


                ' Flow rasters are read only when neither user streams nor user watersheds are
                ' set. These opens run under ErrHandler, so a missing raster ends the load.
                If gxdic.Item(mxePST.ePST_txtUsersStreams) = "" And gxdic.Item(mxePST.ePST_txtUserWshds) = "" Then


                    m_pApp.StatusBar.Message(0) = "Reading flow accumulation..."
                    sTmpPath = m_pGridWS.PathName
                    sTmpPath = ws_uniqueFilename(sTmpPath, "FlowAcc", "")

                    ' The numeric suffix after "FlowAcc" is taken from the name that
                    ' ws_uniqueFilename returns, and 1 is subtracted. If it returned "FlowAcc3",
                    ' the suffix 3 gives 2 and the name "FlowAcc2" is opened. A result of
                    ' "FlowAcc1" gives 0 and the plain name "FlowAcc".
                    lngPrjDir = Val(Mid(sTmpPath, Len("FlowAcc") + 1)) - 1

                    If lngPrjDir = 0 Then
                        sTmpPath = "FlowAcc"
                    Else
                        sTmpPath = "FlowAcc" & Trim(Str(lngPrjDir))
                    End If

                    ' Only the Grid open uses the suffixed name; the raster database copy is
                    ' always opened as "FlowAcc".
                    If bRasterInGrid.Item("FlowAcc") = 1 Then
                        pRasDS = pRasWS.OpenRasterDataset(sTmpPath)
                    Else
                        pRasDS = m_pRGDBWS.OpenRasterDataset("FlowAcc")
                    End If


                    If Not pRasDS Is Nothing Then
                        m_pFAgds = cvs_rds2r(pRasDS)
                    End If

                    m_pApp.StatusBar.Message(0) = "Reading flow direction..."
                    sTmpPath = m_pGridWS.PathName
                    sTmpPath = ws_uniqueFilename(sTmpPath, "FlowDir", "")

                    ' Same suffix rule as for flow accumulation: "FlowDir4" from ws_uniqueFilename
                    ' leads to opening "FlowDir3".
                    lngPrjDir = Val(Mid(sTmpPath, Len("FlowDir") + 1)) - 1

                    If lngPrjDir = 0 Then
                        sTmpPath = "FlowDir"
                    Else
                        sTmpPath = "FlowDir" & Trim(Str(lngPrjDir))
                    End If

                    If bRasterInGrid.Item("FlowDir") = 1 Then
                        pRasDS = pRasWS.OpenRasterDataset(sTmpPath)
                    Else
                        pRasDS = m_pRGDBWS.OpenRasterDataset("FlowDir")
                    End If

                    If Not pRasDS Is Nothing Then
                        m_pFDgds = cvs_rds2r(pRasDS)
                    End If

                End If
                ' GetDEMParams runs on every path that reaches this point. If it fails, the load
                ' stops before the hydro feature dataset is opened.
                If Not GetDEMParams(m_sdemrl) Then
                    Exit Sub
                End If
                'call function to set DEM parameters

                m_pApp.StatusBar.Message(0) = "Setting up dem properties..."

                m_pApp.StatusBar.Message(0) = "Accessing archydro featuredataset..."

                ' The feature dataset name comes from m_pWS's default member, indexed by the FDSN
                ' constant.
                m_pHydroFDS = m_pFGDBWS.OpenFeatureDataset(m_pWS(SWWorkspace.mxeSWDSN.mxeSWDSN_FDSN))
            End If

            gxerl = 6
            ' Stream definition and outlet editing steps. User-supplied watersheds choose option 1
            ' and the user layers; otherwise the computed stream link raster and the sub-watershed
            ' reach and outlet layers are used.
            If gxe_btnIDClicked >= mxeBTN.mxeBTN_strDef And gxe_btnIDClicked <= mxeBTN.mxeBTN_redefine Then
                If gxdic.Exists(mxePST.ePST_txtUserWshds) = True And gxdic.Item(mxePST.ePST_txtUserWshds) <> "" Then
                    optStreamDef(1).Checked = True
                    txtUserWs.Text = gxdic.Item(mxePST.ePST_txtUserWshds)

                    'Watershed delineation
                    m_pWSDFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFWSD)

                    txtUserSt.Text = gxdic.Item(mxePST.ePST_txtUsersStreams)

                    m_pHEFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH)


                    ' The WDFNOUTLET layer is preferred; WDFOUTLET is used only when
                    ' GetLayerByName returns Nothing for the first.
                    If Not m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFNOUTLET) Is Nothing Then
                        m_pMPFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFNOUTLET)
                    Else
                        m_pMPFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFOUTLET)
                    End If

                Else
                    optStreamDef(0).Checked = True


                    'Sub-watershed delineation
                    'read from user stream definition
                    'Only MPFL is defined by user
                    'Stream and outlet will be calculated
                    m_pApp.StatusBar.Message(0) = "Reading streamlink raster..."
                    ' This open runs under ErrHandler, so a StreamLink raster that exists in
                    ' neither workspace ends the load.
                    If bRasterInGrid.Item("StreamLink") = 1 Then
                        pRasDS = pRasWS.OpenRasterDataset("StreamLink")
                    Else
                        pRasDS = m_pRGDBWS.OpenRasterDataset("StreamLink")
                    End If

                    If Not pRasDS Is Nothing Then
                        m_pSLgds = cvs_rds2r(pRasDS)
                    End If

                    m_pApp.StatusBar.Message(0) = "Reading hydroedge featureclass..."
                    m_pHEFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFREACH)

                    ' When GetLayerByName returns Nothing, the feature class is opened from the
                    ' FGDB and a new layer is made from it, passing the PCFREACH name constant.
                    If Not m_pHEFL Is Nothing Then
                    Else
                        pDS = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
                        If Not pDS Is Nothing Then
                            m_pHEFL = m_pWS.createlayer(pDS, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH, False)
                        End If
                    End If

                    ' With no reach layer, the step is moved back to flow direction/accumulation.
                    ' The button chain below then enables only the first four steps.
                    If m_pHEFL Is Nothing Then
                        gxe_btnIDClicked = mxeBTN.mxeBTN_flowdirAcc
                    End If

                    m_pApp.StatusBar.Message(0) = "Reading monitoring point featureclasses.."
                    m_pMPFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET)
                    If Not m_pMPFL Is Nothing Then
                    Else
                        pDS = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
                        If Not pDS Is Nothing Then
                            m_pMPFL = m_pWS.createlayer(pDS, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFOUTLET, False)
                        End If

                    End If

                    ' A missing outlet layer also moves the step back to flow
                    ' direction/accumulation, even when the reach layer was found.
                    If m_pMPFL Is Nothing Then
                        gxe_btnIDClicked = mxeBTN.mxeBTN_flowdirAcc
                    End If

                    m_pUDWSDFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFUDWSD)
                End If

            ElseIf gxe_btnIDClicked >= mxeBTN.mxeBTN_select And gxe_btnIDClicked < mxeBTN.mxeBTN_wsdDelin Then
                If gxdic.Exists(mxePST.ePST_txtUserWshds) = True And gxdic.Item(mxePST.ePST_txtUserWshds) <> "" Then
                    optStreamDef(1).Checked = True
                    'Watershed delineation
                    txtUserWs.Text = gxdic.Item(mxePST.ePST_txtUserWshds)

                    m_pWSDFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFWSD)

                    txtUserSt.Text = gxdic.Item(mxePST.ePST_txtUsersStreams)

                    m_pHEFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH)
                Else
                    optStreamDef(0).Checked = True

                    If Not m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET) Is Nothing Then
                        m_pMPFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFOUTLET)
                    End If

                    m_pHEFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_SDFREACH)

                End If

            ElseIf gxe_btnIDClicked >= mxeBTN.mxeBTN_wsdDelin And gxe_btnIDClicked < mxeBTN.mxeBTN_SBNParamsCalc Then
                gxerl = 6

                If gxdic.Exists(mxePST.ePST_txtUserWshds) = True And gxdic.Item(mxePST.ePST_txtUserWshds) <> "" Then
                    optStreamDef(1).Checked = True

                    'Watershed delineation
                    txtUserWs.Text = gxdic.Item(mxePST.ePST_txtUserWshds)
                    txtUserSt.Text = gxdic.Item(mxePST.ePST_txtUsersStreams)
                Else
                    optStreamDef(0).Checked = True
                End If
                If Not m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFNOUTLET) Is Nothing Then
                    m_pMPFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFNOUTLET)
                Else
                    m_pMPFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFOUTLET)
                End If

                m_pHEFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH)

                m_pWSDFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFWSD)

                m_pILFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFIL)
                ' m_bInlandExist records whether the WDFIL layer was found.
                If m_pILFL Is Nothing Then
                    m_bInlandExist = False
                Else
                    m_bInlandExist = True
                End If


                gxerl = 6
                On Error Resume Next
                ' pRasDS is cleared before each open that ignores errors. Otherwise a failed open
                ' would leave a raster from an earlier read, such as StreamLink, in pRasDS and it
                ' would be converted as the watershed.
                pRasDS = Nothing
                If bRasterInGrid.Item("Watershed") = 1 Then
                    pRasDS = pRasWS.OpenRasterDataset("Watershed")
                Else
                    pRasDS = m_pRGDBWS.OpenRasterDataset("Watershed")
                End If
                On Error GoTo ErrHandler

                If Not pRasDS Is Nothing Then
                    m_pWSDGDS = cvs_rds2r(pRasDS)
                End If

                gxerl = 7
                On Error Resume Next
                pRasDS = Nothing
                If bRasterInGrid.Item("ClipDem") = 1 Then
                    pRasDS = pRasWS.OpenRasterDataset("ClipDem")
                Else
                    pRasDS = m_pRGDBWS.OpenRasterDataset("ClipDem")
                End If
                On Error GoTo ErrHandler

                If Not pRasDS Is Nothing Then
                    m_pClipDEMGDS = cvs_rds2r(pRasDS)
                End If
            ElseIf gxe_btnIDClicked >= mxeBTN.mxeBTN_SBNParamsCalc Then

                If gxdic.Exists(mxePST.ePST_txtUserWshds) = True And gxdic.Item(mxePST.ePST_txtUserWshds) <> "" Then
                    optStreamDef(1).Checked = True
                    txtUserWs.Text = gxdic.Item(mxePST.ePST_txtUserWshds)
                    txtUserSt.Text = gxdic.Item(mxePST.ePST_txtUsersStreams)
                Else
                    optStreamDef(0).Checked = True
                End If

                m_pHEFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFREACH)

                m_pWSDFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFWSD)

                m_pMPFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFMP)

                m_pHJFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_PCFOUTLET)

                m_pILFL = m_pWS.GetLayerByName(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFIL)
                If m_pILFL Is Nothing Then
                    m_bInlandExist = False
                Else
                    m_bInlandExist = True
                End If

            End If
        Else

            ' This call is not final: the button chain below always runs, and its call replaces
            ' this one.
            EnableProcedure(True, False, False, False, False, False, False, False, False, False, False)
        End If

        gxerl = 8


        '************Enable all buttons*****************

        m_pApp.StatusBar.Message(0) = "Enableling buttons..."

        ' Each EnableProcedure call passes eleven flags, one per procedure control. More of them
        ' are True the later the step, up to the last, which does not enable the stream definition
        ' controls.
        If gxe_btnIDClicked = mxeBTN.mxeBTN_openDem Then
            EnableProcedure(True, True, True, False, False, False, False, False, False, False, False)
        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_delinMask Then
            EnableProcedure(True, True, True, False, False, False, False, False, False, False, False)

        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_flowdirAcc Then
            EnableProcedure(True, True, True, True, False, False, False, False, False, False, False)
        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_strDef Then
            EnableProcedure(True, True, True, True, True, True, True, False, False, False, False)

        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_openTable Then
            EnableProcedure(True, True, True, True, True, True, True, False, False, False, False)
        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_addPoint Then
            EnableProcedure(True, True, True, True, True, True, True, False, False, False, False)
        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_removeIOutlet Or gxe_btnIDClicked = mxeBTN.mxeBTN_redefine Then
            EnableProcedure(True, True, True, True, True, True, True, False, False, False, False)
        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_select Or gxe_btnIDClicked = mxeBTN.mxeBTN_undo Then
            EnableProcedure(True, True, True, True, True, True, True, True, False, False, False)

        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_wsdDelin Then
            EnableProcedure(True, True, True, True, False, False, False, False, True, False, False)

        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_SBNParamsCalc Then
            EnableProcedure(True, True, True, True, False, False, False, False, False, True, True)
        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_AddResrv Then
            EnableProcedure(True, True, True, True, False, False, False, False, False, True, True)
        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_remResrv Then
            EnableProcedure(True, True, True, True, False, False, False, False, False, True, True)

        Else
            EnableProcedure(True, False, False, False, False, False, False, False, False, False, False)

        End If

        ' With user-defined streams the stream definition command is disabled, whatever
        ' EnableProcedure set.
        If optStreamDef(1).Checked Then
            cmdStream.Enabled = False
        End If

        If gxdic.Exists(mxePST.ePST_txtDemPath) Then
            txtDemPath.Text = gxdic.Item(mxePST.ePST_txtDemPath)
        End If

        If gxdic.Exists(mxePST.ePST_txtMaskPath) Then
            txtMask.Text = gxdic.Item(mxePST.ePST_txtMaskPath)
        End If

        If gxdic.Exists(mxePST.ePST_txtThresholdArea) Then
            txtThresholdArea.Text = gxdic.Item(mxePST.ePST_txtThresholdArea)
            If txtThresholdArea.Text <> "" Then
                ' The threshold area is converted to a cell count by dividing by the area of one
                ' cell and rounding with CInt. For example, 500 with a cell area of 0.25 gives
                ' 2000, which is also stored in m_lngThreshold. An empty text box skips this step.
                lblThresholdCellNum.Text = CInt(CSng(txtThresholdArea.Text) / m_dblCellArea)
                m_lngThreshold = CInt(lblThresholdCellNum.Text)
            End If
            ' The label shows the allowed range from 0.5% of the total accumulated area up to the
            ' full value. For example, a total of 20000 shows "Area: (100 - 20000)".
            lblArea.Text = "Area: (" & CLng(gxdic.Item(mxePST.ePST_propTotalAccArea) * 0.005) & " - " & CLng(gxdic.Item(mxePST.ePST_propTotalAccArea)) & ")"
        End If

        If gxdic.Exists(mxePST.ePST_txtBurnInPath) Then
            txtBurnIn.Text = gxdic.Item(mxePST.ePST_txtBurnInPath)
        End If
        If gxdic.Exists(mxePST.ePST_txtAddbyTable) Then
            txtAddByTable.Text = gxdic.Item(mxePST.ePST_txtAddbyTable)
        End If

        lblOutlets.Text = "Number of Outlets: " & gxdic.Item(mxePST.ePST_ntmNumOutlets)
        lblSubs.Text = "Number of Subbasins: " & gxdic.Item(mxePST.ePST_ntmNumSubs)


        DockBar(m_pApp)

        ' Both dirty flags are set so that the next load takes the branch that reloads saved
        ' state.
        persistvar(gxdic, mxePST.ePST_dirtyWSDTool, True)
        persistvar(gxdic, mxePST.ePST_dirtyProjectSetup, True)

        ' The SWAT model shows the inlet option and the reservoir group. Any other model hides
        ' them and uses the sub-area title.
        If m_strModel = "SWAT" Then
            Me.Text = "Watershed Delineation"
            optInlet.Visible = True
            grpRes.Visible = True
        Else
            Me.Text = "Sub-Area Delineation"
            optInlet.Visible = False
            grpRes.Visible = False
        End If

        ' bolWshdFormOpen is set only at the end of a successful load; the early returns and the
        ' error path leave it unchanged.
        bolWshdFormOpen = True


        Exit Sub

ErrHandler:
        ' gxerl holds either a step number or the name of the dataset being scanned when the error
        ' happened.
        ErrHandler(Err.Number, Err.Description, "Watersheddelineation", "Form_Load", gxerl)

    End Sub

End Class
