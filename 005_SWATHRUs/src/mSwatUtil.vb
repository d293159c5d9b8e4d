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
Enum mxeRWSType
        mxeRWSTypeRaster = 1
        mxeRWSTypeAccess = 2
End Enum


''' <summary>
''' Removes a dataset by trying three routes in turn: an ArcObjects dataset delete, a search of the
''' source layer's workspace, then a plain file delete of sDir\sName. On Error Resume Next means a
''' failing step is skipped rather than raised. The result is True whenever the end is reached, so
''' True does not prove that anything was deleted.
''' </summary>
Public Function WS_DeleteFile( _
        ByVal pApp As ESRI.ArcGIS.Framework.IApplication, _
        ByVal sDir As String, _
        ByVal sName As String, _
        Optional ByVal pSrcL As ESRI.ArcGIS.Carto.ILayer = Nothing) As Boolean
    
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
    
     pds = ws_opendataset(sDir, sName)
    
If TypeOf pds Is IFeatureClass Then
    pFC = pds
    If Not pFC Is Nothing Then
        ' The layer is taken out of the focus map before its dataset is deleted, so the map never
        ' keeps a layer whose data is gone.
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

    ' Used when the name could not be opened from sDir. Feature classes in the source layer's own
    ' workspace are matched by BrowseName, and only the first match is deleted.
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
 
    
    ' Runs only if no ArcObjects delete exited above, so it also catches files that no workspace
    ' factory recognised.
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
    
    WS_DeleteFile = True
    Exit Function
End Function


''' <summary>
''' Probes in a fixed order and returns the first hit. The shapefile workspace is tried for a
''' feature class, then a table. Only if that factory gives no workspace is the Access geodatabase
''' tried, for a feature class, table, then feature dataset. Next comes a raster folder, and last an
''' Access raster workspace. Errors are suppressed, so a miss returns Nothing.
''' </summary>
Public Function ws_opendataset(ByRef sPath As String, ByRef sName As String) As ESRI.ArcGIS.Geodatabase.IDataset
    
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
    
    pRasterWSF = New ESRI.ArcGIS.DataSourcesRaster.RasterWorkspaceFactory
    prws = pRasterWSF.OpenFromFile(sPath, 0)
    If (Not prws Is Nothing) Then
        pds = prws.OpenRasterDataset(sName)
        If (Not pds Is Nothing) Then
            ws_opendataset = prws.OpenRasterDataset(sName)
            Exit Function
        End If
        
        ' Once a raster workspace opens for sPath, a missing raster returns Nothing here without
        ' trying the Access raster route below.
        Exit Function
    End If
    
    ' The IWorkspace result is cast to IRasterWorkspaceEx, so this route only finds rasters stored
    ' inside the geodatabase.
    prwsex = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeAccess)
 
    pds = prwsex.OpenRasterDataset(sName)
    
    ws_opendataset = pds

End Function


''' <summary>
''' bSuccess is True only for the two known workspace types. Any other value, or any error, leaves
''' it False and returns Nothing; an error also shows its text in a message box.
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
        ' The Access factory is opened through a property set whose "database" entry is the
        ' geodatabase path, not through OpenFromFile.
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
''' Converts a raster to point, polygon or line features in pWS. An eType outside the three handled
''' values returns Nothing.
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
    ' The name is made unique first, so the conversion never collides with an existing dataset in
    ' the output workspace.
    sOutName = WS_GetUniqueFileName(pWS.PathName, sOutName)
  
  If eType = mshDATACONVERT.eRASTER_TO_POINT_mshDATACONVERT Then
        pGeoOutput = pConvertOp.RasterDataToPointFeatureData(pGeoDataset, pWS, sOutName)
    ElseIf eType = mshDATACONVERT.eRASTER_TO_POLY_mshDATACONVERT Then
        ' The polygon conversion always passes False for weeding, so the weeding argument affects
        ' only line output.
        pGeoOutput = pConvertOp.RasterDataToPolygonFeatureData(pGeoDataset, pWS, sOutName, False)
    ElseIf eType = mshDATACONVERT.eRASTER_TO_LINE_mshDATACONVERT Then
        ' zeroAsBackground, weeding and minDangle are passed only for line output.
        pGeoOutput = pConvertOp.RasterDataToLineFeatureData(pGeoDataset, pWS, sOutName, zeroAsBackground, weeding, minDangle)
    End If
    
    pConvertOp = Nothing

 conv_RasterToFeature = pGeoOutput
 
End Function


''' <summary>
''' The new layer is not added to any map; the caller decides where it goes.
''' </summary>
Public Function conv_FeatureClassToFeatureLayer(ByVal pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As ESRI.ArcGIS.Carto.IFeatureLayer

   Dim pfl As IFeatureLayer
   
    pfl = New FeatureLayer
    pfl.FeatureClass = pFC

    conv_FeatureClassToFeatureLayer = pfl
    
    pfl = Nothing
End Function


''' <summary>
''' Appends an increasing number until no dataset of that name opens. Example: with "basin" and
''' "basin1" present, the result is "basin2". Trim(i) turns the counter into text without the
''' leading space that Str would add.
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
        ' Records the current step for the error handler's report.
        gx_ErrorLine = "1"
        pds = ws_opendataset(sDir, sTemp)
        If pds Is Nothing Then
            Exit Do
        End If
        i = i + 1
        sTemp = sName + Trim(i)
    Loop Until pds Is Nothing
    
    WS_GetUniqueFileName = sTemp
    pds = Nothing
    
    Exit Function
    
ErrHandler:
    ErrHandler(Err.Number, Err.Description, "mUtil", "WS_GetUniqueFileName", gx_ErrorLine)
End Function


''' <summary>
''' The field is added only when no field of that name exists. An existing field is kept even if its
''' type or length differ. Errors are shown in a message box, not raised.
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
''' Dissolves the layer (or only its selection when bUseSelected is True) on sFieldName into a new
''' dataset at sOutPath. The output keeps the dissolved shape and the minimum of the field. Returns
''' Nothing on any failure.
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
    ' The layer is cast to ITable so that the field check and the geoprocessor can both use it.
    pITable = pInputFL
    If pITable Is Nothing Then
        MsgBox("Table QI failed")
        Return Nothing
    End If
    
    Dim idx As Integer
    idx = pITable.FindField(sFieldName)
    If idx = -1 Then
        MsgBox("There must be a field named + sFieldName")
        Return Nothing
    End If
    
    '// there is no need to copy the feature layer and save it
    
    '// Temporarily store the input feature class
    Dim pInPutFeatCls As IFeatureClass
    pInPutFeatCls = pInputFL.FeatureClass
    
    '// Create the Feature Name Class in which the output of geoprocessing will be stored
    Dim pFeatureName As IFeatureClassName
    pFeatureName = New FeatureClassName
    With pFeatureName
        .FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
        .ShapeFieldName = "Shape"
        .ShapeType = pInPutFeatCls.ShapeType
    End With
    
    '// Make sure that the inputFL is "workspacewise" part of the same workspace as the output
    Dim pWsN As IWorkspaceName
    pWsN = New WorkspaceName
    
    ' Selects the output workspace type; any other ProIDType leaves the factory ProgID unset.
    If ProIDType = mshWS_PROGIDTYPE.eAccessworkspacefactory Then
        pWsN.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
    ElseIf ProIDType = mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory Then
        pWsN.WorkspaceFactoryProgID = "esriDataSourcesFile.shapefileWorkspaceFactory"
    End If
    
    pWsN.PathName = sOutPath
    
    Dim pDsN As IDatasetName
    pDsN = pFeatureName
    
    Dim sFinalOutputName As String
    
    ' With bNewName True, existing output is kept and a numbered name is used. With False, any
    ' dataset already named sOutName is deleted first.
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
    
    pITable_gp = pGP.Dissolve(pITable, bUseSelected, sFieldName, "dissolve.shape, Minimum." & sFieldName, pDsN)
    
    ' VB names are case-insensitive, so this sets the function's own result.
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
''' Same dissolve as above, run through the late-bound geoprocessor. The output path is
''' sOutPath\sOutName, and any existing output is not renamed here.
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
        MsgBox("There must be a field named + sFieldName")
        Return
    End If

    '// there is no need to copy the feature layer and save it

    '// Temporarily store the input feature class
    Dim pInPutFeatCls As IFeatureClass
    pInPutFeatCls = pInputFL.FeatureClass

    '// Used for Overlap batch processing
    Dim vVariant As Object
    ' CreateObject binds by ProgID at run time, so the call below is not checked at compile time.
    vVariant = CreateObject("esriGeoprocessing.GPDispatch.1")

    With vVariant
        .Dissolve_management(pInPutFeatCls, sOutPath & "\" & sOutName, sFieldName)
    End With

    Exit Sub '// For Safety

ErrHandler:
    ErrHandler(Err.Number, Err.Description, "mAnalysis", "dissolve", gx_ErrorLine)
End Sub


''' <summary>
''' Creates a simple feature class holding only an OID field and a Shape field of the given geometry
''' type, with no Z or M values.
''' </summary>
Public Function feat_CreateFeatureClass( _
        ByRef pFeatureWorkspace As IFeatureWorkspace, _
        ByRef className As String, _
        ByRef geomType As esriGeometryType) As IFeatureClass

    Dim avgNumPoints As Integer
    ' AvgNumPoints is a sizing hint per geometry: 1 for a point, 2 for a polyline, 4 for a
    ' polygon, and 1 for anything else.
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
    ' The count must equal the two fields set at index 0 and 1 below.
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
    fieldsEdit.Field(0) = CType(pField, IField)

    '//Create a geometry field. Note that the object creating the feature
    '//class must add the SHAPE_AREA and SHAPE_LENGTH fields after the
    '//feature class is created. These fields are "engine maintained."
    'http://forums.esri.com/Thread.asp?threadID=19406&forumID=18&messageID=152741&summary=true

    Dim geomDef As IGeometryDefEdit
    geomDef = New GeometryDef
    With geomDef
        .AvgNumPoints = avgNumPoints
        .GeometryType = geomType
        ' The spatial index uses a single grid level of size 100 in the data's coordinate units.
        .GridCount = 1
        .GridSize(0) = 100
        .HasM = False
        .HasZ = False
    End With

    pField = New Field
    fieldEdit = pField
    ' This name must match the shape field name passed to CreateFeatureClass below.
    fieldEdit.Name = "Shape"
    fieldEdit.Type = esriFieldType.esriFieldTypeGeometry
    fieldEdit.IsNullable = True
    fieldEdit.Editable = True
    fieldEdit.AliasName = "Shape"
    fieldEdit.GeometryDef = geomDef
    fieldsEdit.Field(1) = CType(pField, IField)

    '//create the feature class
    Dim featureClassUID As UID
    featureClassUID = New UID
    featureClassUID.Value = "esriGeoDatabase.Feature"
    feat_CreateFeatureClass = pFeatureWorkspace.CreateFeatureClass(className, _
                                fieldsEdit, featureClassUID, _
                                Nothing, esriFeatureType.esriFTSimple, _
                                "Shape", "")

End Function


''' <summary>
''' Always creates a polygon shapefile with a 30-character BasinName text field, whatever geometry
''' the caller plans to store. Errors go to ErrHandler, and the result is then Nothing.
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
    ' The same strShapeFieldName is passed to CreateFeatureClass; the two must agree.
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
        ' The name stays within the 10-character limit that dBASE places on field names.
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
''' Copies the features of pSrceDS that match pQFlt into a new feature class. When dblValueAdded is
''' not the -1 sentinel, each copy gets a HydroID equal to dblValueAdded plus its first field's
''' value (index 0). Example: dblValueAdded 1000 and a value of 5 give HydroID 1005.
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
    ' This replaces the layer's selection, and the selection is cleared at the end, so the
    ' caller's earlier selection on that layer is not kept.
    pSrceFS.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
    pSelSet = pSrceFS.SelectionSet
    pTDSdest = Feature_CreateFeatureClassFromSelectedFeature(pSrceFL, _
                                                pSrceFDS, _
                                                strSrcePath, _
                                                strSrceFileName, _
                                                pSelSet, False)
                               
    If dblValueAdded <> -1 Then
        ' HydroID is an integer field, so each sum must fit in a 32-bit integer.
        Table_AddField(pTDSdest, "HydroID", True, esriFieldType.esriFieldTypeInteger, 10)
        pFCurs = pTDSdest.Search(Nothing, False)
        pFeat = pFCurs.NextFeature
        iFldIndx = pFeat.Fields.FindField("HydroID")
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
    
    GC.Collect()
End Function


''' <summary>
''' Creates a feature class with the source layer's fields and copies the selected features into it.
''' An empty sOutName returns Nothing before anything is created.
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
    Dim i As Object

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
                Do
                    pEnumDS = pTargetFDS.Subsets
                    pDS2 = pEnumDS.Next
                    Do Until pDS2 Is Nothing
                        If pDS2.BrowseName = sOutName Then
                            sOutName = sOutName & Str(i)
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
            ' The source sits in a feature dataset, so the copy goes into that same dataset under
            ' a name made unique in strPathName.
            pDS = pSrceFC
            If pDS.Workspace.PathName = "" Then
                MsgBox(" Cannot find path")
            End If
            sOutName = WS_GetUniqueFileName(strPathName, sOutName)
            pTargetFC = pSrceFC.FeatureDataset.CreateFeatureClass(sOutName, pSrceFields, Nothing, _
                                             Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, _
                                             pSrceFC.ShapeFieldName, "")
        End If

    ElseIf Not pTargetFDS Is Nothing Then
        ' With bNewOutName False, a subset of the target dataset with the same name is deleted.
        ' With True, the name gets a number appended and the subsets are scanned again until no
        ' match remains.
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
            Do
                pEnumDS = pTargetFDS.Subsets
                pDS2 = pEnumDS.Next
                Do Until pDS2 Is Nothing
                    If pDS2.BrowseName = sOutName Then
                        sOutName = sOutName & Str(i)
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
        pTargetFC = pTargetFDS.CreateFeatureClass(sOutName, pSrceFields, pUID, Nothing, _
                  ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, _
                  pSrceFC.ShapeFieldName, "")
    End If

    ' Recycling is False, so each feature from the cursor is a separate object that stays valid
    ' after the next fetch.
    pSelset.Search(Nothing, False, pFCurs)
    pFeat = pFCurs.NextFeature

    Do Until pFeat Is Nothing
        pGeom = pFeat.ShapeCopy
        ' The target was built from the source's own field set, so a source feature can be passed
        ' directly as the insert buffer.
        Call Feature_InsertFeature(pFeat, pTargetFC, pGeom, True)
        pFeat = pFCurs.NextFeature
    Loop
    Feature_CreateFeatureClassFromSelectedFeature = pTargetFC

End Function


''' <summary>
''' Inserts one feature into pTargetFC. With bCopyContent True the source feature itself is the
''' buffer, so its attributes and shape are written. With False, a fresh buffer gets only
''' pTargetGeom, and the other fields take their defaults.
''' </summary>
Public Sub Feature_InsertFeature(ByVal pSrcFBuf As ESRI.ArcGIS.Geodatabase.IFeatureBuffer, ByVal pTargetFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
    ByVal pTargetGeom As ESRI.ArcGIS.Geometry.IGeometry, ByVal bCopyContent As Boolean)

    Dim pTargetFBuf As ESRI.ArcGIS.Geodatabase.IFeatureBuffer

    Dim pFCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
    ' Buffering is off, so the row is written by InsertFeature without a Flush; each call opens
    ' its own cursor.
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
''' connString is the geodatabase file path. On error a message box is shown and Nothing is
''' returned.
''' </summary>
Public Function openAccessWorkspace(ByVal connString As String) As IWorkspace
    On Error GoTo errorHandler
    
    Dim pWorkspace As IWorkspace = Nothing
    Dim pWorkspaceFactory As IWorkspaceFactory = New AccessWorkspaceFactoryClass
    pWorkspace = pWorkspaceFactory.OpenFromFile(connString, 0)
    
    openAccessWorkspace = pWorkspace
    Exit Function

errorHandler:
    MsgBox(Err.Description, MsgBoxStyle.Information, "openAccessWorkspace")
    openAccessWorkspace = Nothing
End Function


''' <summary>
''' Any existing table named strOutTable is deleted with its rows before the new one is created. On
''' failure the message is shown and Nothing is returned.
''' </summary>
Public Function CreatePGDBTable(ByVal pFWS As IFeatureWorkspace, _
    ByVal strOutTable As String, ByVal pFlds As IFields) As ITable
'Purpose:  delete the strOutTable if it exist and recreate it
On Error Resume Next 'check if it exist

    ' Resume Next covers only this lookup, so a missing table just leaves pDS as Nothing.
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
''' Returns the text before the last backslash. Example: "C:\data\dem.tif" gives "C:\data". When no
''' backslash is found, or the only one is the first character, no value is assigned and the result
''' is Nothing.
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
    
    ' If the loop finds no backslash it ends with i = 0, which this test excludes.
    If i > 1 Then
        FileDir = Mid(sPath, 1, i - 1)
        Exit Function
    End If
    
    Exit Function


ErrHand:

End Function
''' <summary>
''' Returns the part after the last backslash, after any surrounding quotes are removed. Example:
''' "C:\data\dem.tif" gives "dem.tif", or "dem" with bNoExtension. A path with no backslash is
''' returned whole.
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
    
    j = i + 1
    
    If j - 1 = Len(sFilePath) Then
        sOut = Left(sFilePath, 1)
    Else
        sOut = Mid(sFilePath, j)
    End If
    
    If bNoExtension Then
        If Len(sOut) > 3 Then
            ' Only a three-letter extension is removed, because the dot must be fourth from the
            ' end. "a.shp" gives "a", "x.tiff" is unchanged, and ".shp" gives "".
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
    ' On error this returns whatever name was found so far, or else the unquoted path.
    If Len(sOut) > 0 Then
        FileName = sOut
        Exit Function
    Else
        FileName = sFilePath
        Exit Function
    End If

End Function


''' <summary>
''' Trims the text, then drops one leading and one trailing quote mark. Double and single quotes are
''' treated alike and need not match, so 'abc" gives abc. A lone quote mark gives "". On error the
''' trimmed input is returned.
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
''' Exports every feature of the layer to strOutPath\strOutName as a shapefile and returns a new
''' layer on the result; that layer is not added to the map. An existing shapefile is deleted first,
''' and Nothing is returned if it cannot be deleted.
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

    ' Errors are suppressed only while probing for an existing output; from the next line on they
    ' reach the caller.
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
        .WorkspaceFactoryProgID = "esriCore.ShapefileWorkspaceFactory.1"
    End With
    
    'Create the output feature class
    pexpGFL = pExpflayer
    pFLScr = pexpGFL
    ' DisplayFeatureClass is exported rather than FeatureClass, so fields joined to the layer are
    ' included.
    pExportFC = pexpGFL.DisplayFeatureClass

    pExpDatasetName = New FeatureClassName
    pExpDatasetName.WorkspaceName = pExpWorkspaceName
    pExpDatasetName.Name = strOutName

    pinD = pExportFC
    
    pExpOp = New ExportOperation
    ' Passing Nothing for both the query filter and the selection set exports all features. The
    ' output geometry definition is copied from the source shape field, and pApp.hWnd parents the
    ' export's dialogs.
    pExpOp.ExportFeatureClass(pinD.FullName, Nothing, Nothing, pExportFC.Fields.Field(pExportFC.Fields.FindField(pExportFC.ShapeFieldName)).GeometryDef, pExpDatasetName, pApp.hWnd)

    ' The output is reopened from disk so the returned layer reads the new shapefile and not the
    ' source.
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

End Module
