' Geoprocessing helpers for ArcMap. They dissolve and clip feature layers through the basic
' geoprocessor, export layers to shapefiles, and run Spatial Analyst, conversion and data
' management tools through the geoprocessor, along with status-bar progress and screen-drawing
' helpers. The dissolve, clip and export routines describe their output as a FeatureClassName tied
' to a WorkspaceName, and the factory prog ID on that WorkspaceName decides whether the output is
' a shapefile or a personal geodatabase class. The tool wrappers catch every exception, show it in
' a message box and return False. FeatureClass2FeatureClass and FeatureClass2FeatureClassGP2 rely
' on the module-level m_pApp and m_pMap being set, and setupProgressor must prepare a progressor
' before onProcessing moves it.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.DataManagementTools
Partial Module mAGUtil

  '''******************************************************************************************
  ''' <summary>
  ''' Procedure: dissolveGP
  ''' <br>This uses Geoprocessor to dissolve the selected </br>
  ''' </summary>
  ''' 
  Public Sub DissolveGP(ByVal pApp As ESRI.ArcGIS.Framework.IApplication, _
                          ByVal pWs As IWorkspace, _
                          ByVal pInputFC As IFeatureClass, _
                          ByVal sFieldName As String, _
                          ByVal sOutPath As String, ByVal sOutName As String)
    ' Any failure below jumps to ErrHandler, and the caller gets no indication beyond what
    ' ErrHandler shows.
    On Error GoTo ErrHand

    'First, delete outfile if it exists
    ws_deletefile(pApp, pWs.PathName, sOutName)
    Dim pGp As Object
    ' The geoprocessor is created late-bound from its prog ID, so the tool method on the next line
    ' is resolved only at run time. A wrong tool name therefore surfaces as an error at ErrHand,
    ' not at compile time.
    pGp = CreateObject("esriGeoprocessing.GPDispatch.1")
    ' The output path is sOutPath and sOutName joined with a backslash, and sFieldName is the only
    ' dissolve field passed.
    pGp.Dissolve_management(pInputFC, sOutPath & "\" & sOutName, sFieldName)

    Exit Sub
ErrHand:
    ErrHandler(Err.Number, Err.Description, "mAgutil", "dissolveGP", Nothing)
  End Sub

  '''******************************************************************************************
  ''' <summary>
  ''' Procedure: dissolve
  ''' <br>dissolves data specified fields</br>
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  ''' <param name="pInfl">(IFeatureLayer) - input layer to be dissolved</param>
  ''' <param name="bUseSelected">(ByVal as Boolean) - Flag for whether to process selected features only</param>
  ''' <param name="sOutPath">(ByVal as String) - Path to folder output is to be stored</param>
  ''' <param name="sOutName">(ByVal as String) - filename for output</param>
  ''' <param name="pApp">(ByVal as ESIR.ArcGIS.Framework.Application) - Current ArcMap MXapp</param>
  ''' <param name="proIDType">(ByVal as mxeProgIDType) - type of the output workspace</param>
  ''' <param name="bNewName">[Optional (ByVal as Boolean)] - Flag for whether to automatically determine file name to avoid duplcates</param>
  ''' <returns>
  ''' (ITable) - Output for the dissolve
  ''' </returns>
  Public Function geoproc_Dissolve2( _
      ByRef pApp As IApplication, _
      ByRef pInfl As IFeatureLayer, _
      ByRef bUseSelected As Boolean, _
      ByRef sFieldName As String, _
      ByRef sOutPath As String, _
      ByRef sOutName As String, _
      ByRef ProIDType As mxeProgIDType, _
      Optional ByRef bNewName As Boolean = True) As ITable
    'Set up the error handler
    On Error GoTo ErrHand

    Dim pInTable As ITable
    Dim pInFCls As IFeatureClass
    Dim pBasicGP As ESRI.ArcGIS.Carto.IBasicGeoprocessor    'ESRI.ArcGIS.Carto
    Dim pOutFClsName As IFeatureClassName
    Dim pOutDSetName As IDatasetName
    Dim pOutWSName As IWorkspaceName
    Dim sMinField As String
    Dim sCountField As String
    Dim sStatField As String
    Dim sOutFileName As String

    'convert the layer to a table and a feature class,
    pInTable = pInfl
    ' Every early exit leaves the return value as Nothing, so callers must test the result before
    ' using it.
    If pInTable Is Nothing Then
      MsgBox("Table QI failed")
      Exit Function
    End If

    'check fields
    If pInTable.FindField(sFieldName) = -1 Then
      ' FindField returns -1 when the name is absent, and the dissolve cannot run without that
      ' field.
      MsgBox("There must be a field named " & sFieldName)
      Exit Function
    End If

    ' The input feature class is read only to copy its shape type onto the output name.
    pInFCls = pInfl.FeatureClass

    'setup the output feature class name and workspace
    pOutFClsName = New FeatureClassName
    ' The output is declared as simple features with a geometry field named "Shape" and the same
    ' shape type as the input, so dissolving polygons yields polygons.
    With pOutFClsName
      .FeatureType = esriFeatureType.esriFTSimple
      .ShapeFieldName = "Shape"
      .ShapeType = pInFCls.ShapeType
    End With

    pOutDSetName = pOutFClsName

    pOutWSName = New WorkspaceName
    
    ' ProIDType selects the output format: Access writes into a personal geodatabase and Shape
    ' writes a shapefile. For any other value no factory prog ID is assigned here.
    If ProIDType = mxeProgIDType.mxeProgIDTypeAccess Then
      pOutWSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
    ElseIf ProIDType = mxeProgIDType.mxeProgIDTypeShape Then     'shapefile
      pOutWSName.WorkspaceFactoryProgID = "esriDataSourcesFile.shapefileWorkspaceFactory"
    End If
           
    ' For a shapefile, sOutPath is the output folder. For Access it is the path of the .mdb file.
    pOutWSName.PathName = sOutPath
    pOutDSetName.WorkspaceName = pOutWSName

    ' With bNewName the name comes from ws_uniqueFilename and nothing existing is touched.
    ' Otherwise the exact name is used and ws_deletefile removes any dataset under it first.
    If bNewName Then
      sOutFileName = ws_uniqueFilename(sOutPath, sOutName, "")
    Else
      sOutFileName = sOutName
      ws_deletefile(pApp, sOutPath, sOutName)
    End If
    'set the output file name
    pOutDSetName.Name = sOutFileName

    ' use the basic geoprocessor
    pBasicGP = New ESRI.ArcGIS.Carto.BasicGeoprocessor

    'Create Estimated summary statistics
    sMinField = "Minimum." & sFieldName
    sCountField = "Count." & sFieldName
    sStatField = "Dissolve.Shape," & sMinField & "," & sCountField & ",Average.Area"

    'Use the GP to do it...
    geoproc_Dissolve2 = pBasicGP.Dissolve(pInTable, bUseSelected, sFieldName, _
                       "dissolve.shape", pOutDSetName)

    ' A Nothing result from Dissolve is reported, and the function still returns Nothing.
    If geoproc_Dissolve2 Is Nothing Then
      MsgBox("FeatureClass QI Failed")
      Exit Function
    End If

    Exit Function
ErrHand:
    ' Errors go to ErrHandler with gxerl, and the function then returns Nothing.
    ErrHandler(Err.Number, Err.Description, "mAnalysis", "dissolve", gxerl)
  End Function

  ''' <summary>
  ''' Test routine that clips map layer 0 by map layer 1 and adds the result to the map. It requires
  ''' the focus map to hold at least two feature layers in that order.
  ''' </summary>
  Public Sub tfeat_clip()

    'TEST GEOPROCS_CLIP
    '***************************************

    Dim pfcClipped As IFeatureClass
    Dim pDataset As IGeoDataset
    Dim pGeoDataset As IGeoDataset
    Dim pInfl, pMaskFL As IFeatureLayer
    Dim pApp As IApplication
    pApp = m_pApp

    Dim pMxDoc As IMxDocument
    pMxDoc = pApp.Document
    Dim pMap As IMap
    pMap = pMxDoc.FocusMap

    'maskfl = ProvFC or putFC
    pInfl = pMap.Layer(0)
    pMaskFL = pMap.Layer(1)

    'setup spatial reference 
    Dim pProj As IProjectedCoordinateSystem
    Dim pSpatialRef As ISpatialReference
    pProj = pSpatialRef
    pGeoDataset = pMaskFL

    ' Layers whose data source is invalid are cleared from the map before the clip runs.
    Call lyr_deleteInvalidLayer(pApp)

    'Clip Layer
    Call ws_deletefile(pApp, "C:\PROJECT\tWorkspace\NX_GARNOTRO.mdb", "cliped")
    ' The old output is deleted first because geoproc_clip writes under a fixed name. The
    ' arguments use all input features but only the selected mask features, with a tolerance of 1.
    pfcClipped = geoproc_clip(pApp, pInfl, pMaskFL, "C:\PROJECT\tWorkspace\NX_GARNOTRO.mdb", "cliped", False, True, 1)

    'Add the topo layer to the mxdoc
    pDataset = pfcClipped
    ' lyr_create adds the clipped feature class to the document under the same name used for the
    ' output.
    Call lyr_create(pApp, pDataset, "cliped", True, True)
    pfcClipped = pDataset

  End Sub

  '''********************************************************************************************
  ''' <summary>
  ''' Function: geoproc_clip
  ''' <br>creates a physical output via the clip function of the basic geoprocessor</br>
  '''  </summary>
  ''' <param name="pInputFeatLayer">[in](IFeatLayer) - Input feature layer to be clipped</param>
  ''' <param name="pMaskFL">[in](IFeatLayer) - Feature layer to clip with</param>
  ''' <param name="pathname">[in](string) - Produces output to this path</param>
  ''' <param name="OutName">[in](string) - Produces output with this name</param>
  ''' <param name="useSelectedInput">[in](Boolean) - Flag for allowing only selected features</param>
  ''' <param name="useSelectedClip">[in](Boolean)   - Flag for allowing only selected features to clipped</param>
  Public Function geoproc_clip( _
      ByRef pApp As IApplication, _
      ByRef pInputFeatLayer As IFeatureLayer, _
      ByRef pMaskFL As IFeatureLayer, _
      ByRef pathname As String, _
      ByRef OutName As String, _
      ByRef useSelectedInput As Boolean, _
      ByRef useSelectedClip As Boolean, _
      Optional ByRef tol As Double = 0) As ESRI.ArcGIS.Geodatabase.IFeatureClass


    Dim pBasicGP As ESRI.ArcGIS.Carto.IBasicGeoprocessor
    Dim pOutFClsName As IFeatureClassName
    Dim pOutDSetName As IDatasetName
    Dim pOutWSName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
    Dim pInputTable As ITable
    Dim pMaskTable As ITable
    Dim pInfc As IFeatureClass
    Dim pMxDoc As IMxDocument
    ' The document is fetched but not used by the clip itself.
    pMxDoc = pApp.Document
    ' The layers are converted to ITable because the basic geoprocessor takes tables for both
    ' input and clip features.
    pInputTable = pInputFeatLayer
    pInfc = pInputFeatLayer.FeatureClass
    pMaskTable = pMaskFL

    'setup the tables, perform quick checks.
    If pInputTable Is Nothing Or pMaskTable Is Nothing Then
      ' Returns Nothing when either layer gives no table, so callers such as tfeat_clip must check
      ' the result.
      MsgBox("Table QI failed")
      Exit Function
    End If

    'Add output data, point to geodatabase there
    'Setup for the output of the IBasicGeoprocessor::Clip()
    pOutFClsName = New FeatureClassName
    With pOutFClsName
      .FeatureType = esriFeatureType.esriFTSimple
      .ShapeFieldName = "Shape"
      .ShapeType = pInfc.ShapeType
    End With

    pOutWSName = New WorkspaceName
    ' The output factory is always the Access geodatabase factory, so pathname must name an .mdb
    ' file whatever the input format is.
    pOutWSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
    pOutWSName.PathName = pathname       'the path name
    pOutDSetName = pOutFClsName
    pOutDSetName.Name = OutName          'the feature class name

    pOutDSetName.WorkspaceName = pOutWSName

    'Setup and execute the clip function
    pBasicGP = New BasicGeoprocessorClass
    ' tol is passed through as the clip's cluster tolerance. This function has no error handler,
    ' so exceptions from Clip propagate to the caller.
    geoproc_clip = pBasicGP.Clip(pInputTable, useSelectedInput, _
                 pMaskTable, useSelectedClip, _
                 tol, pOutFClsName)

  End Function


  ''' <summary>
  ''' Prepares the status-bar progressor with the range 1 to lNum for onProcessing to advance.
  ''' </summary>
  Public Function setupProgressor(ByRef pApp As IApplication, ByRef lNum As Integer) As ESRI.ArcGIS.esriSystem.IStepProgressor
    'Display a progress bar as unique values are created
    'right in the status bar
    Dim pStatusBar As ESRI.ArcGIS.esriSystem.IStatusBar
    Dim pStepPro As ESRI.ArcGIS.esriSystem.IStepProgressor
    pStatusBar = pApp.StatusBar
    pStepPro = pStatusBar.ProgressBar
    pStepPro.MinRange = 1
    pStepPro.MaxRange = lNum
    ' StepValue is an integer, so lNum / 100 is rounded to the nearest whole number, with halves
    ' going to the even one. For example, 250 gives 2.5, which becomes 2, and any lNum of 50 or
    ' less gives 0. With a step of 0 only the explicit Position set in onProcessing moves the bar.
    pStepPro.StepValue = lNum / 100
    setupProgressor = pStepPro
  End Function

  Public Sub onProcessing(ByRef pPro As IStepProgressor, ByRef lPos As Object, Optional ByRef msg As String = "processing...", Optional ByRef pauseTime As Object = 0.0001)
    ' Position is set directly and then advanced one more StepValue while below MaxRange. For
    ' example, with a position of 10 and a step of 2, the bar shows 12.
    pPro.Position = lPos
    pPro.Message = msg
    If pPro.Position < pPro.MaxRange Then
      pPro.Step()
    End If
    pPro.Show()
    Dim lStart As Object
    ' Timer counts seconds since midnight. The loop busy-waits for pauseTime seconds while pumping
    ' Windows messages so the status bar repaints. With the default of 0.0001 this is usually a
    ' single pass.
    lStart = DateAndTime.Timer
    'DoEvents
    Do While DateAndTime.Timer < lStart + pauseTime
      Call System.Windows.Forms.Application.DoEvents()
    Loop
    ' The wait cursor is set again after messages have been pumped.
    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
  End Sub

  Public Sub DisplayObject(ByRef pMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication, ByRef pSDisplay As ESRI.ArcGIS.Display.IScreenDisplay, ByRef pObj As stdole.IUnknown, ByRef currStyle As Object)
    '****************************************************************************
    'Purpose : Set the corresponding input rectangle found on a Layout
    'Inputs  : pMxApp --> MxApplication object
    '          pSDisplay --> Display Screen object
    '          pObj As IUnknown -->
    '          currStyle --> Symbol Style
    '****************************************************************************
    On Error GoTo Err_DisplayObject

    'Backup the active cache
    Dim i As Integer
    ' The active cache is saved here and restored after drawing, so the display's normal caching
    ' is left as it was.
    i = pSDisplay.ActiveCache

    'Convert Line Segment to Polyline
    Dim pSegmentColl As ISegmentCollection
    Dim pSegment As ISegment
    ' pObj must be a segment, such as a Line, for this cast to succeed. Otherwise the error goes
    ' to Err_DisplayObject.
    pSegment = pObj

    ' The single segment is wrapped in a new polyline because DrawPolyline takes a polyline
    ' geometry rather than a segment.
    pSegmentColl = New Polyline
    pSegmentColl.AddSegment(pSegment)

    'Display the object
    With pSDisplay
      ' Drawing with no screen cache puts the line straight onto the window's device context,
      ' bypassing cached layers.
      .ActiveCache = ESRI.ArcGIS.Display.esriScreenCache.esriNoScreenCache
      .StartDrawing(pMxApp.Display.hDC, ESRI.ArcGIS.Display.esriScreenCache.esriNoScreenCache) 'Explicitly refresh drawing to clear the former drawing
      ' The symbol comes from eSimpleLine, so only the line style varies between calls.
      .SetSymbol(eSimpleLine(currStyle))
      .DrawPolyline(pSegmentColl)
      .FinishDrawing()
      .ActiveCache = i
    End With

    Exit Sub
Err_DisplayObject:
    ErrHandler(Err.Number, Err.Description, "mAGUtil", "DisplayObject", Nothing)
  End Sub

  Public Function eSimpleLine(ByRef currStyle As Object) As ESRI.ArcGIS.Display.ISimpleLineSymbol
    Dim pSmpLnSym As ISimpleLineSymbol
    pSmpLnSym = New SimpleLineSymbol
    ' currStyle is late-bound and should hold an esriSimpleLineStyle value. Colour and width keep
    ' the symbol's defaults.
    pSmpLnSym.Style = currStyle
    eSimpleLine = pSmpLnSym
  End Function

  Public Function CheckTablePoint(ByRef pOutPt As IPoint, ByRef pMask As IRasterLayer) As Boolean
    '***************************************************************
    ' Used by : mExtraction.ExtractMaskToAOI -> Added 1/9/03
    '***************************************************************

    Dim pIdentify As IIdentify
    ' The raster layer is queried through IIdentify, so the point must be in the layer's map
    ' coordinates.
    pIdentify = pMask
    Dim pResultArray As IArray
    ' Identify returns Nothing when nothing is found at the point, and that case counts as outside
    ' the mask.
    pResultArray = pIdentify.Identify(pOutPt)
    Dim pRasIdObj As IRasterIdentifyObj

    If Not (pResultArray Is Nothing) Then
      ' Only the first identify result is examined.
      pRasIdObj = pResultArray.Element(0)
    Else
      Return False
    End If

    ' A map tip of "NoData" means the point falls in a NoData cell. Any other value counts as
    ' inside the mask.
    If pRasIdObj.MapTip = "NoData" Then
      Return False
    Else
      Return True
    End If

  End Function

  ''' <summary>
  ''' Exports every feature of a layer to a new shapefile and returns a new, unnamed layer on it.
  ''' The caller must add that layer to the map.
  ''' </summary>
  Public Function ExportShapefile(pExpflayer As IFeatureLayer, strOutPath As String, strOutName As String, ByRef pApp As IApplication) As IFeatureLayer

    Dim pDataset As IDataset
    Dim pExportOp As IExportOperation
    Dim pInputFeatClass As IFeatureClass
    Dim pFeatDef As IFeatureLayerDefinition
    Dim pOutFeatWorkspace As IFeatureWorkspace
    Dim pFeatWorkspace As IFeatureWorkspace
    Dim pGeoFeatLayer As IGeoFeatureLayer
    Dim pInFeatDataset As IDataset
    Dim pOutFeatLayer As IFeatureLayer
    Dim pOutputFeatClassName As IDatasetName
    Dim pSourceTable As ITable
    Dim pWorkspaceFactory As IWorkspaceFactory
    Dim pWorkspaceFactory2 As IWorkspaceFactory
    Dim pOutWorkspaceName As IWorkspaceName
    Dim i As Integer
    Dim fields As String

    'create the output workspace
    pWorkspaceFactory = New ShapefileWorkspaceFactory
    ' The output folder is opened as a shapefile workspace, so it must already exist.
    pOutFeatWorkspace = pWorkspaceFactory.OpenFromFile(strOutPath, 0)

    ' OpenFeatureClass throws when no such shapefile exists. Resume Next turns that into pDataset
    ' staying Nothing.
    On Error Resume Next
    pDataset = pOutFeatWorkspace.OpenFeatureClass(strOutName)
    On Error GoTo 0
    If Not pDataset Is Nothing Then
      ' An existing shapefile of the same name is deleted so the export can reuse the name. If it
      ' cannot be deleted, the user is told and Nothing is returned.
      If pDataset.CanDelete Then
        pDataset.Delete()
      Else

        MsgBox("Shapefile : " + strOutPath + "\" + strOutName + " aleady exists. Delete and try again.", MsgBoxStyle.Information, "ArcSWAT")
        Exit Function
      End If
    End If

    pSourceTable = pExpflayer

    For i = 0 To pSourceTable.Fields.FieldCount - 1
      fields = pSourceTable.Fields.Field(i).Name
    Next

    pOutWorkspaceName = New WorkspaceName
    With pOutWorkspaceName
      .PathName = strOutPath
      .WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"
    End With

    pGeoFeatLayer = pExpflayer
    pFeatDef = pGeoFeatLayer
    ' DisplayFeatureClass is the class the layer draws from, so any joins on the layer are carried
    ' into the export.
    pInputFeatClass = pGeoFeatLayer.DisplayFeatureClass

    pOutputFeatClassName = New FeatureClassName
    pOutputFeatClassName.WorkspaceName = pOutWorkspaceName
    pOutputFeatClassName.Name = strOutName
    pInFeatDataset = pInputFeatClass

    pExportOp = New ExportOperation
    ' Passing Nothing for both the query filter and the selection set exports all features. The
    ' geometry definition is copied from the input's shape field, and the application window is
    ' parent to any export progress UI.
    pExportOp.ExportFeatureClass(pInFeatDataset.FullName, Nothing, Nothing, _
                                  pInputFeatClass.Fields.Field(pInputFeatClass.Fields.FindField( _
                                  pInputFeatClass.ShapeFieldName)).GeometryDef,  _
                                  pOutputFeatClassName, pApp.hWnd)
    pWorkspaceFactory2 = New ShapefileWorkspaceFactory
    ' The output is reopened through its own workspace path and name, so the returned layer points
    ' at the newly written shapefile.
    pFeatWorkspace = pWorkspaceFactory2.OpenFromFile(pOutWorkspaceName.PathName, 0)

    pOutFeatLayer = New FeatureLayer
    pOutFeatLayer.FeatureClass = pFeatWorkspace.OpenFeatureClass(pOutputFeatClassName.Name)
    Return pOutFeatLayer

  End Function

  ''' <summary>
  ''' Same steps as ExportShapefile, except that pQFilter limits which features are written.
  ''' </summary>
  Public Function ExportShapefileSelection(pExpflayer As IFeatureLayer, ByRef pQFilter As ESRI.ArcGIS.Geodatabase.QueryFilter, strOutPath As String, strOutName As String, ByRef pApp As IApplication) As IFeatureLayer

    Dim pDataset As IDataset
    Dim pExportOp As IExportOperation
    Dim pInputFeatClass As IFeatureClass
    Dim pFeatDef As IFeatureLayerDefinition
    Dim pOutFeatWorkspace As IFeatureWorkspace
    Dim pFeatWorkspace As IFeatureWorkspace
    Dim pGeoFeatLayer As IGeoFeatureLayer
    Dim pInFeatDataset As IDataset
    Dim pOutFeatLayer As IFeatureLayer
    Dim pOutputFeatClassName As IDatasetName
    Dim pSourceTable As ITable
    Dim pWorkspaceFactory As IWorkspaceFactory
    Dim pWorkspaceFactory2 As IWorkspaceFactory
    Dim pOutWorkspaceName As IWorkspaceName
    Dim i As Integer
    Dim fields As String

    'create the output workspace
    pWorkspaceFactory = New ShapefileWorkspaceFactory
    ' The output folder must already exist for the shapefile workspace to open.
    pOutFeatWorkspace = pWorkspaceFactory.OpenFromFile(strOutPath, 0)


    ' A missing shapefile makes OpenFeatureClass throw, and Resume Next leaves pDataset as Nothing
    ' in that case.
    On Error Resume Next
    pDataset = pOutFeatWorkspace.OpenFeatureClass(strOutName)
    On Error GoTo 0
    If Not pDataset Is Nothing Then
      If pDataset.CanDelete Then
        ' An existing output of the same name is removed first. If it cannot be deleted, the
        ' function returns Nothing after telling the user.
        pDataset.Delete()
      Else

        MsgBox("Shapefile : " + strOutPath + "\" + strOutName + " aleady exists. Delete and try again.", MsgBoxStyle.Information, "ArcSWAT")
        Exit Function
      End If
    End If

    pSourceTable = pExpflayer

    For i = 0 To pSourceTable.Fields.FieldCount - 1
      fields = pSourceTable.Fields.Field(i).Name
    Next

    pOutWorkspaceName = New WorkspaceName
    With pOutWorkspaceName
      .PathName = strOutPath
      .WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"
    End With

    pGeoFeatLayer = pExpflayer
    pFeatDef = pGeoFeatLayer
    pInputFeatClass = pGeoFeatLayer.DisplayFeatureClass

    pOutputFeatClassName = New FeatureClassName
    pOutputFeatClassName.WorkspaceName = pOutWorkspaceName
    pOutputFeatClassName.Name = strOutName
    pInFeatDataset = pInputFeatClass

    pExportOp = New ExportOperation

    ' Only features matching pQFilter are exported. The selection set is still Nothing.
    pExportOp.ExportFeatureClass(pInFeatDataset.FullName, pQFilter, Nothing, _
                                pInputFeatClass.Fields.Field(pInputFeatClass.Fields.FindField( _
                                pInputFeatClass.ShapeFieldName)).GeometryDef, _
                                pOutputFeatClassName, pApp.hWnd)

    pWorkspaceFactory2 = New ShapefileWorkspaceFactory
    ' The written shapefile is reopened by path and name to build the returned layer, which is not
    ' added to the map.
    pFeatWorkspace = pWorkspaceFactory2.OpenFromFile(pOutWorkspaceName.PathName, 0)

    pOutFeatLayer = New FeatureLayer
    pOutFeatLayer.FeatureClass = pFeatWorkspace.OpenFeatureClass(pOutputFeatClassName.Name)
    Return pOutFeatLayer

  End Function

  ''' <summary>
  ''' Runs the Spatial Analyst Stream to Feature tool and returns False on any error after showing
  ''' its message.
  ''' </summary>
  Public Function StreamToFeature(strStreamRaster As String, strFlowDir As String, strOutName As String) As Boolean

    'add tools to fc
    Dim pGP As ESRI.ArcGIS.Geoprocessor.Geoprocessor = New ESRI.ArcGIS.Geoprocessor.Geoprocessor
    Dim pStreamToFeature As ESRI.ArcGIS.SpatialAnalystTools.StreamToFeature = New ESRI.ArcGIS.SpatialAnalystTools.StreamToFeature
    Try
      pStreamToFeature.in_stream_raster = strStreamRaster
      pStreamToFeature.in_flow_direction_raster = strFlowDir
      pStreamToFeature.out_polyline_features = strOutName
      ' With simplify set to False, the polylines keep every vertex that follows the raster cells.
      pStreamToFeature.simplify = False
      ' Existing output at strOutName is replaced instead of making the tool fail.
      pGP.OverwriteOutput = True
      pGP.Execute(pStreamToFeature, Nothing)
      ' The geoprocessor reference is dropped and a collection plus finalizers are forced, so its
      ' COM wrappers are released before the caller goes on to use the output.
      pGP = Nothing
      System.GC.Collect()
      System.GC.WaitForPendingFinalizers()
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
      Return False
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Copies features to strOutPath under strOutName with the Feature Class to Feature Class tool,
  ''' then removes any map layer of that name, so the data exists only on disk.
  ''' </summary>
  Public Function FeatureClass2FeatureClass(strInFeatures As String, strOutPath As String, strOutName As String) As Boolean

    'add tools to fc
    Dim pGP As ESRI.ArcGIS.Geoprocessor.Geoprocessor = New ESRI.ArcGIS.Geoprocessor.Geoprocessor
    Dim pFeatureClassToFeatureClass As ESRI.ArcGIS.ConversionTools.FeatureClassToFeatureClass = New ESRI.ArcGIS.ConversionTools.FeatureClassToFeatureClass
    Try
      pFeatureClassToFeatureClass.in_features = strInFeatures
      pFeatureClassToFeatureClass.out_path = strOutPath
      pFeatureClassToFeatureClass.out_name = strOutName
      pGP.OverwriteOutput = True
      pGP.Execute(pFeatureClassToFeatureClass, Nothing)
      pGP = Nothing
      System.GC.Collect()
      System.GC.WaitForPendingFinalizers()
      Dim lyr As ILayer = lyr_getByLayerName(strOutName, m_pApp)
      ' The map layer found by name is removed from m_pMap. This needs m_pApp and m_pMap set
      ' beforehand.
      m_pMap.DeleteLayer(lyr)
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
      Return False
    End Try
    Return True
  End Function
  Public Function FeatureClass2FeatureClassGP2(strInFeatures As String, strOutPath As String, strOutName As String, ByRef pFcTemp As IFeatureClass) As Boolean

    'Geoprocessor mxd
    Dim g As New System.Guid("5374EC4C-1AA2-4829-A811-DE624ECEC23F")
    ' The geoprocessor is created from its COM class ID, and its tools are called by name with
    ' arguments packed in a variant array.
    Dim pGp As ESRI.ArcGIS.Geoprocessing.IGeoProcessor2 = System.Activator.CreateInstance(System.Runtime.InteropServices.Marshal.GetTypeFromCLSID(g))

    Dim pVarArray As IVariantArray
    Try
      ' The temporary shapefile is placed in the user's temp folder, and ChangeExtension replaces
      ' any extension on the name. For example, "streams" or "streams.dbf" both become
      ' "streams.shp".
      Dim strTempShp As String = System.IO.Path.ChangeExtension(System.IO.Path.Combine(System.IO.Path.GetTempPath(), strOutName), ".shp")
      pVarArray = New VarArray
      pVarArray.Add(strInFeatures)
      pVarArray.Add(strTempShp)
      pGp.OverwriteOutput = True
      ' The first step copies the input to the temporary shapefile, overwriting one left from an
      ' earlier run.
      pGp.Execute("CopyFeatures_management", pVarArray, Nothing)
      pGp = Nothing
      System.GC.Collect()
      System.GC.WaitForPendingFinalizers()

      ' A fresh geoprocessor is created for the second tool after the first was released.
      pGp = System.Activator.CreateInstance(System.Runtime.InteropServices.Marshal.GetTypeFromCLSID(g))
      pVarArray = New VarArray
      pVarArray.Add(strTempShp)
      pVarArray.Add(strOutPath)
      pGp.OverwriteOutput = True
      ' Feature Class To Geodatabase names its output after the input, so the class in strOutPath
      ' is called strOutName without an extension.
      pGp.Execute("FeatureClassToGeodatabase_conversion", pVarArray, Nothing)
      pGp = Nothing
      System.GC.Collect()
      System.GC.WaitForPendingFinalizers()
      Dim lyr As ILayer = lyr_getByLayerName(strOutName, m_pApp)
      ' Any map layer named strOutName is then removed from m_pMap, leaving only the stored data.
      m_pMap.DeleteLayer(lyr)
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
      Return False
    End Try
    Return True
  End Function
  ''' <summary>
  ''' Builds a raster attribute table for the raster at strRasterPath and returns False after
  ''' showing the message on any error.
  ''' </summary>
  Public Function BuildRasterTable(strRasterPath As String) As Boolean
    Dim pGP As ESRI.ArcGIS.Geoprocessor.Geoprocessor = New ESRI.ArcGIS.Geoprocessor.Geoprocessor
    Dim pBRT As ESRI.ArcGIS.DataManagementTools.BuildRasterAttributeTable = New ESRI.ArcGIS.DataManagementTools.BuildRasterAttributeTable
    Try
      pBRT.in_raster = strRasterPath
      ' OverwriteOutput allows an existing attribute table on the raster to be replaced.
      pGP.OverwriteOutput = True
      pGP.Execute(pBRT, Nothing)
      pGP = Nothing
      System.GC.Collect()
      System.GC.WaitForPendingFinalizers()

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
      Return False
    End Try
    Return True
  End Function
End Module
