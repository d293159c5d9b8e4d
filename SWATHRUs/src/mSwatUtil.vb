' Opens, creates, converts, copies and deletes geodata in shapefile folders, personal geodatabases
' and raster workspaces for an ArcMap extension. It also joins tables to grids, renders grids by
' value and resets progress flags for land use and soils. ws_opendataset is the common probe: it
' tries a shapefile workspace, then a personal geodatabase, then a raster workspace.
' WS_DeleteFile, WS_GetUniqueFileName and the copy and dissolve routines build on it. Most
' failures are reported in a message box or through ErrHandler, so callers often get Nothing,
' False or an unchanged value back. Several routines read or write shared state such as Counter,
' StrFileName, gx_ErrorLine, pMemRelFact, pRelClass, pDispRC, m_pApp, m_wsnOutGDB, dblAreaFactor
' and bFinishedOverlay.
#Region "Imports"
Imports System.IO

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoDatabaseUI

Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor

Imports ESRI.ArcGIS.DataManagementTools

Imports System.Type
Imports System.Math
Imports Scripting

Imports ESRI.ArcGIS.DataSourcesGDB
Imports VB = Microsoft.VisualBasic

#End Region

Module mSwatUtil


#Region "New Users"
''' <summary>
''' Chooses the workspace factory in ras_openWorkspace: a raster folder (1) or a personal
''' geodatabase (2). ws_opendataset passes the geodatabase value as its last fallback.
''' </summary>
Enum mxeRWSType
        mxeRWSTypeRaster = 1
        mxeRWSTypeAccess = 2
End Enum


''' <summary>
''' Deletes the dataset sName that ws_opendataset finds in sDir, and removes pSrcL from the focus
''' map first when it is given. If nothing opens from sDir, it searches the workspace of pSrcL for a
''' feature class of that browse name. Last, it deletes a plain file sDir\sName. The result is True
''' on every exit, so it does not tell the caller whether anything was removed.
''' </summary>
Public Function WS_DeleteFile( _
        ByVal pApp As ESRI.ArcGIS.Framework.IApplication, _
        ByVal sDir As String, _
        ByVal sName As String, _
        Optional ByVal pSrcL As ESRI.ArcGIS.Carto.ILayer = Nothing) As Boolean
    
    ' Each failing line is skipped. A failed open leaves pds as Nothing, and a failed Delete goes
    ' unreported.
    On Error Resume Next
    
    Dim pFSO As Scripting.FileSystemObject
    Dim pds As IDataset
    Dim pFC As IFeatureClass
    
    Dim pLayer As ILayer
    Dim pMap As IMap
    Dim pMxdoc As IMxDocument
    
    pMxdoc = pApp.Document
    pMap = pMxdoc.FocusMap
    
    Dim pRDS As IRasterDataset
    
     ' The type of the dataset returned here decides which branch below runs. A table from a
     ' shapefile or geodatabase matches neither of the first two branches.
     pds = ws_opendataset(sDir, sName)
    
' Feature classes and rasters are deleted through IDataset, so the dataset is removed as a whole.
' The map layer is dropped first so the map does not keep a layer whose source is gone.
If TypeOf pds Is IFeatureClass Then
    pFC = pds
    If Not pFC Is Nothing Then
        If Not pSrcL Is Nothing Then pMap.DeleteLayer(pSrcL)
        pds = pFC
        pds.Delete()
        WS_DeleteFile = True
        pds = Nothing
        
        Exit Function
    End If
    
ElseIf TypeOf pds Is IRasterDataset Then
    
    If Not pds Is Nothing Then
        If Not pSrcL Is Nothing Then pMap.DeleteLayer(pSrcL)
        pds.Delete()
        WS_DeleteFile = True
        pds = Nothing
        
        Exit Function
    End If

ElseIf pds Is Nothing Or sDir = "" Then

    ' This branch is reached only when nothing opened from sDir. pSrcL must support IDataset, and
    ' only the first stand-alone feature class whose browse name equals sName is deleted.
    If Not IsNothing(pSrcL) Then
   
        Dim pDs2 As IDataset
        Dim pFClss As IFeatureClass
        
        pDs2 = pSrcL
        
        Dim pEnumDS As IEnumDataset
        
        pEnumDS = pDs2.Workspace.Datasets(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass)
        pds = pEnumDS.Next 'IDataset
        
        Do Until pds Is Nothing
            
            If pds.BrowseName = sName Then
                pds.Delete()
                Exit Do
            End If
            
            pds = pEnumDS.Next
        Loop
        
        pDs2 = Nothing
        pEnumDS = Nothing
        pds = Nothing
        
    End If
     
End If
 
    
    ' The final step covers any other file. The exact name sDir\sName is deleted with force off
    ' (False), so a read-only file is left in place and the error is skipped.
    pFSO = New Scripting.FileSystemObject
    
    If pFSO.FileExists(sDir & "\" & sName) Then
        
        pFSO.DeleteFile(sDir & "\" & sName, False)
        WS_DeleteFile = True
        Exit Function
    End If

    pds = Nothing
    pMxdoc = Nothing
    pMap = Nothing
    pLayer = Nothing
    
    ' This is also reached when nothing matched, so a name that does not exist still gives True.
    WS_DeleteFile = True
    Exit Function
End Function


''' <summary>
''' Returns the first dataset named sName that opens at sPath, or Nothing. The shapefile factory is
''' tried first (feature class, then table). Only if that workspace does not open is the
''' personal-geodatabase factory tried (feature class, table, feature dataset). Then come a raster
''' folder and a raster in a personal geodatabase. Example: sPath is a folder that holds the grid
''' dem and sName is "dem". The shapefile factory opens the folder but finds no class or table, so
''' control falls to the raster factory, which returns the grid.
''' </summary>
Public Function ws_opendataset(ByRef sPath As String, ByRef sName As String) As ESRI.ArcGIS.Geodatabase.IDataset
    
    ' The whole fallthrough depends on this: each failed open leaves its variable as Nothing
    ' instead of raising.
    On Error Resume Next
    
    Dim pds As ESRI.ArcGIS.Geodatabase.IDataset = Nothing
    Dim pws As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
    Dim pfws As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
    Dim prws As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace
    Dim prwsex As ESRI.ArcGIS.Geodatabase.IRasterWorkspaceEx
    
    Dim pWSF1 As IWorkspaceFactory

     pWSF1 = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory

    pfws = pWSF1.OpenFromFile(sPath, 0)
    
    
    If Not pfws Is Nothing Then
        
        ' pds only tests whether the name exists. The dataset is then opened a second time for the
        ' return value.
        pds = pfws.OpenFeatureClass(sName)
        If (Not pds Is Nothing) Then
            ws_opendataset = pfws.OpenFeatureClass(sName)
            Exit Function
        End If
            
        pds = pfws.OpenTable(sName)
        If (Not pds Is Nothing) Then
            ws_opendataset = pfws.OpenTable(sName)
            Exit Function
        End If
        
    
    Else
    
        ' This runs only when sPath is not a folder the shapefile factory can open, such as a .mdb
        ' file.
        pws = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
        pfws = pws.OpenFromFile(sPath, 0)
        If Not pfws Is Nothing Then
            pds = pfws.OpenFeatureClass(sName)
            If (Not pds Is Nothing) Then
                ws_opendataset = pfws.OpenFeatureClass(sName)
                Exit Function
            End If
                
            pds = pfws.OpenTable(sName)
            If (Not pds Is Nothing) Then
                ws_opendataset = pfws.OpenTable(sName)
                Exit Function
            End If
            
            pds = pfws.OpenFeatureDataset(sName)
            If (Not pds Is Nothing) Then
                ws_opendataset = pfws.OpenFeatureDataset(sName)
                Exit Function
            End If
        End If
    
    End If
       
   
    Dim pRasterWSF As IWorkspaceFactory
    
    ' Once a raster workspace opens, the function ends here whether or not the raster exists. The
    ' geodatabase raster step below therefore runs only when sPath is not a raster folder.
    pRasterWSF = New ESRI.ArcGIS.DataSourcesRaster.RasterWorkspaceFactory
    prws = pRasterWSF.OpenFromFile(sPath, 0)
    If (Not prws Is Nothing) Then
        pds = prws.OpenRasterDataset(sName)
        If (Not pds Is Nothing) Then
            ws_opendataset = prws.OpenRasterDataset(sName)
            Exit Function
        End If
        
        Exit Function
    End If
    
    ' If the geodatabase cannot be opened, ras_openWorkspace shows a message box and returns
    ' Nothing. The next line's error is then skipped and the result stays Nothing.
    prwsex = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeAccess)
 
    pds = prwsex.OpenRasterDataset(sName)
    
    ws_opendataset = pds

End Function


''' <summary>
''' Opens sPath as a raster folder or, for the Access type, as a personal geodatabase through a
''' property set whose "database" key holds the path. bSuccess becomes True once the open call
''' returns without an error. Any other eWSType returns Nothing with bSuccess False. On an error the
''' description is shown and Nothing is returned.
''' </summary>
Public Function ras_openWorkspace( _
        ByRef sPath As String, _
        ByRef eWSType As mxeRWSType, _
        Optional ByRef bSuccess As Boolean = False) As ESRI.ArcGIS.Geodatabase.IWorkspace
        
On Error GoTo errHand
    
    
    bSuccess = False
    
    Dim pWSF As IWorkspaceFactory
    Dim prws As IRasterWorkspace
    Dim prwsex As IRasterWorkspaceEx
    Dim pPropSet As IPropertySet
    
    
    If eWSType = mxeRWSType.mxeRWSTypeRaster Then
        
        pWSF = New RasterWorkspaceFactory
        prws = pWSF.OpenFromFile(sPath, 0)
        ras_openWorkspace = prws
        
        bSuccess = True
    
    ElseIf eWSType = mxeRWSType.mxeRWSTypeAccess Then
        
        pWSF = New AccessWorkspaceFactory
        
        pPropSet = New PropertySet
        pPropSet.SetProperty("database", sPath)
        prwsex = pWSF.Open(pPropSet, 0)
        
        ras_openWorkspace = prwsex
    
        bSuccess = True
    End If
    
    pWSF = Nothing
    
    Exit Function
    
errHand:
    MsgBox(Err.Description)
    
    Exit Function
End Function


''' <summary>
''' Converts pGeoDataset into a new point, polygon or line feature class in pWS.
''' WS_GetUniqueFileName first changes sOutName to a free name, so an existing output is not
''' replaced. For any other eType, pGeoOutput stays Nothing and so does the result. Polygon output
''' is made with simplification off (False). weeding, zeroAsBackground and minDangle apply only to
''' the line case.
''' </summary>
Public Function conv_RasterToFeature( _
        ByVal pApp As ESRI.ArcGIS.Framework.IApplication, _
        ByVal pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset, _
        ByVal pWS As ESRI.ArcGIS.Geodatabase.IWorkspace, _
        ByVal sOutName As String, _
        ByVal eType As LULSvariables.mshDATACONVERT, _
        Optional ByVal weeding As Boolean = False, _
        Optional ByVal zeroAsBackground As Boolean = False, _
        Optional ByVal minDangle As Object = 0 _
        ) As IGeoDataset
        
    Dim pGeoOutput As IGeoDataset
    Dim pConvertOp As IConversionOp
    
    pConvertOp = New RasterConversionOp
    sOutName = WS_GetUniqueFileName(pWS.PathName, sOutName)
  
  If eType = mshDATACONVERT.eRASTER_TO_POINT_mshDATACONVERT Then
        pGeoOutput = pConvertOp.RasterDataToPointFeatureData(pGeoDataset, pWS, sOutName)
    ElseIf eType = mshDATACONVERT.eRASTER_TO_POLY_mshDATACONVERT Then
        pGeoOutput = pConvertOp.RasterDataToPolygonFeatureData(pGeoDataset, pWS, sOutName, False)
    ElseIf eType = mshDATACONVERT.eRASTER_TO_LINE_mshDATACONVERT Then
        pGeoOutput = pConvertOp.RasterDataToLineFeatureData(pGeoDataset, pWS, sOutName, zeroAsBackground, weeding, minDangle)
    End If
    
    pConvertOp = Nothing

 conv_RasterToFeature = pGeoOutput
 
End Function


''' <summary>
''' Wraps pFC in a new feature layer that is not added to any map. Layer-only calls, such as
''' selecting features, can then be used on a bare feature class.
''' </summary>
Public Function conv_FeatureClassToFeatureLayer(ByVal pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As ESRI.ArcGIS.Carto.IFeatureLayer

   Dim pfl As IFeatureLayer
   
    pfl = New FeatureLayer
    pfl.FeatureClass = pFC

    conv_FeatureClassToFeatureLayer = pfl
    
    pfl = Nothing
End Function


''' <summary>
''' Appends 1, 2, 3 … to sName until ws_opendataset finds no dataset of that name. Example: with
''' "basin" and "basin1" present, the result is "basin2". Only datasets that ws_opendataset can open
''' count as taken; other files of that name do not.
''' </summary>
Public Function WS_GetUniqueFileName(ByVal sDir As String, ByVal sName As String, Optional ByVal sExtention As String = "") As String
    
    On Error GoTo ErrHandler
    
    '   Purpose: Gets a filename in the workspace that doesn't exist
    '   Input: sDir = Directory to add file to
    '   sName = Name to check for existence
    '   Output: New "made unique" name
    
    Dim i As Integer
    Dim pds As ESRI.ArcGIS.Geodatabase.IDataset
    Dim sTemp As String
    
    sTemp = sName
    i = 0
    
    Do
        ' gx_ErrorLine records the step reached, so ErrHandler can report it if an error jumps out
        ' of the loop.
        gx_ErrorLine = "1"
        pds = ws_opendataset(sDir, sTemp)
        If pds Is Nothing Then
            Exit Do
        End If
        i = i + 1
        ' Trim(i) turns the counter into text without the leading space that Str would add.
        sTemp = sName + Trim(i)
    Loop Until pds Is Nothing
    
    WS_GetUniqueFileName = sTemp
    pds = Nothing
    
    Exit Function
    
ErrHandler:
    ErrHandler(Err.Number, Err.Description, "mUtil", "WS_GetUniqueFileName", gx_ErrorLine)
End Function


''' <summary>
''' Adds the field to pFeatureCls only when no field of that name exists. An existing field is kept
''' as it is, even if its type or length differ. A failed schema change is shown in a message box
''' and is not raised to the caller.
''' </summary>
Public Sub Table_AddField( _
        ByVal pFeatureCls As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
        ByVal sFieldName As String, _
        ByVal isN As Boolean, _
        ByVal FieldType As ESRI.ArcGIS.Geodatabase.esriFieldType, _
        ByVal FieldLength As Integer)


On Error GoTo errHand
    Dim pField As IField
    Dim pFieldEdit As IFieldEdit
    pFieldEdit = New Field
    
    ' set properties for the Field Object
    With pFieldEdit
        .Name = sFieldName
        .IsNullable = isN
        .Type = FieldType
        .Length = FieldLength
    End With
    
    pField = pFieldEdit
    
    Dim iFieldIndex As Integer
    
    iFieldIndex = pFeatureCls.Fields.FindField(sFieldName)
    If iFieldIndex = -1 Then
        pFeatureCls.AddField(pField)
    End If
    
    Exit Sub
    
errHand:
    MsgBox("hmUtil.AddField: " & Err.Description)
End Sub


''' <summary>
''' Runs the BasicGeoprocessor dissolve on the layer's table by sFieldName into a feature class at
''' sOutPath. Only the selected features are used when bUseSelected is True. With bNewName the
''' output gets a free name; otherwise any dataset of that name is deleted first through
''' WS_DeleteFile. ProIDType picks the workspace factory ProgID; for any other value none is set.
''' After a message, the result is Nothing when validation or the dissolve fails.
''' </summary>
Public Function Dissolve( _
        ByVal pApp As ESRI.ArcGIS.Framework.IApplication, _
        ByVal pInputFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
        ByVal bUseSelected As Boolean, _
        ByVal sFieldName As String, _
        ByVal sOutPath As String, _
        ByVal sOutName As String, _
        ByVal ProIDType As LULSvariables.mshWS_PROGIDTYPE, _
        Optional ByVal bNewName As Boolean = True) As ESRI.ArcGIS.Geodatabase.ITable
        
    'This function will dissolve the selected ( or whole layer ) + a spatial join with the "field"
    'input field layer must have a field called "sFieldName"
    
    On Error GoTo ErrHandler
    
    '// Check the Function Argument : the Layer must have a field called : sFieldName
    Dim pITable As ITable
    ' A feature layer can be queried for ITable. A Nothing here means the layer offers no table,
    ' and the function stops before any output is touched.
    pITable = pInputFL
    If pITable Is Nothing Then
        MsgBox("Table QI failed")
        Return Nothing
    End If
    
    Dim idx As Integer
    idx = pITable.FindField(sFieldName)
    If idx = -1 Then
        MsgBox("There must be a field named " + sFieldName)
        Return Nothing
    End If
    
    '// there is no need to copy the feature layer and save it
    
    '// Temporarily store the input feature class
    Dim pInPutFeatCls As IFeatureClass
    pInPutFeatCls = pInputFL.FeatureClass
    
    '// Create the Feature Name Class in which the output of geoprocessing will be stored
    Dim pFeatureName As IFeatureClassName
    ' The output name takes the input's shape type, so the dissolve writes the same kind of
    ' geometry it reads.
    pFeatureName = New FeatureClassName
    With pFeatureName
        .FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
        .ShapeFieldName = "Shape"
        .ShapeType = pInPutFeatCls.ShapeType
    End With
    
    '// Make sure that the inputFL is "workspacewise" part of the same workspace as the output
    Dim pWsN As IWorkspaceName
    pWsN = New WorkspaceName
    
    If ProIDType = mshWS_PROGIDTYPE.eAccessworkspacefactory Then
        pWsN.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
    ElseIf ProIDType = mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory Then
        pWsN.WorkspaceFactoryProgID = "esriDataSourcesFile.shapefileWorkspaceFactory"
    End If
    
    pWsN.PathName = sOutPath
    
    Dim pDsN As IDatasetName
    pDsN = pFeatureName
    
    Dim sFinalOutputName As String
    
    ' With bNewName True the name becomes something like sOutName1. With False, the old output is
    ' deleted and its name is reused.
    If bNewName = True Then
        sFinalOutputName = WS_GetUniqueFileName(sOutPath, sOutName, "")
    Else
        sFinalOutputName = sOutName
        Call WS_DeleteFile(pApp, sOutPath, sOutName)
    End If
    
    pDsN.Name = sFinalOutputName
    pDsN.WorkspaceName = pWsN
    
    '// Create a new instance of geoprocessor
    Dim pGP As IBasicGeoprocessor
    pGP = New BasicGeoprocessor
    
    '// Create a valid expression based on input field name
    Dim sExpression_sec As String
    sExpression_sec = "Minimum." & sFieldName
    
    Dim sExpression_thd As String
    sExpression_thd = "Count." & sFieldName
    
    '// Start the geoprocessing
    Dim pITable_gp As ITable
    Dim pInputFL_gp As IFeatureLayer
    Dim sExpression As String
    
    sExpression = "Dissolve.Shape," & sExpression_sec & "," & sExpression_thd & ",Average.Area"
    
    ' The summary string keeps the dissolved shape and Minimum.<field>. The output has one feature
    ' per distinct value of sFieldName, and that feature carries the value.
    pITable_gp = pGP.Dissolve(pITable, bUseSelected, sFieldName, "dissolve.shape, Minimum." & sFieldName, pDsN)
    
    ' Assigning to dissolve sets this function's return value, because VB names are not
    ' case-sensitive.
    dissolve = pITable_gp
    
    '// Check the validity of the output
    Dim pITable_dis As ITable
    pITable_dis = dissolve
    If pITable_dis Is Nothing Then
        MsgBox("FeatureClass QI Failed")
        Return Nothing
    End If
    
    Exit Function '// For Safety
    
ErrHandler:
    ErrHandler(Err.Number, Err.Description, "mAnalysis", "dissolve", gx_ErrorLine)
    Return Nothing

End Function


''' <summary>
''' Makes the same checks as Dissolve, then runs the Dissolve_management tool on sOutPath\sOutName
''' by sFieldName through a geoprocessor created from its ProgID. When bUseSelected is True the
''' layer is passed, so the tool sees the layer's selection. Otherwise the feature class is passed
''' and all of its features are dissolved. Errors go to ErrHandler under the name dissolve.
''' </summary>
Public Sub DissolveGP( _
        ByVal pApp As ESRI.ArcGIS.Framework.IApplication, _
        ByVal pWs As ESRI.ArcGIS.Geodatabase.IWorkspace, _
        ByVal pInputFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
        ByVal bUseSelected As Boolean, _
        ByVal sFieldName As String, _
        ByVal sOutPath As String, _
        ByVal sOutName As String, _
        ByVal ProIDType As LULSvariables.mshWS_PROGIDTYPE, _
        Optional ByVal bNewName As Boolean = True)

    'This function will dissolve the selected ( or whole layer ) + a spatial join with the "field"
    'input field layer must have a field called "sFieldName"

    On Error GoTo ErrHandler

    '// Check the Function Argument : the Layer must have a field called : sFieldName
    Dim pITable As ITable
    pITable = pInputFL
    If pITable Is Nothing Then
        MsgBox("Table QI failed")
        Return
    End If

    Dim idx As Integer
    idx = pITable.FindField(sFieldName)
    If idx = -1 Then
        MsgBox("There must be a field named " + sFieldName)
        Return
    End If

    '// there is no need to copy the feature layer and save it

    '// Temporarily store the input feature class
    Dim pInPutFeatCls As IFeatureClass
    pInPutFeatCls = pInputFL.FeatureClass

    '// Used for Overlap batch processing
    Dim vVariant As Object
    ' vVariant is typed Object, so the calls in the With block are bound at run time. A wrong tool
    ' name or wrong arguments fail only when the line runs.
    vVariant = CreateObject("esriGeoprocessing.GPDispatch.1")

    With vVariant
        ' IIf evaluates both branches before choosing. That is harmless here because both are
        ' plain object references.
        .Dissolve_management(IIf(bUseSelected, pInputFL, pInPutFeatCls), sOutPath & "\" & sOutName, sFieldName)
    End With

    Exit Sub '// For Safety

ErrHandler:
    ErrHandler(Err.Number, Err.Description, "mAnalysis", "dissolve", gx_ErrorLine)
End Sub


''' <summary>
''' Creates className in the workspace with two fields only: OID and a Shape field of geomType
''' without Z or M. The spatial index has a single grid. AvgNumPoints is a size hint of 1 for
''' points, 2 for lines and 4 for polygons (1 for other types). No feature dataset is passed, so the
''' class is created at workspace level.
''' </summary>
Public Function feat_CreateFeatureClass( _
        ByRef pFeatureWorkspace As IFeatureWorkspace, _
        ByRef className As String, _
        ByRef geomType As esriGeometryType) As IFeatureClass

    Dim avgNumPoints As Integer
    Select Case geomType
        Case esriGeometryType.esriGeometryPoint
            avgNumPoints = 1
        Case esriGeometryType.esriGeometryPolyline
            avgNumPoints = 2
        Case esriGeometryType.esriGeometryPolygon
            avgNumPoints = 4
        Case Else
            avgNumPoints = 1
    End Select

    '//Create required fields for the feature class.
    '//At a minimum, a feature class must have an OID field
    '//and a geometry (SHAPE) field
    Dim fieldsEdit As IFieldsEdit
    fieldsEdit = New Fields
    ' FieldCount must be set before Field(0) and Field(1) can be filled by index.
    fieldsEdit.FieldCount = 2

    '//Create an OID field
    Dim pField As IField
    Dim fieldEdit As IFieldEdit
    pField = New Field
    fieldEdit = pField
    fieldEdit.Name = "OID"
    fieldEdit.Type = esriFieldType.esriFieldTypeOID
    fieldEdit.AliasName = "Object ID"
    fieldEdit.IsNullable = False
    fieldsEdit.Field(0) = pField

    '//Create a geometry field. Note that the object creating the feature
    '//class must add the SHAPE_AREA and SHAPE_LENGTH fields after the
    '//feature class is created. These fields are "engine maintained."
    'http://forums.esri.com/Thread.asp?threadID=19406&forumID=18&messageID=152741&summary=true

    Dim geomDef As IGeometryDefEdit
    geomDef = New GeometryDef
    With geomDef
        .AvgNumPoints = avgNumPoints
        .GeometryType = geomType
        .GridCount = 1
        .GridSize(0) = 100
        .HasM = False
        .HasZ = False
    End With

    pField = New Field
    fieldEdit = pField
    fieldEdit.Name = "Shape"
    fieldEdit.Type = esriFieldType.esriFieldTypeGeometry
    fieldEdit.IsNullable = True
    fieldEdit.Editable = True
    fieldEdit.AliasName = "Shape"
    fieldEdit.GeometryDef = geomDef
    fieldsEdit.Field(1) = pField

    '//create the feature class
    Dim featureClassUID As UID
    featureClassUID = New UID
    ' This class ID gives plain simple features. The empty last argument leaves the configuration
    ' keyword at its default.
    featureClassUID.Value = "esriGeoDatabase.Feature"
    feat_CreateFeatureClass = pFeatureWorkspace.CreateFeatureClass(className, _
                                fieldsEdit, featureClassUID, _
                                Nothing, esriFeatureType.esriFTSimple, _
                                "Shape", "")

End Function


''' <summary>
''' Creates the shapefile strName in strFolder. It has a polygon shape field named strShapeFieldName
''' in pSpatRef and a 30-character text field BasinName, and the shapefile format adds its own FID.
''' On an error ErrHandler is called and the function returns Nothing.
''' </summary>
Public Function feat_CreateShapefile( _
        ByRef strFolder As String, _
        ByRef strName As String, _
        ByRef strShapeFieldName As String, _
        ByRef pSpatRef As ISpatialReference) As IFeatureClass

    On Error GoTo errHand


    '//open a shapefile workspace to create the feature
    '//class in the proper format.
    Dim featureWorkspace As IFeatureWorkspace
    Dim workspaceFactory As IWorkspaceFactory
    workspaceFactory = New ShapefileWorkspaceFactory
    featureWorkspace = workspaceFactory.OpenFromFile(strFolder, 0)

    Dim pFields As IFields
    pFields = New Fields
    Dim fieldsEdit As IFieldsEdit
    fieldsEdit = pFields

    Dim feld As IField
    feld = New Field
    Dim feldEdit As IFieldEdit
    feldEdit = feld
    feldEdit.Name = strShapeFieldName 'Add shape field to features
    feldEdit.Type = esriFieldType.esriFieldTypeGeometry

    'NOTE: Setting a esriFieldTypeGeometry's IFieldEdit
    ': GeometryDef is mandatory.
    'http://forums.esri.com/Thread.asp?threadID=43358&forumID=92&messageID=237947Get
    Dim geomDef As IGeometryDef
    geomDef = New GeometryDef
    Dim geomDefEdit As IGeometryDefEdit
    geomDefEdit = geomDef
    With geomDefEdit
        .GeometryType = esriGeometryType.esriGeometryPolygon
        .SpatialReference = pSpatRef
    End With
    feldEdit.GeometryDef = geomDef

    fieldsEdit.AddField(feld)


    'Now add a normal text field
    Dim fldName As IField
    fldName = New Field
    feldEdit = fldName
    With feldEdit
        .Length = 30
        .Name = "BasinName"
        .Type = esriFieldType.esriFieldTypeString
    End With

    fieldsEdit.AddField(fldName)

    feat_CreateShapefile = featureWorkspace.CreateFeatureClass(strName, pFields, Nothing, _
                                     Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, _
                                     strShapeFieldName, "")

    Exit Function
    
errHand:
    ErrHandler(Err.Number, Err.Description, "mAGUtil", "feat_CreateShapefile", "")
End Function


''' <summary>
''' pSrceDS may be a feature layer or a feature class; a feature class is wrapped in a new layer so
''' it can be selected. Features matching pQFlt are copied by
''' Feature_CreateFeatureClassFromSelectedFeature into pSrceFDS or, when that is Nothing, into the
''' source's own dataset or workspace. When dblValueAdded is given, each copied feature gets HydroID
''' = dblValueAdded plus its field 0. Example: dblValueAdded 1000 and field 0 value 7 give HydroID
''' 1007.
''' </summary>
Public Function ExportToArcHydroFeatureDataset(ByVal pSrceDS As ESRI.ArcGIS.Geodatabase.IDataset, ByVal pQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter, _
                                        ByVal pSrceFDS As ESRI.ArcGIS.Geodatabase.IFeatureDataset, _
                                        ByVal strSrcePath As String, ByVal strSrceFileName As String, _
                                        Optional ByVal dblValueAdded As Double = -1) As ESRI.ArcGIS.Geodatabase.IFeatureClass

    'This function exports the subset of features from a source  to a target feature dataset

    Dim pSrceFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Dim pSrceFS As ESRI.ArcGIS.Carto.IFeatureSelection
    Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
    Dim pTDSdest As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pFCurs As ESRI.ArcGIS.Geodatabase.IFeatureCursor
    Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
    Dim iFldIndx As Integer
    
    If TypeOf pSrceDS Is ESRI.ArcGIS.Carto.IFeatureLayer Then
        pSrceFL = pSrceDS

    ElseIf TypeOf pSrceDS Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
        pSrceFL = conv_FeatureClassToFeatureLayer(pSrceDS)
    End If
    
    pSrceFS = pSrceFL
    ' The new selection replaces any selection on the layer, and it is cleared again before
    ' returning.
    pSrceFS.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
    pSelSet = pSrceFS.SelectionSet
    ' With bNewOutName False, an existing class of the same name is deleted rather than renamed.
    pTDSdest = Feature_CreateFeatureClassFromSelectedFeature(pSrceFL, _
                                                pSrceFDS, _
                                                strSrcePath, _
                                                strSrceFileName, _
                                                pSelSet, False)
                               
    ' -1 is the default and means no HydroID field is added or written.
    If dblValueAdded <> -1 Then
        ' Table_AddField leaves an existing HydroID field in place, so a second run only rewrites
        ' the values.
        Table_AddField(pTDSdest, "HydroID", True, esriFieldType.esriFieldTypeInteger, 10)
        ' A non-recycling cursor (False) gives each feature its own object, so each can be changed
        ' and stored on its own.
        pFCurs = pTDSdest.Search(Nothing, False)
        pFeat = pFCurs.NextFeature
        iFldIndx = pTDSdest.FindField("HydroID")
        Do Until pFeat Is Nothing
            pFeat.Value(iFldIndx) = dblValueAdded + pFeat.Value(0)
            pFeat.Store()
            pFeat = pFCurs.NextFeature
        Loop
        
    End If

    ExportToArcHydroFeatureDataset = pTDSdest
    pSrceFS.Clear()
    pSrceFS = Nothing
    pFeat = Nothing
    pSelSet = Nothing
    pFCurs = Nothing
    pTDSdest = Nothing
    
    ' The references were just set to Nothing. Forcing a collection lets the runtime release the
    ' cursor and other COM objects sooner.
    GC.Collect()
End Function


''' <summary>
''' Creates sOutName with the source's fields and shape field name, then copies every feature of
''' pSelset into it. The target is pTargetFDS when given; otherwise the source's feature dataset;
''' otherwise the source's workspace. In the workspace and pTargetFDS cases, bNewOutName False
''' deletes an existing class of that name. bNewOutName True appends 0, 1, 2 … until the name is
''' free: with "lu" and "lu0" present, the result is "lu1". In the source-feature-dataset case,
''' WS_GetUniqueFileName on strPathName always supplies the name. An empty sOutName returns Nothing
''' before anything is created.
''' </summary>
Public Function Feature_CreateFeatureClassFromSelectedFeature(ByVal pSrceFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
    ByVal pTargetFDS As ESRI.ArcGIS.Geodatabase.IFeatureDataset, ByVal strPathName As String, _
    ByVal sOutName As String, ByVal pSelset As ESRI.ArcGIS.Geodatabase.ISelectionSet, _
    Optional bNewOutName As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass

    'Note if pTargetFDS is nothing then create feature class in workspace of source feature class

    Dim pSrceFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pTargetFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pGeom As ESRI.ArcGIS.Geometry.IGeometry
    Dim pSrceFields As ESRI.ArcGIS.Geodatabase.IFields
    Dim pFWkS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
    Dim pWkS As ESRI.ArcGIS.Geodatabase.IWorkspace
    Dim pWkSName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
    Dim pDS As ESRI.ArcGIS.Geodatabase.IDataset
    Dim pDS2 As ESRI.ArcGIS.Geodatabase.IDataset
    Dim pPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet
    Dim pUID As ESRI.ArcGIS.esriSystem.IUID
    Dim pFCurs As ESRI.ArcGIS.Geodatabase.IFeatureCursor
    Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
    Dim pEnumDS As ESRI.ArcGIS.Geodatabase.IEnumDataset
    Dim i As Integer
    Dim sBaseName As String

    pSrceFC = pSrceFL.FeatureClass
    pDS = pSrceFL
    pFWkS = pDS.Workspace

    If sOutName = "" Then
        Exit Function
    End If

    pSrceFields = pSrceFL.FeatureClass.Fields

    If pTargetFDS Is Nothing Then
        If pSrceFC.FeatureDataset Is Nothing Then
            If Not bNewOutName Then
                pEnumDS = pDS.Workspace.Datasets(esriDatasetType.esriDTFeatureClass)
                pDS2 = pEnumDS.Next
                Do Until pDS2 Is Nothing
                    If pDS2.BrowseName = sOutName Then
                        pDS2.Delete()
                        Exit Do
                    End If
                    pDS2 = pEnumDS.Next
                Loop
            Else
                sBaseName = sOutName
                ' After each rename, the GoTo to Label1 starts the scan again with a new
                ' enumerator, so the new name is checked against every class. Exit Do runs only
                ' after a full scan finds no match.
                Do
                    pEnumDS = pDS.Workspace.Datasets(esriDatasetType.esriDTFeatureClass)
                    pDS2 = pEnumDS.Next
                    Do Until pDS2 Is Nothing
                        If pDS2.BrowseName = sOutName Then
                            sOutName = sBaseName & CStr(i)
                            i = i + 1
                            GoTo Label1
                        End If
                        pDS2 = pEnumDS.Next
                    Loop
                    Exit Do
Label1:
                Loop
            End If
            pTargetFC = pFWkS.CreateFeatureClass(sOutName, pSrceFields, Nothing, _
                                             Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, _
                                             pSrceFC.ShapeFieldName, "")

        Else
            pDS = pSrceFC
            ' This only warns; the feature class is still created.
            If pDS.Workspace.PathName = "" Then
                MsgBox(" Cannot find path")
            End If
            sOutName = WS_GetUniqueFileName(strPathName, sOutName)
            pTargetFC = pSrceFC.FeatureDataset.CreateFeatureClass(sOutName, pSrceFields, Nothing, _
                                             Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, _
                                             pSrceFC.ShapeFieldName, "")
        End If

    ElseIf Not pTargetFDS Is Nothing Then
        If Not bNewOutName Then
            pEnumDS = pTargetFDS.Subsets
            pDS2 = pEnumDS.Next
            Do Until pDS2 Is Nothing
                If pDS2.BrowseName = sOutName Then
                    pDS2.Delete()
                    Exit Do
                End If
                pDS2 = pEnumDS.Next
            Loop
        Else
            sBaseName = sOutName
            ' Same rename loop as above, but it scans the classes of pTargetFDS instead of the
            ' workspace.
            Do
                pEnumDS = pTargetFDS.Subsets
                pDS2 = pEnumDS.Next
                Do Until pDS2 Is Nothing
                    If pDS2.BrowseName = sOutName Then
                        sOutName = sBaseName & CStr(i)
                        i = i + 1
                        GoTo Label
                    End If
                    pDS2 = pEnumDS.Next
                Loop
                Exit Do
Label:
            Loop
        End If


        pWkS = pTargetFDS.Workspace
        pDS = pTargetFDS.Workspace
        pWkSName = pDS.FullName
        pPropertySet = New PropertySet
        pPropertySet.SetProperty("DATABASE", strPathName)
        pWkSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
        pUID = New ESRI.ArcGIS.esriSystem.UID
        pUID.Value = "esriGeoDatabase.Feature"
        ' The class is created directly in pTargetFDS, so it lives in that dataset's workspace
        ' with the source's fields.
        pTargetFC = pTargetFDS.CreateFeatureClass(sOutName, pSrceFields, pUID, Nothing, _
                  ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, _
                  pSrceFC.ShapeFieldName, "")
    End If

    ' The cursor comes back through the third, ByRef argument. Recycling is off, so each feature
    ' stays valid while it is inserted.
    pSelset.Search(Nothing, False, pFCurs)
    pFeat = pFCurs.NextFeature

    Do Until pFeat Is Nothing
        pGeom = pFeat.ShapeCopy
        ' With bCopyContent True the source feature itself is inserted, so its attribute values go
        ' into the target, whose fields were copied from the source. pGeom is not used in that
        ' case.
        Call Feature_InsertFeature(pFeat, pTargetFC, pGeom, True)
        pFeat = pFCurs.NextFeature
    Loop
    Feature_CreateFeatureClassFromSelectedFeature = pTargetFC

End Function


''' <summary>
''' Inserts one feature into pTargetFC through a new insert cursor on each call. With bCopyContent
''' True, pSrcFBuf itself is inserted with its shape and values. With False, an empty buffer of the
''' target holds only pTargetGeom, and the other fields keep their defaults. Insert(False) turns
''' buffering off, so InsertFeature writes the row without a Flush.
''' </summary>
Public Sub Feature_InsertFeature(ByVal pSrcFBuf As ESRI.ArcGIS.Geodatabase.IFeatureBuffer, ByVal pTargetFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
    ByVal pTargetGeom As ESRI.ArcGIS.Geometry.IGeometry, ByVal bCopyContent As Boolean)

    Dim pTargetFBuf As ESRI.ArcGIS.Geodatabase.IFeatureBuffer

    Dim pFCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
    pFCur = pTargetFC.Insert(False)

    If bCopyContent Then
        pTargetFBuf = pSrcFBuf
        pTargetFBuf.Shape = pSrcFBuf.Shape
    Else
        pTargetFBuf = pTargetFC.CreateFeatureBuffer
        pTargetFBuf.Shape = pTargetGeom
    End If

    pFCur.InsertFeature(pTargetFBuf)
    pFCur = Nothing
    pTargetFBuf = Nothing
    GC.Collect()
End Sub


''' <summary>
''' Opens the personal geodatabase file connString. On an error it shows the description and returns
''' Nothing, so callers must test the result before they use it.
''' </summary>
Public Function openAccessWorkspace(ByVal connString As String) As IWorkspace
    On Error GoTo errorHandler
    
    Dim pWorkspaceFactory As IWorkspaceFactory = New AccessWorkspaceFactoryClass
    openAccessWorkspace = pWorkspaceFactory.OpenFromFile(connString, 0)
    Exit Function

errorHandler:
    MsgBox(Err.Description, MsgBoxStyle.Information, "openAccessWorkspace")
    openAccessWorkspace = Nothing
End Function


''' <summary>
''' A missing table only leaves pDS as Nothing, because the open runs under Resume Next. Errors
''' after that show the description, and the function returns Nothing. The object class ID makes a
''' plain table from pFlds.
''' </summary>
Public Function CreatePGDBTable(ByVal pFWS As IFeatureWorkspace, _
    ByVal strOutTable As String, ByVal pFlds As IFields) As ITable
'Purpose:  delete the strOutTable if it exist and recreate it
On Error Resume Next 'check if it exist

    Dim pDS As IDataset
    pDS = pFWS.OpenTable(strOutTable)
    On Error GoTo errHand
    
    If Not pDS Is Nothing Then
        pDS.Delete()
        pDS = Nothing
    End If

    Dim pUID As UID
    pUID = New UID
    pUID.Value = "esriGeoDatabase.object" 'any table or featureclass
    CreatePGDBTable = pFWS.CreateTable(strOutTable, pFlds, pUID, Nothing, "")
    Exit Function
errHand:
    MsgBox(Err.Description)
End Function
''' <summary>
''' Scans sPath from the end for the last backslash and returns the text before it:
''' "C:\data\dem.tif" gives "C:\data". With no backslash, or one only at the first character, the
''' function ends without setting a result, so it returns Nothing.
''' </summary>
Public Function FileDir(ByRef sPath As String) As String
    
    On Error GoTo ErrHand
    
    Dim i As Short
    Dim fDir As String
    Dim sTempStr As String
    
    For i = Len(sPath) To 1 Step -1
        sTempStr = Mid(sPath, i, 1)
            If sTempStr = "\" Then
                Exit For
            End If
    Next i
    
    If i > 1 Then
        FileDir = Mid(sPath, 1, i - 1)
        Exit Function
    End If
    
    Exit Function


ErrHand:

End Function
''' <summary>
''' Returns the part of sFilePath after the last backslash, after RemoveQuotes. "C:\data\soil.shp"
''' gives "soil.shp", or "soil" with bNoExtension. Only an extension of exactly three characters
''' after a dot is dropped: "a.tif" gives "a", ".shp" gives an empty name, and "map.jpeg" stays
''' whole. A path ending in a backslash gives an empty name. On an error the partial name, or else
''' the input, is returned.
''' </summary>
Public Function FileName(ByVal sFilePath As String, Optional ByRef bNoExtension As Boolean = False) As String
    
    Dim i As Short
    Dim sOut As String
    Dim sTemp As String
    
    On Error GoTo ErrHand
    
    sFilePath = RemoveQuotes(sFilePath)
    
    For i = Len(sFilePath) To 1 Step -1
        sTemp = Mid(sFilePath, i, 1)
        If sTemp = "\" Then
            Exit For
        End If
    Next i
    
    
    Dim j As Short
    
    ' With no backslash the loop leaves i at 0, so j is 1 and the whole string is taken.
    j = i + 1
    
    If j - 1 = Len(sFilePath) Then
        sOut = ""
    Else
        sOut = Mid(sFilePath, j)
    End If
    
    If bNoExtension Then
        If Len(sOut) > 3 Then
            If Mid(sOut, Len(sOut) - 3, 1) = "." Then
                If Len(sOut) > 4 Then
                    FileName = Mid(sOut, 1, Len(sOut) - 4)
                Else
                    FileName = ""
                End If
            Else
                FileName = sOut
            End If
        Else
            FileName = sOut
        End If
    Else
        FileName = sOut
    End If

    Exit Function
ErrHand:
    If Len(sOut) > 0 Then
        FileName = sOut
        Exit Function
    Else
        FileName = sFilePath
        Exit Function
    End If

End Function


''' <summary>
''' Trims the value and removes one leading and one trailing quote, single or double, each checked
''' on its own. 'dem' gives dem, and mismatched quotes such as 'abc" are also removed. A value that
''' is only one quote character gives an empty result. On an error the function ends quietly with
''' whatever value it has already set.
''' </summary>
Public Function RemoveQuotes(ByVal sTempExp As Object) As String

    On Error GoTo RemoveQuotes_Error
    sTempExp = Trim(sTempExp)
    RemoveQuotes = sTempExp
    
    If sTempExp <> Chr(34) And sTempExp <> "'" Then
        If Left(Trim(sTempExp), 1) = Chr(34) Or Left(Trim(sTempExp), 1) = "'" Or Right(Trim(sTempExp), 1) = Chr(34) Or Right(Trim(sTempExp), 1) = "'" Then
            If Left(Trim(sTempExp), 1) = Chr(34) Or Left(Trim(sTempExp), 1) = "'" Then
                sTempExp = Mid(sTempExp, 2)
            End If
            
            If Right(Trim(sTempExp), 1) = Chr(34) Or Right(Trim(sTempExp), 1) = "'" Then
                sTempExp = Mid(sTempExp, 1, Len(sTempExp) - 1)
            End If
            
            RemoveQuotes = sTempExp
        Else
            RemoveQuotes = sTempExp
        End If
        
    Else
        RemoveQuotes = ""
    End If
    Exit Function
    
RemoveQuotes_Error:
End Function
''' <summary>
''' Copies the features of the layer's display feature class, which includes any join on the layer,
''' to the shapefile strOutName in strOutPath with IExportOperation, then returns a new layer on the
''' copy. An existing shapefile of that name is deleted first. If it cannot be deleted, a message is
''' shown and Nothing is returned. Nothing for both the filter and the selection set exports every
''' feature, and the export's dialogs use pApp's window as parent.
''' </summary>
Public Function ExportShapefile(ByVal pExpflayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByVal strOutPath As String, _
                           ByVal strOutName As String, ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As ESRI.ArcGIS.Carto.IFeatureLayer

    Dim i As Integer
    Dim pExpWksF As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
    Dim pExpFWks As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
    Dim pOutWks As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
    Dim pExpWorkspaceName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
    Dim pexpGFL As ESRI.ArcGIS.Carto.IGeoFeatureLayer
    Dim pExpDs As ESRI.ArcGIS.Geodatabase.IDataset
    Dim pExpFL As ESRI.ArcGIS.Carto.IFeatureLayer
    Dim pExportFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
    Dim pFLScr As ESRI.ArcGIS.Carto.IFeatureLayerDefinition
    Dim pExpDatasetName As ESRI.ArcGIS.Geodatabase.IDatasetName
    Dim pExpOp As ESRI.ArcGIS.GeoDatabaseUI.IExportOperation
    Dim pinD As ESRI.ArcGIS.Geodatabase.IDataset
    Dim sFieldName As String
    Dim pTTable As ESRI.ArcGIS.Geodatabase.ITable
    Dim pWSF As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory

    pWSF = New ShapefileWorkspaceFactory
    pOutWks = pWSF.OpenFromFile(strOutPath, 0) 'Open shapefile

    ' Resume Next covers only this open, so a missing shapefile leaves pExpDs as Nothing. After
    ' GoTo 0, errors are raised to the caller.
    On Error Resume Next
    pExpDs = pOutWks.OpenFeatureClass(strOutName) 'Check to see if the theme already exists - If it does, ask to delete, then delete the shapefile
    On Error GoTo 0
    
    If Not pExpDs Is Nothing Then
        If pExpDs.CanDelete Then
            pExpDs.Delete()
        Else
            MsgBox("Shapefile : " & strOutPath & "\" & strOutName & " aleady exists. Delete and try again.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Function
        End If
    End If

    pTTable = pExpflayer 'Extract feature name from layer
    For i = 0 To pTTable.Fields.FieldCount - 1
        sFieldName = pTTable.Fields.Field(i).Name
    Next i
    
    pExpWorkspaceName = New WorkspaceName
    With pExpWorkspaceName
        .PathName = strOutPath
        .WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"
    End With
    
    'Create the output feature class
    pexpGFL = pExpflayer
    pFLScr = pexpGFL
    pExportFC = pexpGFL.DisplayFeatureClass

    pExpDatasetName = New FeatureClassName
    pExpDatasetName.WorkspaceName = pExpWorkspaceName
    pExpDatasetName.Name = strOutName

    pinD = pExportFC
    
    pExpOp = New ExportOperation
    ' The output geometry definition comes from the source's shape field, so the shapefile keeps
    ' the same geometry type and spatial reference.
    pExpOp.ExportFeatureClass(pinD.FullName, Nothing, Nothing, pExportFC.Fields.Field(pExportFC.Fields.FindField(pExportFC.ShapeFieldName)).GeometryDef, pExpDatasetName, pApp.hWnd)

    ' The new shapefile is reopened by name from the output folder. The returned layer therefore
    ' points at the exported data, not at the source.
    pExpWksF = New ShapefileWorkspaceFactory
    pExpFWks = pExpWksF.OpenFromFile(pExpWorkspaceName.PathName, 0)
    pExpFL = New FeatureLayer
    pExpFL.FeatureClass = pExpFWks.OpenFeatureClass(pExpDatasetName.Name)

    ExportShapefile = pExpFL

    pExpFL = Nothing
    pexpGFL = Nothing
    pExpWorkspaceName = Nothing
    pExpDatasetName = Nothing
    pExportFC = Nothing
    pExpDs = Nothing
    pFLScr = Nothing
    pexpGFL = Nothing
    pExpWksF = Nothing
    pExpFWks = Nothing
    pOutWks = Nothing
    
End Function
#End Region

#Region "Land use and soils"

''' <summary>
''' The fields that every table of pArray holds (by name), taken from the first table, without
''' its object ID and shape fields. Counter is set to the number of tables looked at.
''' </summary>
Public Function CheckAndAddFieldsToArray(ByVal pArray As IArray) As IArray
    On Error GoTo ErrHandler

    Dim pFieldsArray As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
    Dim pTable As ITable
    Dim pFields As IFields
    Dim pField As IField
    Dim i As Integer
    Dim j As Integer

    ' Counter is shared state and holds the table count for callers, even when the array is empty.
    Counter = pArray.Count
    If Counter = 0 Then
        CheckAndAddFieldsToArray = pFieldsArray
        Exit Function
    End If

    pTable = pArray.Element(0)
    pFields = pTable.Fields
    For i = 0 To pFields.FieldCount - 1
        pField = pFields.Field(i)
        If pField.Type <> esriFieldType.esriFieldTypeOID And pField.Type <> esriFieldType.esriFieldTypeGeometry Then
            ' For each candidate field, the inner loop stops at the first table that lacks the
            ' name. j reaches Counter only when every other table has it. Example: with three
            ' tables and a field missing from the third, the loop stops at j = 2 and the field is
            ' left out. With a single table the loop does not run, j is 1 and every field is kept.
            ' Fields match by name only; their types are not compared.
            For j = 1 To Counter - 1
                pTable = pArray.Element(j)
                If pTable.FindField(pField.Name) < 0 Then Exit For
            Next
            If j = Counter Then pFieldsArray.Add(pField)
        End If
    Next

    CheckAndAddFieldsToArray = pFieldsArray
    Exit Function

ErrHandler:
    MsgBox(Err.Description, MsgBoxStyle.Information, "CheckAndAddFieldsToArray")
    ' On an error an empty array is returned, not the partial list.
    CheckAndAddFieldsToArray = New ESRI.ArcGIS.esriSystem.ArrayClass
End Function

''' <summary>
''' Deletes the grid ("IRasterDataset") or shapefile ("IFeatureLayer") sName in the folder
''' sLocation when it is there; sMessage tells what the file is for when it cannot be deleted.
''' </summary>
Public Sub DeleteExistentFile(ByVal sLocation As String, ByVal sName As String, ByVal sType As String, ByVal sMessage As String)
    On Error GoTo ErrHandler

    Dim pWSF As IWorkspaceFactory
    Dim pDataset As IDataset = Nothing

    ' Any other sType leaves pDataset as Nothing, so nothing is deleted.
    Select Case sType
        Case "IRasterDataset"
            pWSF = New RasterWorkspaceFactory
            Dim pRasterWS As IRasterWorkspace
            pRasterWS = pWSF.OpenFromFile(sLocation, 0)
            ' Resume Next covers only the open. A missing dataset is therefore not an error, while
            ' a failed Delete still reaches the message.
            On Error Resume Next
            pDataset = pRasterWS.OpenRasterDataset(sName)
            On Error GoTo ErrHandler
        Case "IFeatureLayer"
            pWSF = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            Dim pFeatWS As IFeatureWorkspace
            pFeatWS = pWSF.OpenFromFile(sLocation, 0)
            On Error Resume Next
            pDataset = pFeatWS.OpenFeatureClass(sName)
            On Error GoTo ErrHandler
    End Select

    If Not pDataset Is Nothing Then pDataset.Delete()
    Exit Sub

ErrHandler:
    ' sLocation is joined straight to sName, so the message reads correctly only when sLocation
    ' ends with a separator.
    MsgBox("The file " & sLocation & sName & " could not be deleted. " & sMessage, MsgBoxStyle.Information, "ArcSWAT")
End Sub

''' <summary>
''' Builds the value attribute table of the grid at strRasterPath.
''' </summary>
Public Function BuildRasterTable(ByVal strRasterPath As String) As Boolean
    Dim pGP As ESRI.ArcGIS.Geoprocessor.Geoprocessor = New ESRI.ArcGIS.Geoprocessor.Geoprocessor
    Dim pBRT As ESRI.ArcGIS.DataManagementTools.BuildRasterAttributeTable = New ESRI.ArcGIS.DataManagementTools.BuildRasterAttributeTable
    ' Execute reports failure as a .NET exception, which is caught here and turned into False
    ' after a message.
    Try
        pBRT.in_raster = strRasterPath
        pGP.OverwriteOutput = True
        pGP.Execute(pBRT, Nothing)
        pGP = Nothing
    Catch ex As Exception
        MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        Return False
    End Try
    Return True
End Function

''' <summary>
''' Joins pTable to the attribute table of the raster layer, sKey to sKey, through the shared
''' pMemRelFact, pRelClass and pDispRC (cleared again when a new grid is opened).
''' </summary>
Public Sub JoinTables(ByVal pRasLayer As IRasterLayer, ByVal pTable As ITable, ByVal sKey As String)
    On Error GoTo ErrHandler

    Dim pDisplayTable As IDisplayTable

    pDisplayTable = pRasLayer
    pMemRelFact = New MemoryRelationshipClassFactory
    ' The relationship matches sKey in pTable with sKey in the raster's table, one to one.
    pRelClass = pMemRelFact.Open("LayertoLay", pTable, sKey, pDisplayTable.DisplayTable, sKey, "forward", "backward", esriRelCardinality.esriRelCardinalityOneToOne)
    pDispRC = pRasLayer
    ' A left outer join keeps every raster value row. Rows with no match in pTable get nulls in
    ' the joined columns.
    pDispRC.DisplayRelationshipClass(pRelClass, esriJoinType.esriLeftOuterJoin)
    Exit Sub

ErrHandler:
    MsgBox(Err.Description, MsgBoxStyle.Information, "JoinTables")
End Sub

''' <summary>
''' The folder of a dataset path (without the last separator); StrFileName gets the dataset name.
''' </summary>
Public Function strWorkspacePath(ByVal sPath As String) As String
    Dim i As Integer
    ' InStrRev gives the position of the last backslash: "C:\gis\landuse" gives "C:\gis", and
    ' StrFileName gets "landuse". With no backslash i is 0, so StrFileName takes the whole path
    ' and the folder is empty.
    i = InStrRev(sPath, "\")
    StrFileName = Mid(sPath, i + 1)
    If i > 0 Then
        strWorkspacePath = Left(sPath, i - 1)
    Else
        strWorkspacePath = ""
    End If
End Function

''' <summary>
''' False, with a message, when the extents of the grid and the watershed do not meet.
''' </summary>
Public Function bCheckOverlap(ByVal pRasterGeoDS As IGeoDataset, ByVal pWshdGeoDS As IGeoDataset) As Boolean
    Dim pEnv1 As IEnvelope
    Dim pEnv2 As IEnvelope

    pEnv1 = pRasterGeoDS.Extent
    pEnv2 = pWshdGeoDS.Extent
    ' The extents are compared as rectangles with strict tests, so edges that only touch still
    ' count as overlap.
    If pEnv1.XMin > pEnv2.XMax Or pEnv1.XMax < pEnv2.XMin Or pEnv1.YMin > pEnv2.YMax Or pEnv1.YMax < pEnv2.YMin Then
        MsgBox("There is no overlap with the watershed grid", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ArcSWAT")
        bCheckOverlap = False
    Else
        bCheckOverlap = True
    End If
End Function

''' <summary>
''' sName, or sName with a number after it, so that no file or folder of that name is in sFolder
''' (which ends with a separator).
''' </summary>
Public Function sGetUniqueName(ByVal sName As String, ByVal sFolder As String) As String
    Dim i As Integer
    Dim sTemp As String

    sTemp = sName
    i = 0
    ' A name counts as taken when any file sTemp.* exists, or any file or folder named sTemp. With
    ' dem.tif present, "dem" gives "dem1". If sFolder does not exist, the loop never runs and
    ' sName is returned unchanged.
    Do While Directory.Exists(sFolder) And (Directory.GetFiles(sFolder, sTemp & ".*").Length > 0 Or System.IO.File.Exists(sFolder & sTemp) Or Directory.Exists(sFolder & sTemp))
        i = i + 1
        sTemp = sName & i
    Loop
    sGetUniqueName = sTemp
End Function

''' <summary>
''' The raster dataset sName of the personal geodatabase sMdb.
''' </summary>
Public Function OpenGDBRasterDataset(ByVal sMdb As String, ByVal sName As String) As IRasterDataset
    On Error GoTo ErrHandler

    Dim pRasterWS As IRasterWorkspaceEx
    ' The IWorkspace from openAccessWorkspace is cast to IRasterWorkspaceEx. If the open failed,
    ' the next call errors, and a second message is shown before Nothing is returned.
    pRasterWS = openAccessWorkspace(sMdb)
    OpenGDBRasterDataset = pRasterWS.OpenRasterDataset(sName)
    Exit Function

ErrHandler:
    MsgBox(Err.Description, MsgBoxStyle.Information, "OpenGDBRasterDataset")
    OpenGDBRasterDataset = Nothing
End Function

''' <summary>
''' Gives the database of the connection cn a table sDestTable with the rows of the table
''' sSourceTable of the database sSourceMdb (an existing one is replaced).
''' </summary>
Public Sub CreateLinkedAccessTable(ByVal cn As OleDb.OleDbConnection, ByVal sSourceMdb As String, ByVal sSourceTable As String, ByVal sDestTable As String)
    Dim cmd As OleDb.OleDbCommand
    Try
        ' A closed connection is opened here and left open for the caller.
        If cn.State <> ConnectionState.Open Then cn.Open()
        ' The DROP has its own Try, so a missing destination table is ignored. SELECT INTO with an
        ' IN clause then copies the rows and columns from the other database file.
        Try
            cmd = New OleDb.OleDbCommand("DROP TABLE " & sDestTable & ";", cn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        cmd = New OleDb.OleDbCommand("SELECT * INTO " & sDestTable & " FROM " & sSourceTable & " IN '" & sSourceMdb & "';", cn)
        cmd.ExecuteNonQuery()
    Catch ex As Exception
        MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
    End Try
End Sub

''' <summary>
''' Deletes the table sTable of the database sMdb when it is there.
''' </summary>
Public Sub DeleteAccessTable(ByVal sTable As String, ByVal sMdb As String)
    Dim pFWS As IFeatureWorkspace
    Dim pDataset As IDataset = Nothing

    pFWS = openAccessWorkspace(sMdb)
    ' Resume Next covers the open and the delete. A missing table, a failed delete or a database
    ' that did not open (pFWS Nothing) all pass without a message.
    On Error Resume Next
    pDataset = pFWS.OpenTable(sTable)
    If Not pDataset Is Nothing Then pDataset.Delete()
End Sub

''' <summary>
''' Draws the raster layer by unique value of its cells.
''' </summary>
Public Sub ChangeToUVRenderer(ByVal pRasLayer As IRasterLayer)
    On Error GoTo ErrHandler

    Dim pUVRenderer As IRasterUniqueValueRenderer
    Dim pRasterRenderer As IRasterRenderer

    pUVRenderer = New RasterUniqueValueRenderer
    pRasterRenderer = pUVRenderer
    pRasterRenderer.Raster = pRasLayer.Raster
    ' Update makes the renderer read the raster and build its default classes before it is given
    ' to the layer.
    pRasterRenderer.Update()
    pRasLayer.Renderer = pRasterRenderer
    Exit Sub

ErrHandler:
    MsgBox(Err.Description, MsgBoxStyle.Information, "ChangeToUVRenderer")
End Sub

''' <summary>
''' Draws the map's raster layer sLayerName by the values of the field sField of its (joined)
''' table: one class per value under the heading sHeading. With no layer of that name yet, the layer of
''' the grid sRasterName takes the name sLayerName.
''' </summary>
Public Sub ChangeRenderToUVRenderer(ByVal sRasterName As String, ByVal sField As String, ByVal sHeading As String, ByVal sLayerName As String)
    On Error GoTo ErrHandler

    Dim pMxDoc As IMxDocument
    Dim pRasLayer As IRasterLayer = Nothing
    Dim pUVRenderer As IRasterUniqueValueRenderer
    Dim pRasterRenderer As IRasterRenderer
    Dim pTable As ITable
    Dim pCursor As ICursor
    Dim pRow As IRow
    Dim iField As Integer
    Dim sValue As String
    Dim lstValues As New List(Of String)
    Dim i As Integer

    pMxDoc = m_pApp.Document
    ' When several raster layers share the name, the last one in the map's layer order is used.
    For i = 0 To pMxDoc.FocusMap.LayerCount - 1
        If pMxDoc.FocusMap.Layer(i).Name = sLayerName And TypeOf pMxDoc.FocusMap.Layer(i) Is IRasterLayer Then
            pRasLayer = pMxDoc.FocusMap.Layer(i)
        End If
    Next
    'the grid's own layer (named sRasterName) is given the name sLayerName
    If pRasLayer Is Nothing Then
        ' After the rename, later calls find this layer by sLayerName in the first loop.
        For i = 0 To pMxDoc.FocusMap.LayerCount - 1
            If pMxDoc.FocusMap.Layer(i).Name = sRasterName And TypeOf pMxDoc.FocusMap.Layer(i) Is IRasterLayer Then
                pRasLayer = pMxDoc.FocusMap.Layer(i)
                pRasLayer.Name = sLayerName
            End If
        Next
    End If
    If pRasLayer Is Nothing Then
        MsgBox("No layer " & sLayerName & " for " & sRasterName, MsgBoxStyle.Information, "ArcSWAT")
        Exit Sub
    End If

    ' The display table includes joined fields, so sField can come from a table joined by
    ' JoinTables.
    pTable = CType(pRasLayer, IDisplayTable).DisplayTable
    iField = pTable.FindField(sField)
    pUVRenderer = New RasterUniqueValueRenderer
    pUVRenderer.Field = sField
    pUVRenderer.HeadingCount = 1
    pUVRenderer.Heading(0) = sHeading
    ' A missing field leaves lstValues empty, so the renderer gets zero classes.
    If iField >= 0 Then
        pCursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow
        Do While Not pRow Is Nothing
            ' Values are compared as text, so each distinct value appears once, in the order it is
            ' first seen. Rows 3, 5, 3 give the classes "3" and "5".
            sValue = CStr(pRow.Value(iField))
            If Not lstValues.Contains(sValue) Then lstValues.Add(sValue)
            pRow = pCursor.NextRow
        Loop
    End If
    pUVRenderer.ClassCount(0) = lstValues.Count
    For i = 0 To lstValues.Count - 1
        pUVRenderer.AddValue(0, i, lstValues(i))
        pUVRenderer.Label(0, i) = lstValues(i)
    Next
    pRasterRenderer = pUVRenderer
    pRasterRenderer.Raster = pRasLayer.Raster
    pRasterRenderer.Update()
    pRasLayer.Renderer = pRasterRenderer
    ' UpdateContents refreshes the table of contents so it shows the new legend.
    pMxDoc.UpdateContents()
    Exit Sub

ErrHandler:
    MsgBox(Err.Description, MsgBoxStyle.Information, "ChangeRenderToUVRenderer")
End Sub

''' <summary>
''' The two-digit state code of the abbreviation sAbbrev ("AL" gives "01"); with sAbbrev empty,
''' the abbreviation of the code sCode ("01" gives "AL"). "" when neither is known.
''' </summary>
Public Function StateDictionary(ByVal sAbbrev As String, ByVal sCode As String) As String
    Dim sStates() As String = {"AL01", "AK02", "AZ04", "AR05", "CA06", "CO08", "CT09", "DE10", "DC11", "FL12", "GA13", "HI15", _
        "ID16", "IL17", "IN18", "IA19", "KS20", "KY21", "LA22", "ME23", "MD24", "MA25", "MI26", "MN27", "MS28", "MO29", _
        "MT30", "NE31", "NV32", "NH33", "NJ34", "NM35", "NY36", "NC37", "ND38", "OH39", "OK40", "OR41", "PA42", "RI44", _
        "SC45", "SD46", "TN47", "TX48", "UT49", "VT50", "VA51", "WA53", "WV54", "WI55", "WY56", "PR72"}
    Dim i As Integer

    StateDictionary = ""
    ' Every entry is checked, with no early exit. Each entry is two letters followed by two
    ' digits, split with Left and Mid. The abbreviation is uppercased before matching, but sCode
    ' must match the two digits exactly, so "1" does not find "01".
    For i = 0 To UBound(sStates)
        If sAbbrev <> "" Then
            If UCase(sAbbrev) = Left(sStates(i), 2) Then StateDictionary = Mid(sStates(i), 3, 2)
        Else
            If sCode = Mid(sStates(i), 3, 2) Then StateDictionary = Left(sStates(i), 2)
        End If
    Next
End Function

''' <summary>
''' The feature class sFeatureClass (e.g. "polygon") of the coverage sCoverage in the folder
''' strWorkspace.
''' </summary>
Public Function OpenCoverage(ByVal strWorkspace As String, ByVal sCoverage As String, ByVal sFeatureClass As String) As IFeatureClass
    On Error GoTo ErrHandler

    Dim pWSF As IWorkspaceFactory
    Dim pFeatWS As IFeatureWorkspace

    pWSF = New ESRI.ArcGIS.DataSourcesFile.ArcInfoWorkspaceFactory
    pFeatWS = pWSF.OpenFromFile(strWorkspace, 0)
    ' An ArcInfo workspace names a coverage's feature class as coverage:class, for example
    ' soils:polygon.
    OpenCoverage = pFeatWS.OpenFeatureClass(sCoverage & ":" & sFeatureClass)
    Exit Function

ErrHandler:
    MsgBox(Err.Description, MsgBoxStyle.Information, "OpenCoverage")
    OpenCoverage = Nothing
End Function

''' <summary>
''' The area of all polygons of pFeatureClass in hectares (map units times dblAreaFactor).
''' </summary>
Public Function dFeatureClassArea(ByVal pFeatureClass As IFeatureClass) As Double
    Dim pCursor As IFeatureCursor
    Dim pFeature As IFeature
    Dim pArea As IArea
    Dim dSum As Double

    dSum = 0
    pCursor = pFeatureClass.Search(Nothing, False)
    pFeature = pCursor.NextFeature
    Do While Not pFeature Is Nothing
        ' The cast to IArea works only for shapes that have an area. There is no handler, so a
        ' point or line raises an error to the caller.
        pArea = pFeature.Shape
        dSum = dSum + pArea.Area
        pFeature = pCursor.NextFeature
    Loop
    ' dblAreaFactor converts the summed map units to square meters, and dividing by 10000 gives
    ' hectares. Example: a total of 50000 with a factor of 1 gives 5.
    dFeatureClassArea = dSum * dblAreaFactor / 10000
End Function

''' <summary>
''' Meters per unit of a projected reference, radians per unit of a geographic one, 0 otherwise.
''' </summary>
Public Function unit_XYFactor(ByVal pGDS As IGeoDataset) As Double
    Dim pSR As ISpatialReference
    Dim pPCS As IProjectedCoordinateSystem
    Dim pGCS As IGeographicCoordinateSystem
    Dim dbFactor As Double

    pSR = pGDS.SpatialReference
    If TypeOf pSR Is IProjectedCoordinateSystem Then
        pPCS = pSR
        ' ConversionFactor is the size of the unit in meters for a projected system, for example
        ' 0.3048 for international feet. For a geographic system it is in radians.
        dbFactor = pPCS.CoordinateUnit.ConversionFactor
    ElseIf TypeOf pSR Is IGeographicCoordinateSystem Then
        pGCS = pSR
        dbFactor = pGCS.CoordinateUnit.ConversionFactor
    Else
        ' An unknown or missing spatial reference gives 0, so a caller that divides by the result
        ' must check it first.
        dbFactor = 0
    End If
    unit_XYFactor = dbFactor
End Function

''' <summary>
''' pTable sorted on sFieldName (only the rows of pQueryFilter when one is given).
''' </summary>
Public Function pSortedTable(ByVal pTable As ITable, ByVal sFieldName As String, ByVal bAscending As Boolean, ByVal bCaseSensitive As Boolean, Optional ByVal pQueryFilter As IQueryFilter = Nothing) As ITableSort
    On Error GoTo ErrHandler

    Dim pTableSort As ITableSort

    pTableSort = New TableSortClass
    With pTableSort
        .Fields = sFieldName
        .Ascending(sFieldName) = bAscending
        .CaseSensitive(sFieldName) = bCaseSensitive
        If Not pQueryFilter Is Nothing Then .QueryFilter = pQueryFilter
        .Table = pTable
    End With
    ' Passing Nothing runs the sort without a progress tracker. The sorted order is then read from
    ' the returned ITableSort, for example through Rows or IDByIndex. On an error a message is
    ' shown and Nothing is returned.
    pTableSort.Sort(Nothing)
    pSortedTable = pTableSort
    Exit Function

ErrHandler:
    MsgBox(Err.Description)
End Function

''' <summary>
''' A new reclassification undoes the overlay and what follows it: MasterProgress NumLuClasses,
''' DoneSoilLand, DoneWeather and DoneModelSetup go back to 0.
''' </summary>
Public Sub ResetMasterProgress_NewReclass()
    Dim pFWS As IFeatureWorkspace
    Dim pTable As ITable
    Dim pCursor As ICursor
    Dim pRow As IRow

    ' There is no handler here. If the database or the MasterProgress table does not open, the
    ' next call raises an error to the caller.
    pFWS = openAccessWorkspace(m_wsnOutGDB)
    pTable = pFWS.OpenTable("MasterProgress")
    pCursor = pTable.Search(Nothing, False)
    ' Only the first row is changed, so MasterProgress is expected to hold a single row.
    pRow = pCursor.NextRow
    pRow.Value(pTable.FindField("NumLuClasses")) = 0
    pRow.Value(pTable.FindField("DoneSoilLand")) = 0
    pRow.Value(pTable.FindField("DoneWeather")) = 0
    pRow.Value(pTable.FindField("DoneModelSetup")) = 0
    pRow.Store()
    ' The in-memory flag is cleared together with the stored progress values, so both say the
    ' overlay is not done.
    bFinishedOverlay = False
    pCursor = Nothing
    pRow = Nothing
    pTable = Nothing
    pFWS = Nothing
End Sub

#End Region

End Module
