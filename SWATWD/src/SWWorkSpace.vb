' Keeps the folder layout and geodatabase connections of a watershed project inside ArcMap and
' gives the rest of the program name-based access to them. setupProjectDirectories must run first.
' It records the application, builds every folder and .mdb path in m_dir from the root, fills the
' dataset name table and opens whichever workspaces already exist on disk. Callers then pass a
' folder enum and a dataset-name enum, which are turned into a path and a name and handed to
' mAGUtil helpers to open, export, convert or delete data. The delete routines clear datasets from
' the two Access geodatabases and from the ArcHydro feature dataset, removing their map layers
' first.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem

<System.Runtime.InteropServices.ProgId("SWWorkspace_NET.SWWorkspace")> _
Public Class SWWorkspace
    ''' <summary>
    ''' These values index m_dir, which has 15 slots, so index 0 is never set. Project to TxtInOut
    ''' are folders listed so that each parent comes before its children. FGDB and RGDB hold the
    ''' paths of the two .mdb files rather than folders.
    ''' </summary>
    Public Enum mxeSWDir
        mxeSWDirProject = 1
        mxeSWDirWatershed
        mxeSWDirGrid
        mxeSWDirShape
        mxeSWDirTables
        mxeSWDirText
        mxeSWDirScenarios
        mxeSWDirDefault
        mxeSWDirScen
        mxeSWDirTablesIn
        mxeSWDirTablesOut
        mxeSWDirTxtInOut
        mxeSWDirFGDB
        mxeSWDirRGDB
    End Enum
    ''' <summary>
    ''' Selects which cached workspace the workspace function returns. FGDB and RGDB map onto slots
    ''' of m_pGDBWS through mxeSWGDBType. ArcInfo has no case there, so it yields Nothing.
    ''' </summary>
    Public Enum mxeSWWSType
        mxeSWWSTypeFGDB = 1
        mxeSWWSTypeRGDB
        mxeSWWSTypeRaster
        mxeSWWSTypeShape
        mxeSWWSTypeArcInfo
    End Enum
    ''' <summary>
    ''' Each value is an index into the name table filled by setupDatasetNames, so every value must
    ''' equal the position of its name in that list. RMASK and RDSTREAM are pinned to 30 and 31, and
    ''' SDFREACH restarts the count at 9, which puts Mask and DigitStream at the end of the list.
    ''' For example, SDFREACH = 9 maps to "SDREACH" and TMPBSN2 = 29 maps to "TMPBSN2". RWSD (8) and
    ''' PCFWSD (21) both map to "Watershed".
    ''' </summary>
    Public Enum mxeSWDSN
        mxeSWDSN_FDSN = 0
        mxeSWDSN_RSRCDEM
        mxeSWDSN_RFILLDEM
        mxeSWDSN_RFD
        mxeSWDSN_RFa
        mxeSWDSN_RTGTDEM
        mxeSWDSN_RSL
        mxeSWDSN_RCLIPDEM
        mxeSWDSN_RWSD
        mxeSWDSN_RMASK = 30
        mxeSWDSN_RDSTREAM = 31
        mxeSWDSN_SDFREACH = 9
        mxeSWDSN_SDFOUTLET
        mxeSWDSN_SDFISSTR
        mxeSWDSN_SDFUDWSD
        mxeSWDSN_WDFOUTLET
        mxeSWDSN_WDFNOUTLET
        mxeSWDSN_WDFREACH
        mxeSWDSN_WDFWSD
        mxeSWDSN_WDFCWSD
        mxeSWDSN_WDFCREACH
        mxeSWDSN_WDFIL
        mxeSWDSN_WDFBSN
        mxeSWDSN_PCFWSD
        mxeSWDSN_PCFREACH
        mxeSWDSN_PCFMP
        mxeSWDSN_PCFOUTLET
        mxeSWDSN_PCFLP
        mxeSWDSN_TMP
        mxeSWDSN_TMPWSD
        mxeSWDSN_TMPBSN1
        mxeSWDSN_TMPBSN2
    End Enum
    ''' <summary>
    ''' Also used as the index into m_pGDBWS and m_GDBName. Both are sized 3, so slots 1 and 2 are
    ''' used and slot 0 stays empty.
    ''' </summary>
    Public Enum mxeSWGDBType
        mxeSWGDBTypeFeature = 1
        mxeSWGDBTypeRaster
    End Enum
    '
    Private m_dir() As String = New String(14) {}
    'Workspace names
    Private m_pApp As IApplication
    ''' <summary>
    ''' Cached geodatabase connections, filled by connect2workspace and createGeodatabase. The
    ''' deleteDS and deleteRasterDatasets routines read them instead of reopening the files.
    ''' </summary>
    Private m_pGDBWS() As IFeatureWorkspace = New IFeatureWorkspace(2) {}
    Private m_GDBName() As String = New String(2) {}
    ''' <summary>
    ''' Raster folder workspace for the Grid directory. It is set only when that folder exists at
    ''' connect time and is otherwise left Nothing.
    ''' </summary>
    Public m_pGridWS As IRasterWorkspace
    Private m_pShapeWS As IFeatureWorkspace
    ''' <summary>
    ''' ArcHydro feature dataset inside the feature geodatabase. export2ArcHydro writes into it and
    ''' deleteDSinFDS empties it, so both need it set beforehand by connect2workspace or
    ''' createFeaturedataset.
    ''' </summary>
    Private m_pFDS As IFeatureDataset
    ''' <summary>
    ''' Scratch index into m_dir, written by SetDirIndex and read right after by createGeodatabase,
    ''' connect2gdb and removeGeodatabase. It carries no meaning between calls.
    ''' </summary>
    Private m_iDirIndex As Int16
    ''
    Default Public ReadOnly Property dsn(ByVal eSWDSN As mxeSWDSN) As String
        Get
            ' Read-only indexer that returns the stored dataset name for an enum value. For
            ' example, dsn(mxeSWDSN_RMASK) gives "Mask" once setupDatasetNames has run.
            dsn = mSWGlobal.m_dsn(eSWDSN)
        End Get
    End Property
    Public ReadOnly Property FeatureDataset() As Object 'IFeatureDataset
        Get
            FeatureDataset = Me.m_pFDS
        End Get
    End Property

    ''' <summary>
    ''' Fills m_dsn with the 32 dataset names in mxeSWDSN order, so the list and the loop bound (0
    ''' to 31) must grow together with the enum. The raster names also appear as literals in
    ''' deleteRasterDatasets and deleteRasterDatasets2, so renaming one here means updating those
    ''' filters too.
    ''' </summary>
    Private Sub setupDatasetNames()

        Dim ds As Object
        Dim iIdx As Short
        '
        ds = New Object() {"ArcHydro", "SourceDem", "FillDem", "FlowDir", "FlowAcc", _
                                "TargetDem", "StreamLink", "ClipDem", "Watershed", _
                                "SDREACH", "SDOUTLET", "IntersectedReach", _
                                "UDWatershed", "WDOUTLET", "WDNOUTLET", _
                                "WDREACH", "WDWATERSHED", "WDCWATERSHED", "WDCREACH", "Inland", "Basin", "Watershed", "Reach", _
                                "MonitoringPoint", "Outlet", "LongestPath", "TMP", "TMPWSD", "TMPBSN1", "TMPBSN2", "Mask", "DigitStream"}

        For iIdx = 0 To 31
            m_dsn(iIdx) = ds(iIdx)
        Next
        '
    End Sub
    ''' <summary>
    ''' Returns the stored path for a folder or geodatabase enum. It is empty until
    ''' setupProjectDirectories has run. WorkspaceFullName gives the same result.
    ''' </summary>
    Public Function wsn(ByRef enumDir As mxeSWDir) As String
        wsn = Me.m_dir(enumDir)
    End Function
    ''' <summary>
    ''' Returns the cached connection without opening anything. It is Nothing for any workspace
    ''' whose folder or file was missing when connect2workspace last ran.
    ''' </summary>
    Public Function workspace(ByRef eSWWSType As mxeSWWSType) As IWorkspace
        Select Case eSWWSType
            Case mxeSWWSType.mxeSWWSTypeFGDB
                workspace = Me.m_pGDBWS(mxeSWGDBType.mxeSWGDBTypeFeature)
            Case mxeSWWSType.mxeSWWSTypeRGDB
                workspace = Me.m_pGDBWS(mxeSWGDBType.mxeSWGDBTypeRaster)
            Case mxeSWWSType.mxeSWWSTypeRaster
                workspace = Me.m_pGridWS
            Case mxeSWWSType.mxeSWWSTypeShape
                workspace = Me.m_pShapeWS
        End Select
    End Function
    ''' <summary>
    ''' Opens each workspace only if its folder or .mdb file exists, so it can run on a half-built
    ''' project without errors from missing paths; createProjectDirectories calls it again after
    ''' creating them. The ArcHydro feature dataset is opened only when exist finds it in the
    ''' feature geodatabase. That check needs the name table, which is why setupProjectDirectories
    ''' calls setupDatasetNames before this.
    ''' </summary>
    Private Sub connect2workspace()
        Dim FS As Scripting.FileSystemObject
        FS = CreateObject("Scripting.FileSystemObject")
        '
        Me.m_pApp.StatusBar.Message(0) = "Connecting to workspaces..."
        ' Grid and Shapes are folders, checked with FolderExists. The geodatabases below are
        ' single .mdb files, checked with FileExists.
        If (FS.FolderExists(Me.m_dir(mxeSWDir.mxeSWDirGrid))) Then
            Me.m_pGridWS = mAGUtil.ws_openWorkspace(Me.m_dir(mxeSWDir.mxeSWDirGrid), mAGUtil.mxeWSType.mxeWSTypeRaster)
        End If
        If (FS.FolderExists(Me.m_dir(mxeSWDir.mxeSWDirShape))) Then
            Me.m_pShapeWS = mAGUtil.ws_openWorkspace(Me.m_dir(mxeSWDir.mxeSWDirShape), mAGUtil.mxeWSType.mxeWSTypeShape)
        End If
        '
        If (FS.FileExists(Me.m_dir(mxeSWDir.mxeSWDirFGDB))) Then
            ' The feature geodatabase is opened through the Access helper and stored in slot 1 of
            ' m_pGDBWS, the slot that workspace(FGDB) and deleteDSinAccess read.
            Me.m_pGDBWS(mxeSWGDBType.mxeSWGDBTypeFeature) _
                = mAGUtil.ws_openAccessWorkspace(Me.m_dir(mxeSWDir.mxeSWDirFGDB))
            If (Me.exist(Me.m_dir(mxeSWDir.mxeSWDirFGDB), mSWGlobal.m_dsn(mxeSWDSN.mxeSWDSN_FDSN))) Then 'Arc Hydo = "ArcHydro"
                Me.m_pApp.StatusBar.Message(0) = "Connecting to ArcHydro..."
                Me.m_pFDS = Me.m_pGDBWS(mxeSWGDBType.mxeSWGDBTypeFeature).OpenFeatureDataset(mSWGlobal.m_dsn(mxeSWDSN.mxeSWDSN_FDSN))
            End If
        End If
        ' The raster geodatabase goes into slot 2, the slot that workspace(RGDB), deleteDSinAccess
        ' and deleteRasterDatasets read.
        If (FS.FileExists(Me.m_dir(mxeSWDir.mxeSWDirRGDB))) Then
            Me.m_pGDBWS(mxeSWGDBType.mxeSWGDBTypeRaster) = mAGUtil.ws_openAccessWorkspace(Me.m_dir(mxeSWDir.mxeSWDirRGDB))
        End If
    End Sub
    ''' <summary>
    ''' Finds a map layer that points at the same data source as pL. It splits pL's source into
    ''' folder and dataset name and searches the map by that pair.
    ''' </summary>
    Public Function GetLayerByLayer(ByRef pL As ILayer) As ILayer
        GetLayerByLayer = Nothing
        '
        Dim sLyrName As String
        Dim sLyrDir As String
        '
        sLyrDir = mAGUtil.DS_DataSource(pL, mAGUtil.mxeDTNameType.mxeDTNameTypePathName)
        sLyrName = mAGUtil.DS_DataSource(pL, mAGUtil.mxeDTNameType.mxeDTNameTypeName)
        ' Drops one trailing backslash, so "...\Grid\" becomes "...\Grid". This gives the folder
        ' the same form as the paths built in m_dir, which never end in a separator.
        If Right(sLyrDir, 1) = "\" Then sLyrDir = Left(sLyrDir, Len(sLyrDir) - 1)
        GetLayerByLayer = mAGUtil.lyr_findByName(Me.m_pApp, sLyrDir, sLyrName, False)
        If GetLayerByLayer Is Nothing Then Exit Function
    End Function
    ''' <summary>
    ''' Same lookup as GetLayerByLayer, but the folder and name come from the enums. For example,
    ''' (mxeSWDirRGDB, mxeSWDSN_RFD) searches for "FlowDir" under the raster geodatabase path.
    ''' </summary>
    Public Function GetLayerByName(ByRef eSWDIR As mxeSWDir, ByRef eSWDSN As mxeSWDSN) As ILayer
        '
        GetLayerByName = mAGUtil.lyr_findByName(Me.m_pApp, Me.m_dir(eSWDIR), mSWGlobal.m_dsn(eSWDSN), False)
    End Function
    ''' <summary>
    ''' Saves pInGDS permanently under the enum-derived name in the enum-derived location. This
    ''' variant passes the Access workspace type, while makePermanentRaster passes the raster folder
    ''' type.
    ''' </summary>
    Public Function makePermanentRasterEx(ByRef pInGDS As IGeoDataset, ByRef eSWDIR As mxeSWDir, ByRef eSWDSN As mxeSWDSN) As IRaster
        makePermanentRasterEx = mAGUtil.ras_makepermanent(Me.m_pApp, pInGDS, Me.m_dir(eSWDIR), mSWGlobal.m_dsn(eSWDSN), False, mAGUtil.mxeRWSType.mxeRWSTypeAccess)
    End Function
    Public Function makePermanentRaster(ByRef pInGDS As IGeoDataset, ByRef eSWDIR As mxeSWDir, ByRef eSWDSN As mxeSWDSN) As IRaster
        makePermanentRaster = mAGUtil.ras_makepermanent(Me.m_pApp, pInGDS, Me.m_dir(eSWDIR), mSWGlobal.m_dsn(eSWDSN), False, mAGUtil.mxeRWSType.mxeRWSTypeRaster)
    End Function
    ''' <summary>
    ''' Must run before any other member. It records the application used for status messages and
    ''' map lookups, derives every path from rootPath, fills the name table and connects to whatever
    ''' exists. It creates nothing on disk; createProjectDirectories does that from the paths set
    ''' here.
    ''' </summary>
    Public Function setupProjectDirectories(ByRef pApp As IApplication, ByRef rootPath As String, ByRef FGDBName As String, ByRef RGDBName As String)
        'Set up the physical drectories and define the associated patnames
        '   as read-only properties.
        '
        Me.m_pApp = pApp 'mApp
        'initiate DSN
        m_GDBName(mxeSWGDBType.mxeSWGDBTypeFeature) = FGDBName
        m_GDBName(mxeSWGDBType.mxeSWGDBTypeRaster) = RGDBName
        'Catalogue
        Me.m_dir(mxeSWDir.mxeSWDirProject) = rootPath

        ' Paths nest by concatenation. With rootPath "P", Watershed is "P\Watershed" and Grid is
        ' "P\Watershed\Grid". The scenario tree hangs off "P\Scenarios" the same way.
        Me.m_dir(mxeSWDir.mxeSWDirWatershed) = Me.m_dir(mxeSWDir.mxeSWDirProject) & "\Watershed"
        Me.m_dir(mxeSWDir.mxeSWDirGrid) = Me.m_dir(mxeSWDir.mxeSWDirWatershed) & "\Grid"
        Me.m_dir(mxeSWDir.mxeSWDirShape) = Me.m_dir(mxeSWDir.mxeSWDirWatershed) & "\Shapes"
        Me.m_dir(mxeSWDir.mxeSWDirTables) = Me.m_dir(mxeSWDir.mxeSWDirWatershed) & "\Tables"
        Me.m_dir(mxeSWDir.mxeSWDirText) = Me.m_dir(mxeSWDir.mxeSWDirWatershed) & "\text"

        Me.m_dir(mxeSWDir.mxeSWDirScenarios) = Me.m_dir(mxeSWDir.mxeSWDirProject) & "\Scenarios"
        Me.m_dir(mxeSWDir.mxeSWDirDefault) = Me.m_dir(mxeSWDir.mxeSWDirScenarios) & "\Defalut"
        Me.m_dir(mxeSWDir.mxeSWDirScen) = Me.m_dir(mxeSWDir.mxeSWDirDefault) & "\Scen"
        Me.m_dir(mxeSWDir.mxeSWDirTablesIn) = Me.m_dir(mxeSWDir.mxeSWDirDefault) & "\TablesIn"
        Me.m_dir(mxeSWDir.mxeSWDirTablesOut) = Me.m_dir(mxeSWDir.mxeSWDirDefault) & "\Tablesout"
        Me.m_dir(mxeSWDir.mxeSWDirTxtInOut) = Me.m_dir(mxeSWDir.mxeSWDirDefault) & "\TxtInOut"

        ' The extension is added only when missing: "mydata" becomes "P\mydata.mdb" and
        ' "mydata.mdb" stays "P\mydata.mdb". Only the last three characters are tested, so a name
        ' ending in "mdb" without a dot is kept as it is.
        If Right(FGDBName, 3) = "mdb" Then
            Me.m_dir(mxeSWDir.mxeSWDirFGDB) = Me.m_dir(mxeSWDir.mxeSWDirProject) & "\" & m_GDBName(mxeSWGDBType.mxeSWGDBTypeFeature) '"mydata.mdb"
        Else
            Me.m_dir(mxeSWDir.mxeSWDirFGDB) = Me.m_dir(mxeSWDir.mxeSWDirProject) & "\" & m_GDBName(mxeSWGDBType.mxeSWGDBTypeFeature) & ".mdb" '"mydata.mdb"
        End If

        If Right(RGDBName, 3) = "mdb" Then
            Me.m_dir(mxeSWDir.mxeSWDirRGDB) = Me.m_dir(mxeSWDir.mxeSWDirProject) & "\" & m_GDBName(mxeSWGDBType.mxeSWGDBTypeRaster) '"RasterData.mdb"
        Else
            Me.m_dir(mxeSWDir.mxeSWDirRGDB) = Me.m_dir(mxeSWDir.mxeSWDirProject) & "\" & m_GDBName(mxeSWGDBType.mxeSWGDBTypeRaster) & ".mdb" '"RasterData.mdb"
        End If
        ' Names are filled before connecting because connect2workspace looks up the ArcHydro
        ' dataset name in the table this fills.
        setupDatasetNames()
        connect2workspace()
        '
    End Function
    ''' <summary>
    ''' Exports pInDataset, limited to pSelSet, into the location given by eWSDir under the
    ''' enum-derived name, using the Access program type. bNewName is passed through unchanged.
    ''' </summary>
    Public Function export2mdb(ByRef pInDataset As IDataset, ByRef eWSDir As mxeSWDir, _
                        ByRef eSWDSN As mxeSWDSN, ByRef pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet, _
                        ByRef bNewName As Boolean) As IFeatureClass
        export2mdb = mAGUtil.fc_exportds(Me.m_pApp, pInDataset, Me.m_dir(eWSDir), _
        mSWGlobal.m_dsn(eSWDSN), pSelSet, mAGUtil.mxeProgIDType.mxeProgIDTypeAccess, bNewName)
    End Function
    ''' <summary>
    ''' Needs setupProjectDirectories first. Folders are made in enum order from Project (1) to
    ''' TxtInOut (12), which puts each parent before its children; this matters because
    ''' FileSystemObject.CreateFolder does not create missing parents. Existing folders are kept,
    ''' and the loop counter is the module variable mSWGlobal.i. The two .mdb files are then
    ''' created, asking before overwriting, and all workspaces are reconnected.
    ''' </summary>
    Public Function createProjectDirectories()
        '
        Dim FS As Scripting.FileSystemObject
        FS = CreateObject("Scripting.FileSystemObject")

        For mSWGlobal.i = mxeSWDir.mxeSWDirProject To mxeSWDir.mxeSWDirTxtInOut
            If Not FS.FolderExists(m_dir(mSWGlobal.i)) Then
                FS.CreateFolder(Me.m_dir(mSWGlobal.i))
            End If
        Next
        'geodatabases
        Me.createGeodatabase(Me.m_GDBName(mxeSWGDBType.mxeSWGDBTypeFeature), mxeSWGDBType.mxeSWGDBTypeFeature)
        Me.createGeodatabase(Me.m_GDBName(mxeSWGDBType.mxeSWGDBTypeRaster), mxeSWGDBType.mxeSWGDBTypeRaster)
        connect2workspace()
    End Function
    ''' <summary>
    ''' Opens a raster dataset by enum name from either the raster geodatabase (Access workspace) or
    ''' the Grid folder. Any other eSWDIR matches no case and returns Nothing, leaving isRDSDirty as
    ''' passed. Any error, such as a missing dataset, jumps to L0 and also returns Nothing.
    ''' </summary>
    Public Function openrds(ByRef eSWDIR As mxeSWDir, ByRef eSWDSN As mxeSWDSN, Optional ByRef isRDSDirty As Boolean = False) As IRasterDataset
        On Error GoTo L0
        Dim pRws As IRasterWorkspace
        Dim pRwsEx As IRasterWorkspaceEx
        Select Case eSWDIR
            Case mxeSWDir.mxeSWDirRGDB
                pRwsEx = mAGUtil.ras_openWorkspace(Me.m_dir(eSWDIR), mAGUtil.mxeRWSType.mxeRWSTypeAccess, False)
                openrds = pRwsEx.OpenRasterDataset(mSWGlobal.m_dsn(eSWDSN))
                ' isRDSDirty is ByRef, so the caller sees True whenever either of the two branches
                ' ran.
                isRDSDirty = True 'GDB
            Case mxeSWDir.mxeSWDirGrid
                pRws = mAGUtil.ras_openWorkspace(Me.m_dir(eSWDIR), mAGUtil.mxeRWSType.mxeRWSTypeRaster, False)
                openrds = pRws.OpenRasterDataset(mSWGlobal.m_dsn(eSWDSN))
                isRDSDirty = True 'Grid
        End Select
        Exit Function
L0:
        openrds = Nothing
    End Function
    Public Function opends( _
            ByRef eSWDIR As mxeSWDir, _
            ByRef eSWDSN As mxeSWDSN, _
            ByRef eSWWSType As mxeSWWSType, _
            ByRef eDSType As esriDatasetType) As IDataset
        '
        opends = mAGUtil.ws_opends(Me.m_dir(eSWDIR), mSWGlobal.m_dsn(eSWDSN), eSWWSType, eDSType)
    End Function
    Public Sub deleteds(ByRef pDS As IDataset)
        Call mAGUtil.ws_deletedataset(Me.m_pApp, pDS)
    End Sub
    ''' <summary>
    ''' Deletes every dataset of type eDSType from one of the two cached Access geodatabases,
    ''' removing each one's map layer first. Only FGDB and RGDB select a workspace; other types
    ''' leave pWS Nothing and end at the empty-workspace message. An error in the loop goes to
    ''' ErrHandler, so deletion stops at the failing dataset and earlier ones stay deleted.
    ''' </summary>
    Public Sub deleteDSinAccess(ByRef eSWWSType As mxeSWWSType, ByRef eDSType As ESRI.ArcGIS.Geodatabase.esriDatasetType)
        On Error GoTo L0
        '
        Dim FS As Scripting.FileSystemObject
        Dim pWS As IWorkspace
        Dim pDS As IDataset
        Dim pEDS As IEnumDataset
        Dim pSL As ISchemaLock
        Dim pLyr As ILayer
        Dim pMXDoc As IMxDocument
        Dim pMap As IMap
        Dim exist As Boolean
        pMXDoc = CType(Me.m_pApp.Document, IMxDocument)
        pMap = pMXDoc.FocusMap
        '
        If eSWWSType = mxeSWWSType.mxeSWWSTypeFGDB Then
            pWS = Me.m_pGDBWS(mxeSWGDBType.mxeSWGDBTypeFeature)
        ElseIf eSWWSType = mxeSWWSType.mxeSWWSTypeRGDB Then
            pWS = Me.m_pGDBWS(mxeSWGDBType.mxeSWGDBTypeRaster)
        End If
        '

        'Delete *.ldb file
        Dim sLDB As String
        FS = CreateObject("Scripting.FileSystemObject")
        On Error Resume Next
        ' The lock file shares the .mdb base name: "P\mydata.mdb" loses its last three characters
        ' and becomes "P\mydata.ldb". Errors are ignored here, so a missing lock file or a Nothing
        ' workspace does not stop the routine.
        sLDB = Left(pWS.PathName, Len(pWS.PathName) - 3) + "ldb"
        ' The True argument forces deletion even if the lock file is read-only.
        FS.DeleteFile(sLDB, True)
        On Error GoTo 0
        '
        If pWS Is Nothing Then
            MsgBox("empty workspace", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        End If
        '
        pEDS = pWS.Datasets(eDSType)
        If pEDS Is Nothing Then Exit Sub
        pDS = pEDS.Next
        While Not pDS Is Nothing
            pSL = pDS
            ' The map layer is removed first, and the exclusive schema lock is taken before
            ' Delete, so neither the lock nor the map holds on to the dataset. The lock is then
            ' set back to shared.
            pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
            If exist Then
                pMap.DeleteLayer(pLyr)
            End If
            pSL.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            pDS.Delete()
            pSL.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
            pSL = Nothing

            pDS = pEDS.Next
        End While
        gxerl = 4
        pEDS = Nothing
        pWS = Nothing
        '
        System.GC.Collect()
        '
        Exit Sub
L0:
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "mSWMain", "deleteDSinAccess", gxerl)
    End Sub
    ''' <summary>
    ''' Empties the ArcHydro feature dataset in m_pFDS, removing each subset's map layer before
    ''' taking an exclusive schema lock and deleting it. It needs m_pFDS set by connect2workspace or
    ''' createFeaturedataset; otherwise a message is shown and nothing is deleted.
    ''' </summary>
    Public Sub deleteDSinFDS()
        On Error GoTo L0
        '
        Dim FS As Scripting.FileSystemObject
        Dim pDS As IDataset
        Dim pLyr As ILayer
        Dim pMXDoc As IMxDocument
        Dim pMap As IMap
        Dim exist As Boolean
        pMXDoc = CType(Me.m_pApp.Document, IMxDocument)
        pMap = pMXDoc.FocusMap
        '
        'Delete *.ldb file
        Dim pSL As ISchemaLock
        Dim sLDB As String
        FS = CreateObject("Scripting.FileSystemObject")
        On Error Resume Next
        ' Follows the same lock-file rule as deleteDSinAccess: the last three characters of the
        ' .mdb path are swapped for "ldb". Errors are ignored so that a Nothing m_pFDS reaches the
        ' check below.
        sLDB = Left(Me.m_pFDS.Workspace.PathName, Len(Me.m_pFDS.Workspace.PathName) - 3) + "ldb"
        FS.DeleteFile(sLDB, True)
        'end of deleting
        On Error GoTo 0
        '
        If Me.m_pFDS Is Nothing Then
            MsgBox("no reference to ArcHydro...", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        End If
        '
        If Me.m_pFDS.Subsets Is Nothing Then Exit Sub
        pDS = Me.m_pFDS.Subsets.Next
        While Not pDS Is Nothing
            pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
            If exist Then
                pMap.DeleteLayer(pLyr)
            End If
            pSL = pDS
            pSL.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
            pDS.Delete()
            pSL.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)
            pSL = Nothing

            ' Subsets is read again on each pass, so the loop takes whichever subset comes first
            ' after the delete and ends when none remain. GC.Collect then frees released COM
            ' wrappers before the next delete.
            pDS = Me.m_pFDS.Subsets.Next
            System.GC.Collect()
        End While
        Exit Sub
L0:
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "SWWorkspace", "deleteDSinFDS", gxerl)
        '
    End Sub
    ''' <summary>
    ''' Clears raster datasets from the cached raster geodatabase before a processing step is rerun;
    ''' strButton names the step and decides which names survive. OpenDEM keeps none and OpenMask
    ''' keeps SourceDem. OpenBurnIn adds Mask, Fdir adds DigitStream, and Streams adds TargetDem,
    ''' FillDem, FlowAcc and FlowDir. WshdDelin adds StreamLink and SubParams adds Watershed and
    ''' ClipDem. An unknown strButton deletes nothing.
    ''' </summary>
    Public Sub deleteRasterDatasets(ByRef strButton As String)
        On Error GoTo L0
        '
        Dim pDS As IDataset
        Dim pEDS As IEnumDataset
        Dim pLyr As ILayer
        Dim pMXDoc As IMxDocument
        Dim pMap As IMap
        Dim exist As Boolean
        pMXDoc = CType(Me.m_pApp.Document, IMxDocument)
        pMap = pMXDoc.FocusMap
        '
        Dim pWS As IWorkspace
        pWS = Me.m_pGDBWS(mxeSWGDBType.mxeSWGDBTypeRaster)
        If pWS Is Nothing Then
            MsgBox("empty workspace", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        End If
        '
        pEDS = pWS.Datasets(esriDatasetType.esriDTRasterDataset)
        If pEDS Is Nothing Then
            Exit Sub
        End If
        pDS = pEDS.Next
        ' Example: with "Streams", a dataset named StreamLink loses its map layer and is deleted,
        ' while FlowDir fails both tests and stays.
        Select Case strButton
            Case "OpenDEM"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    pDS.Delete()
                    pDS = pEDS.Next
                End While
            Case "OpenMask"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    ' The layer test and the delete test list the same kept names, so a kept
                    ' dataset also keeps its map layer.
                    If exist And (Not (pDS.Name = "SourceDem")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If Not pDS.Name = "SourceDem" Then pDS.Delete()
                    pDS = pEDS.Next
                End While
            Case "OpenBurnIn"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If Not (pDS.Name = "SourceDem") And (Not (pDS.Name = "Mask")) Then pDS.Delete()
                    pDS = pEDS.Next
                End While
            Case "Fdir"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "DigitStream")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If Not (pDS.Name = "SourceDem") And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "DigitStream")) Then pDS.Delete()
                    pDS = pEDS.Next
                End While
            Case "Streams"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "DigitStream")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "DigitStream")) Then pDS.Delete()

                    pDS = pEDS.Next
                End While
            Case "WshdDelin"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "StreamLink")) And (Not (pDS.Name = "DigitStream")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "StreamLink")) And (Not (pDS.Name = "DigitStream")) Then pDS.Delete()

                    pDS = pEDS.Next
                End While
            Case "SubParams"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "StreamLink")) And (Not (pDS.Name = "Watershed")) And (Not (pDS.Name = "ClipDem")) And (Not (pDS.Name = "DigitStream")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "StreamLink")) And (Not (pDS.Name = "Watershed")) And (Not (pDS.Name = "ClipDem")) And (Not (pDS.Name = "DigitStream")) Then pDS.Delete()

                    pDS = pEDS.Next
                End While
        End Select

        pEDS = Nothing

        Exit Sub
L0:
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "SwWorkspace", "deleteRasterDatasets", gxerl)
    End Sub
    ''' <summary>
    ''' Applies the same step rules and kept names as deleteRasterDatasets to a workspace passed in
    ''' by the caller instead of the cached raster geodatabase. A Nothing pWS shows the
    ''' empty-workspace message and returns.
    ''' </summary>
    Public Sub deleteRasterDatasets2(ByRef strButton As String, ByRef pWS As IWorkspace)
        On Error GoTo L0
        '
        Dim pDS As IDataset
        Dim pEDS As IEnumDataset
        Dim pLyr As ILayer
        Dim pMXDoc As IMxDocument
        Dim pMap As IMap
        Dim exist As Boolean
        pMXDoc = CType(Me.m_pApp.Document, IMxDocument)
        pMap = pMXDoc.FocusMap
        '
        If pWS Is Nothing Then
            MsgBox("empty workspace", MsgBoxStyle.Exclamation, "ArcSWAT")
            Exit Sub
        End If
        '
        pEDS = pWS.Datasets(esriDatasetType.esriDTRasterDataset)
        If pEDS Is Nothing Then
            Exit Sub
        End If
        pDS = pEDS.Next
        Select Case strButton
            Case "OpenDEM"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    pDS.Delete()
                    pDS = pEDS.Next
                End While
            Case "OpenMask"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If Not pDS.Name = "SourceDem" Then pDS.Delete()
                    pDS = pEDS.Next
                End While
            Case "OpenBurnIn"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If Not (pDS.Name = "SourceDem") And (Not (pDS.Name = "Mask")) Then pDS.Delete()
                    pDS = pEDS.Next
                End While
            Case "Fdir"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "DigitStream")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If Not (pDS.Name = "SourceDem") And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "DigitStream")) Then pDS.Delete()
                    pDS = pEDS.Next
                End While
            Case "Streams"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "DigitStream")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "DigitStream")) Then pDS.Delete()

                    pDS = pEDS.Next
                End While
            Case "WshdDelin"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "StreamLink")) And (Not (pDS.Name = "DigitStream")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "StreamLink")) And (Not (pDS.Name = "DigitStream")) Then pDS.Delete()

                    pDS = pEDS.Next
                End While
            Case "SubParams"
                While Not pDS Is Nothing
                    pLyr = mAGUtil.lyr_findbyDataset(Me.m_pApp, pDS, exist)
                    If exist And (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "StreamLink")) And (Not (pDS.Name = "Watershed")) And (Not (pDS.Name = "ClipDem")) And (Not (pDS.Name = "DigitStream")) Then
                        pMap.DeleteLayer(pLyr)
                    End If
                    If (Not (pDS.Name = "SourceDem")) And (Not (pDS.Name = "Mask")) And (Not (pDS.Name = "TargetDem")) And (Not (pDS.Name = "FillDem")) And (Not (pDS.Name = "FlowAcc")) And (Not (pDS.Name = "FlowDir")) And (Not (pDS.Name = "StreamLink")) And (Not (pDS.Name = "Watershed")) And (Not (pDS.Name = "ClipDem")) And (Not (pDS.Name = "DigitStream")) Then pDS.Delete()

                    pDS = pEDS.Next
                End While
        End Select

        pEDS = Nothing

        Exit Sub
L0:
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "SwWorkspace", "deleteRasterDatasets", gxerl)
    End Sub
    '
    Private Sub SetDirIndex(ByRef eGDBType As mxeSWGDBType)
        ' Maps a geodatabase type to its m_dir slot: Feature to 13 (FGDB) and Raster to 14 (RGDB).
        ' Any other value leaves the previous m_iDirIndex in place.
        If eGDBType = mxeSWGDBType.mxeSWGDBTypeFeature Then
            Me.m_iDirIndex = mxeSWDir.mxeSWDirFGDB
        ElseIf eGDBType = mxeSWGDBType.mxeSWGDBTypeRaster Then
            Me.m_iDirIndex = mxeSWDir.mxeSWDirRGDB
        End If
    End Sub
    ''' <summary>
    ''' Builds a layer for pGDS, named from the table. bAdd is forwarded and defaults to True.
    ''' </summary>
    Public Function createlayer(ByRef pGDS As IGeoDataset, ByRef eSWDSN As mxeSWDSN, Optional ByRef bAdd As Boolean = True) As ILayer
        createlayer = mAGUtil.lyr_create(Me.m_pApp, pGDS, mSWGlobal.m_dsn(eSWDSN), bAdd, False)
    End Function
    ''' <summary>
    ''' Deletes the named dataset inside the enum folder or geodatabase. exportShape2ArcHydro uses
    ''' it to drop its TMP copy.
    ''' </summary>
    Public Function delete(ByRef eSWDIR As mxeSWDir, ByRef eSWDSN As mxeSWDSN)
        mAGUtil.ws_deletefile(Me.m_pApp, Me.m_dir(eSWDIR), mSWGlobal.m_dsn(eSWDSN))
    End Function
    ''' <summary>
    ''' Copies the selected features of a feature layer or feature class into the ArcHydro feature
    ''' dataset under the enum name, optionally adding a HydroID. A feature class is first wrapped
    ''' in a layer so both inputs follow the same selection path. The selection made here is cleared
    ''' before returning, so a layer passed in is left with no selection.
    ''' </summary>
    Public Function export2ArcHydro(ByRef pSrceDS As IDataset, ByRef pQFlt As IQueryFilter, _
                                    ByRef eSWDSN As mxeSWDSN, Optional ByRef dblValueAdded As Double = -1) As IFeatureClass

        '   To workaround the inconsistency between Geodatabases and shape files regarding the #
        '       of feature classes that can be associated with a particular ObjectClass,
        '       we will need to SELECT / COPY / PASTE data to create new spatial datasets
        '       having only three fields: a FID,the PrimaryKey, and the ShapeField.
        Dim pFlyr As IFeatureLayer
        If TypeOf pSrceDS Is IFeatureLayer Then
            pFlyr = CType(pSrceDS, IFeatureLayer)
        ElseIf TypeOf pSrceDS Is IFeatureClass Then
            pFlyr = mAGUtil.cvs_fc2fl(pSrceDS)
        End If
        '
        Dim pFSel As IFeatureSelection
        pFSel = CType(pFlyr, IFeatureSelection)
        ' A Nothing pQFlt, as passed by exportShape2ArcHydro, selects every feature. The new
        ' selection replaces any earlier one on the layer.
        pFSel.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
        Dim pSelSet As ISelectionSet
        pSelSet = pFSel.SelectionSet
        'If there is value to be added, then open up the input feature layer as a table, add
        '   the value, and store the value that was added
        Dim pSrTab As IDataset
        pSrTab = CType(pFlyr, IDataset)
        Dim pFC As IFeatureClass
        Dim pFeat As IFeature
        Dim pFCur As IFeatureCursor = Nothing
        Dim fldIdx As Integer
        ' Writes only the selected features into m_pFDS inside the feature geodatabase, so m_pFDS
        ' must already be open.
        pFC = mAGUtil.fc_createInFDS(pSrTab, Me.m_pFDS, Me.m_dir(mxeSWDir.mxeSWDirFGDB), mSWGlobal.m_dsn(eSWDSN), pSelSet, False)
        pFlyr = pSrTab
        '
        If dblValueAdded <> -1 Then
            'Open the feature class as a table
            '
            '   (NOTE:add a  field to hold the primary key ID)
            mAGUtil.Table_AddField(pFC, "HydroID", True, esriFieldType.esriFieldTypeInteger, 10, 0, 0)
            '
            'Loop through the feature class
            '   adding the value to the first fields
            pFCur = pFC.Search(Nothing, False)
            pFeat = pFCur.NextFeature
            fldIdx = pFC.FindField("HydroID")
            While Not pFeat Is Nothing
                ' HydroID is dblValueAdded plus the value in the class's first field. For example,
                ' an offset of 1000 and a first-field value of 7 store 1007. With the default of
                ' -1, no HydroID field is added at all.
                pFeat.Value(fldIdx) = dblValueAdded + pFeat.Value(0)
                pFeat.Store()
                'Get the next insert feature
                pFeat = pFCur.NextFeature
            End While
        End If
        '
        export2ArcHydro = pFC
        '
        pFSel.Clear()
        ''
        pFlyr = Nothing
        ' References are dropped and a collection is forced so the COM objects behind them are
        ' released promptly.
        pFSel = Nothing
        pFeat = Nothing
        pSelSet = Nothing
        pFCur = Nothing
        pFC = Nothing
        '
        System.GC.Collect()
        '
    End Function
    ''' <summary>
    ''' Sends a layer into ArcHydro in two steps. First, the selected features (or all of them, when
    ''' no selection set is given) are exported to a temporary TMP class in the feature geodatabase.
    ''' That class is then wrapped in a layer, passed to export2ArcHydro with no filter, and deleted
    ''' afterwards. pSelSet is ByRef, so a caller passing Nothing gets back the full selection set
    ''' made here.
    ''' </summary>
    Public Function exportShape2ArcHydro(ByRef pSrceFL As IFeatureLayer, ByRef pSelSet As ISelectionSet, ByRef eSWDSN As mxeSWDSN, Optional ByRef dblValueAdded As Double = -1) As IFeatureClass
        Dim pFL As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pFSel As IFeatureSelection
        '
        If pSelSet Is Nothing Then
            pFSel = CType(pSrceFL, IFeatureSelection)
            'new feature class will contain all features in pSrceFL
            pFSel.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
            pSelSet = pFSel.SelectionSet
        End If
        '
        pFC = mAGUtil.fc_exportds(Me.m_pApp, pSrceFL, Me.m_dir(mxeSWDir.mxeSWDirFGDB), mSWGlobal.m_dsn(mxeSWDSN.mxeSWDSN_TMP), pSelSet, mAGUtil.mxeProgIDType.mxeProgIDTypeAccess, False)
        pFL = mAGUtil.cvs_fc2fl(pFC)
        ' Must finish before the delete below, since export2ArcHydro reads from the TMP class.
        exportShape2ArcHydro = Me.export2ArcHydro(pFL, Nothing, eSWDSN, dblValueAdded)
        'Now, delete the temporary dataset
        Call Me.delete(mxeSWDir.mxeSWDirFGDB, mxeSWDSN.mxeSWDSN_TMP)
        '
        pFC = Nothing
        pFSel = Nothing
        pFL = Nothing
        System.GC.Collect()
        '
    End Function
    ''' <summary>
    ''' Creates or replaces one of the two .mdb files and caches its connection in m_pGDBWS. The
    ''' existence check uses the path built by setupProjectDirectories, while creation uses sGDBName
    ''' in the project folder, so both must name the same file. If the file exists, the user chooses
    ''' between overwriting it and reconnecting to it.
    ''' </summary>
    Public Function createGeodatabase(ByRef sGDBName As String, ByRef eGDBType As mxeSWGDBType) As IFeatureWorkspace
        Dim FS As Scripting.FileSystemObject
        FS = CreateObject("Scripting.FileSystemObject")
        Me.SetDirIndex(eGDBType)
        m_GDBName(eGDBType) = sGDBName
        ' m_iDirIndex was just set by SetDirIndex, so this tests the FGDB or RGDB path in m_dir.
        If Not (FS.FileExists(Me.m_dir(Me.m_iDirIndex))) Then
            'Create new geodatabase
            Me.m_pGDBWS(eGDBType) = mAGUtil.ws_createmdb(Me.m_dir(mxeSWDir.mxeSWDirProject), sGDBName, True)
        Else
            'Remove the existing geodatabase
            Dim respond As MsgBoxResult
            respond = MsgBox("File already exists... Do you want to overwrite it?", MsgBoxStyle.YesNo, "ArcSWAT")
            If respond = MsgBoxResult.Yes Then
                ' The old file is removed before the create call runs for the same name.
                FS.DeleteFile(Me.m_dir(Me.m_iDirIndex), True)
                Me.m_pGDBWS(eGDBType) = mAGUtil.ws_createmdb(Me.m_dir(mxeSWDir.mxeSWDirProject), sGDBName, True)
            Else
                Me.m_pGDBWS(eGDBType) = Me.connect2gdb(eGDBType)
            End If
        End If
        '
        createGeodatabase = Me.m_pGDBWS(eGDBType)
        '
    End Function
    ''' <summary>
    ''' Opens the .mdb file for the given type, or shows a message and returns Nothing when it is
    ''' missing. The result is not cached here; callers such as createGeodatabase store it.
    ''' </summary>
    Public Function connect2gdb(ByRef eGDBType As mxeSWGDBType) As IFeatureWorkspace
        Dim FS As Scripting.FileSystemObject
        '
        FS = CreateObject("Scripting.FileSystemObject")
        '
        SetDirIndex(eGDBType)
        If FS.FileExists(Me.m_dir(Me.m_iDirIndex)) Then
            connect2gdb = mAGUtil.ws_OpenAccessDatabase(Me.m_dir(Me.m_iDirIndex))
        Else
            MsgBox("file does not exists", MsgBoxStyle.Exclamation, "ArcSWAT")
            connect2gdb = Nothing
        End If
    End Function
    ''' <summary>
    ''' True when ws_opendataset returns a dataset for that name in that path. connect2workspace
    ''' uses it to test for the ArcHydro feature dataset before opening it.
    ''' </summary>
    Public Function exist(ByRef sFilePath As String, ByRef sFileName As String) As Boolean
        Dim pDS As IDataset
        pDS = mAGUtil.ws_opendataset(sFilePath, sFileName)
        If Not pDS Is Nothing Then
            exist = True
            pDS = Nothing
        Else
            exist = False
        End If
    End Function
    ''' <summary>
    ''' Deletes the .mdb file for the given type if it exists. The cached connection in m_pGDBWS is
    ''' not cleared.
    ''' </summary>
    Public Sub removeGeodatabase(ByRef eGDBType As mxeSWGDBType)
        Dim FS As Scripting.FileSystemObject
        '
        FS = CreateObject("Scripting.FileSystemObject")
        Me.SetDirIndex(eGDBType)
        If FS.FileExists(Me.m_dir(Me.m_iDirIndex)) Then
            FS.DeleteFile(Me.m_dir(Me.m_iDirIndex), True)
        End If
    End Sub
    ''' <summary>
    ''' Creates the ArcHydro feature dataset in the feature geodatabase with a widened spatial
    ''' domain. The result is stored in m_pFDS for export2ArcHydro and deleteDSinFDS. On error,
    ''' ErrHandler runs and Nothing is returned.
    ''' </summary>
    Public Function createFeaturedataset(ByRef pSpatialReference As ISpatialReference) As ESRI.ArcGIS.Geodatabase.FeatureDataset
        On Error GoTo L0
        '
        Dim pFWS As IFeatureWorkspace = mAGUtil.ws_OpenFeatureWorkspace(Me.m_dir(mxeSWDir.mxeSWDirFGDB))
        Dim pSpatRef As ISpatialReference
        ' pSpatRef refers to the same object as the argument, so the caller's spatial reference
        ' gets the widened domain too.
        pSpatRef = pSpatialReference
        'Modify the SpatialDomain to contain a little extra room
        'Get the current Domain
        Dim mnx, mxx, mxy, mny As Double
        pSpatialReference.GetDomain(mnx, mxx, mny, mxy)
        Dim HRngX, HRngY As Double 'halfrange
        HRngX = mxx - mnx
        HRngY = mxy - mny
        ' Each bound moves outward by 250000 units of the spatial reference. For example, an x
        ' domain of 100 to 500 becomes -249900 to 250500.
        pSpatRef.SetDomain(mnx - 250000, mxx + 250000, mny - 250000, mxy + 250000)
        Me.m_pFDS = pFWS.CreateFeatureDataset(mSWGlobal.m_dsn(mxeSWDSN.mxeSWDSN_FDSN), pSpatRef)
        createFeaturedataset = Me.m_pFDS

        Exit Function
L0:
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "SWWorkspace", "createFeaturedataset", Nothing)
    End Function
    '
    '
    Public Sub removeAndreceateDirectory(ByRef eDirName As mxeSWDir)
        Dim FS As Scripting.FileSystemObject
        Dim pDir As String
        FS = CreateObject("Scripting.FileSystemObject")
        ' Empties a project folder by deleting and recreating it. With force False, DeleteFolder
        ' raises an error on read-only content, and FileSystemObject also raises one when the
        ' folder is missing. No handler is set, so either error stops the routine before the
        ' folder is recreated.
        pDir = WorkspaceFullName(eDirName)
        FS.DeleteFolder(pDir, False)
        FS.CreateFolder(pDir)

    End Sub
    ''' <summary>
    ''' Returns the same m_dir entry as wsn.
    ''' </summary>
    Public Function WorkspaceFullName(ByRef eDirName As mxeSWDir) As String
        WorkspaceFullName = Me.m_dir(eDirName)
    End Function
    '
    Public Function openFeatureclass() As IFeatureClass
    End Function
    ''' <summary>
    ''' Copies the selected features of pInDS into the feature geodatabase under the enum name.
    ''' bNewName and the trailing 0 go to the helper unchanged.
    ''' </summary>
    Public Function createFeatureclass(ByRef pInDS As IDataset, ByRef pInSelset As ISelectionSet, ByRef eSWDSN As mxeSWDSN, Optional ByRef bNewName As Boolean = False)
        createFeatureclass = mAGUtil.fc_createFromSelected(Me.m_pApp, pInDS, Me.m_dir(mxeSWDir.mxeSWDirFGDB), _
            mSWGlobal.m_dsn(eSWDSN), pInSelset, mAGUtil.mxeProgIDType.mxeProgIDTypeAccess, bNewName, 0)
    End Function
    ''' <summary>
    ''' Writes the shapes of the source features that pass pCopyQFlt into a new shapefile in the
    ''' folder pathname. No attribute values are copied. With bNewName True (the default), OutName
    ''' is replaced by the result of ws_uniqueFilename. Because OutName is ByRef, the caller sees
    ''' the name actually used.
    ''' </summary>
    Public Function copyAndCreateFeatureclass(ByRef pSourceFeaturelayer As IFeatureLayer, ByRef pCopyQFlt As IQueryFilter, ByRef pathname As String, ByRef OutName As String, Optional ByRef bNewName As Boolean = True) As IFeatureClass
        On Error GoTo L0
        '
        'Assume valid Inputs:
        Dim pInFC As IFeatureClass = pSourceFeaturelayer.FeatureClass
        Dim pInFCur As IFeatureCursor
        Dim pInGDS As IGeoDataset = pSourceFeaturelayer 'has the same CRS as that of the pInFeatureClass
        Dim pSpatRef As ISpatialReference = pInGDS.SpatialReference 'SHAPEREF
        '
        Dim pInFeat As IFeature
        Dim pOutFeat As IFeature
        Dim pGeom As IGeometry
        Dim pOutFields As IFields
        '
        Dim pOutFC As IFeatureClass
        Dim pOutFWS As IFeatureWorkspace
        Dim pOutWSF As IWorkspaceFactory
        '============
        If bNewName Then OutName = mAGUtil.ws_uniqueFilename(pathname, OutName, "")
        '============
        '
        pOutFields = New Fields
        ' The field set holds just one geometry field, named after the source shape field and
        ' declared as polygon whatever the source geometry type.
        pOutFields = basicFeatureClassFields(pInFC, pSpatRef)
        pOutWSF = New ShapefileWorkspaceFactoryClass
        pOutFWS = pOutWSF.OpenFromFile(pathname, 0)
        'Create new featureclass in outFWS
        pOutFC = pOutFWS.CreateFeatureClass(OutName, pOutFields, Nothing, Nothing, esriFeatureType.esriFTSimple, pInFC.ShapeFieldName, "")
        '
        pInFCur = pInFC.Search(pCopyQFlt, False)
        pInFeat = pInFCur.NextFeature

        While Not pInFeat Is Nothing
            pGeom = pInFeat.Shape
            pOutFeat = pOutFC.CreateFeature
            pOutFeat.Shape = pGeom
            pOutFeat.Store()

            pInFeat = pInFCur.NextFeature
        End While
        ' Releases the cursor's COM reference at once rather than at garbage collection. If an
        ' error occurs earlier, this step is skipped, ErrHandler runs and Nothing is returned.
        If System.Runtime.InteropServices.Marshal.IsComObject(pInFCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pInFCur)
        Return pOutFC
        '
L0:
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "SMBasin", "CopyAndCreateFeatureclass", Nothing)
        '
    End Function
    ''' <summary>
    ''' Returns a field set holding a single polygon geometry field, named after pFC's shape field
    ''' and using pSpatRef. On error, it returns Nothing after ErrHandler runs.
    ''' </summary>
    Public Function basicFeatureClassFields(ByRef pFC As IFeatureClass, ByRef pSpatRef As ISpatialReference) As IFields
        On Error GoTo L0
        '
        basicFeatureClassFields = Nothing
        '
        Dim pFields As IFields = New Fields
        Dim pFieldsEdit As IFieldsEdit = pFields
        '
        addGeometryField(pFC.ShapeFieldName, pSpatRef, pFieldsEdit, esriGeometryType.esriGeometryPolygon)
        Return pFields
        '
L0:
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "SMBasin", "BasicFeatureClassFields", Nothing)
        '
    End Function
    '
    Public Sub addGeometryField(ByRef sShapeFieldName As Object, ByRef pSpatRef As ISpatialReference, ByRef pFieldsEdit As IFieldsEdit, Optional ByRef geomType As ESRI.ArcGIS.Geometry.esriGeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
        ' Builds a geometry field from a GeometryDef with the given type and spatial reference and
        ' appends it to pFieldsEdit; geomType defaults to polygon. sShapeFieldName arrives as
        ' Object and is assigned to the string Name property.
        On Error GoTo L0
        '
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = New ESRI.ArcGIS.Geodatabase.Field
        Dim pFieldEdit As IFieldEdit = pField
        '
        pFieldEdit.Name = sShapeFieldName
        '
        pFieldEdit.Type = esriFieldType.esriFieldTypeGeometry
        '
        'Now, add the GeometryDef object
        Dim pGeometryDef As IGeometryDef = New GeometryDef
        Dim pGeomDefEdit As IGeometryDefEdit = pGeometryDef
        With pGeomDefEdit
            .GeometryType = geomType
            .SpatialReference = pSpatRef
        End With
        pFieldEdit.GeometryDef = pGeometryDef
        pFieldsEdit.AddField(pField)

        Exit Sub
L0:
        Call mErrorHandler.ErrHandler(Err.Number, Err.Description, "SMBasin", "AddGeometryField", Nothing)
    End Sub
    '
    Public Sub updateGeometry()
    End Sub
    Public Sub updateFeature(ByRef pTargetFL As IFeatureLayer, ByRef intBasinID As Int16, ByRef sBasinType As String)
    End Sub
    Public Sub addFieldsWOGeometry(ByRef pFieldsEdit As IFieldsEdit)

    End Sub
    Public Sub addFieldsWOGeometry2(ByRef pFC As IFeatureClass)

    End Sub

End Class
