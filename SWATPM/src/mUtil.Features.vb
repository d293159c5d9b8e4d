' Helper routines for ArcObjects vector data: they create feature classes and shapefiles, add
' single shapes, and copy, sort, export and clip features. The creation helpers return an empty
' feature class, which callers then fill through Feature_AddShapeToFeatureClass, Feature_AddPoint,
' Feature_CreatePolygonFeatures or Feature_InsertFeature. Feature_ExtractSelectedFeature chains
' these steps: it builds an output class with the source schema, reads the source features in
' filtered or sorted order, and passes each one to Feature_InsertFeature. Export and clip give the
' work to ArcObjects export and geoprocessing objects, which receive the output location as
' workspace-name and dataset-name objects. The module keeps no state of its own, and everything
' passes through parameters.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports PRO = SWAT_PM.mCommon


Namespace SWAT_PM
Module mUtil

#Region "Feature Vector Data Manipulation"
    ''' <summary>
    ''' Writes one feature into pTargetFC through a buffered insert cursor. Each call opens, flushes
    ''' and releases its own cursor, so the feature is written as soon as the call returns. When
    ''' bCopyContent is True, the whole source buffer is inserted, attributes included, and
    ''' pTargetGeom is ignored. When it is False, only pTargetGeom goes into a fresh buffer from the
    ''' target class, so every other field gets the target's defaults.
    ''' </summary>
    Public Sub Feature_InsertFeature(ByRef pSrcFBuf As IFeatureBuffer, ByRef pTargetFC As IFeatureClass, ByRef pTargetGeom As IGeometry, ByRef bCopyContent As Boolean)
        '   Input feature buffer = geometry of features for insertion
        'pSrcFBuf is IFeatureBuffer containing insertion geometry and attributes

        Dim pPTFCur As IFeatureCursor
        Dim pFBuf1 As IFeatureBuffer

        'get insert cursor on target FC
        pPTFCur = pTargetFC.Insert(True)

        ' The copy path needs a source buffer whose fields the target class can accept, as when
        ' the target was created from the source's field set.
        If bCopyContent Then ' use input feature buffer
            pFBuf1 = pSrcFBuf
            pFBuf1.Shape = pSrcFBuf.Shape
        Else 'obtain other values from target feature class
            pFBuf1 = pTargetFC.CreateFeatureBuffer
            pFBuf1.Shape = pTargetGeom
        End If

        ' With a buffered cursor, the insert may sit in memory until Flush, so the flush on the
        ' next line is what makes the feature certain to be written.
        pPTFCur.InsertFeature(pFBuf1)
        pPTFCur.Flush()
        ' Releasing the cursor right away frees the COM insert cursor on the feature class instead
        ' of leaving it to garbage collection.
        If System.Runtime.InteropServices.Marshal.IsComObject(pPTFCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pPTFCur)
    End Sub

    ''' <summary>
    ''' Adds one feature through CreateFeature and Store, with no cursor. Any attribute fields are
    ''' left at their defaults.
    ''' </summary>
    Private Sub Feature_CreateFeature(ByRef pFeatureClass As IFeatureClass, ByRef pGeometry As IGeometry)
        'create a feature in the specified feature class
        'with the supplied geometry
        Dim pFeature As IFeature
        'create a feature
        pFeature = pFeatureClass.CreateFeature
        'make the input geometry the shape of the new feature
        pFeature.Shape = pGeometry
        'store the new feature
        pFeature.Store()
    End Sub

    ''' <summary>
    ''' Creates a polygon shapefile named strName in the folder strFolder. It has the given
    ''' shape-field name and spatial reference, plus one 30-character text field named MiscText. The
    ''' geometry type is always polygon, whatever the caller plans to store.
    ''' </summary>
    Public Function feature_CreateShapefile(ByRef strFolder As String, ByRef strName As String, ByRef strShapeFieldName As String, ByRef pSpatRef As ISpatialReference) As IFeatureClass

        Dim pFeatureClass As IFeatureClass
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pFields As IFields
        Dim pFieldsEdit As IFieldsEdit
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pGeometryDef As IGeometryDef
        Dim pGeometryDefEdit As IGeometryDefEdit
        Dim pWorkspaceFactory As IWorkspaceFactory
        pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
        'open the target folder as a feature workspace
        pFeatureWorkspace = pWorkspaceFactory.OpenFromFile(strFolder, 0)
        'create the field collection for this table
        pFields = New Fields
        ' IFieldsEdit is the same object as pFields, viewed through its edit interface. Fields
        ' added through pFieldsEdit therefore appear in pFields, which is what gets passed to
        ' CreateFeatureClass.
        pFieldsEdit = pFields

        'create a shape field
        pField = New Field
        ' The field must be configured through IFieldEdit, because IField exposes read-only
        ' properties.
        pFieldEdit = pField
        pFieldEdit.Name = strShapeFieldName
        pFieldEdit.Type = esriFieldType.esriFieldTypeGeometry

        'create the geometry definition for this new shape field
        pGeometryDef = New GeometryDef
        ' The geometry definition is set through its edit interface, and the same object is then
        ' attached to the shape field.
        pGeometryDefEdit = pGeometryDef
        With pGeometryDefEdit
            .GeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
            .SpatialReference = pSpatRef
        End With

        'make the geometry definition the geometry definition for the field
        pFieldEdit.GeometryDef = pGeometryDef
        'add the shape field to the field collection
        pFieldsEdit.AddField(pField)

        'create another field
        pField = New ESRI.ArcGIS.Geodatabase.Field
        ' pField now refers to a new field object, so the shape field already added to the
        ' collection is not changed by the edits below.
        pFieldEdit = pField
        'set the field properties
        With pFieldEdit
            .Length = 30
            .Name = "MiscText"
            .Type = esriFieldType.esriFieldTypeString
        End With

        'add the new field to the fields collection
        pFieldsEdit.AddField(pField)

        'create the featureclass
        pFeatureClass = pFeatureWorkspace.CreateFeatureClass(strName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, strShapeFieldName, "")
        ' No CLSID or extension is passed, so the class is created as a plain simple-feature
        ' shapefile.
        feature_CreateShapefile = pFeatureClass
    End Function

    ''' <summary>
    ''' Adds a point at (X, Y) to pFC. The class must already hold at least one feature, because the
    ''' first feature's shape is cloned as the template. The clone keeps that shape's geometry
    ''' settings, such as its spatial reference, and only the coordinates are replaced.
    ''' </summary>
    Public Sub Feature_AddPoint(ByRef pFC As IFeatureClass, ByRef X As Double, ByRef Y As Double)
        'add the supplied point to the supplied shapefile

        '' Make a new point geometry from a copy of the first feature's shape
        Dim pFCursor As IFeatureCursor
        pFCursor = pFC.Search(Nothing, False)

        Dim pFeature As IFeature
        ' If the class is empty, NextFeature returns Nothing, so the class must not be empty when
        ' this routine is called.
        pFeature = pFCursor.NextFeature
        Dim pPoint As IPoint
        pPoint = pFeature.Shape
        Dim pClone As IClone
        pClone = pPoint
        ' Cloning makes the new point a separate geometry, so changing X and Y does not alter the
        ' first feature's shape.
        pPoint = pClone.Clone
        'set the X and Y coordinates
        pPoint.X() = X : pPoint.Y() = Y

        Dim InPointGeom As IGeometry
        InPointGeom = pPoint
        ''Add point geometry to output shape file
        Feature_AddShapeToFeatureClass(InPointGeom, pFC)
    End Sub

    ''' <summary>
    ''' Creates and stores one feature with the given geometry, leaving attributes at their
    ''' defaults. Each call commits one row, so it suits single additions rather than bulk loads.
    ''' </summary>
    Public Sub Feature_AddShapeToFeatureClass(ByRef pGeom As IGeometry, ByRef pFC As IFeatureClass)
        'for specified shape, add this shape to the specified feature class
        Dim pFeat As IFeature

        pFeat = pFC.CreateFeature
        pFeat.Shape = pGeom
        pFeat.Store()
        pFeat = Nothing
    End Sub

    ''' <summary>
    ''' Creates a simple feature class in a workspace with exactly two fields: an OID field named
    ''' "OID" and a geometry field named "Shape" of type geomType. No spatial reference is set on
    ''' the geometry definition, and Z and M are turned off.
    ''' </summary>
    Public Function Feature_CreateFeatureClass(ByRef pFeatureWorkspace As IFeatureWorkspace, ByRef className As String, ByRef geomType As esriGeometryType) As IFeatureClass
        '  Create a feature class in the supplied workspace
        Dim pFieldsEdit As IFieldsEdit
        pFieldsEdit = New ESRI.ArcGIS.Geodatabase.Fields
        ' Setting FieldCount to 2 sets aside two slots, which are then filled by index: slot 0
        ' gets the OID field and slot 1 gets the shape field.
        pFieldsEdit.FieldCount = 2

        'add fields
        'SDE from DBO does not like OBJECTID or ID for a unique numeric id field name
        'keep this name unique and we are saved
        Dim pField As IFieldEdit
        pField = New Field
        With pField
            .Name = "OID"
            .Type = esriFieldType.esriFieldTypeOID
            .AliasName = "Object ID"
            .IsNullable = False

        End With
        pFieldsEdit.Field(0) = pField

        'add geometry
        Dim lAvgNumPts As Integer = 1
        ' The average number of points is only a storage hint: 1 for points, 2 for polylines, 4
        ' for polygons. Any other type, such as multipoint, keeps the starting value of 1.
        Select Case geomType
            Case esriGeometryType.esriGeometryPoint
                lAvgNumPts = 1
            Case esriGeometryType.esriGeometryPolyline
                lAvgNumPts = 2
            Case esriGeometryType.esriGeometryPolygon
                lAvgNumPts = 4
        End Select
        Dim pGeomDef As IGeometryDefEdit
        pGeomDef = New GeometryDef
        With pGeomDef
            .AvgNumPoints = lAvgNumPts
            .GeometryType = geomType
            ' One spatial index grid level with cell size 100, in the units of the class.
            .GridCount = 1
            .GridSize(0) = 100
            .HasM = False
            .HasZ = False
        End With

        pField = New Field
        With pField
            .Name = "Shape"
            .Type = esriFieldType.esriFieldTypeGeometry
            .IsNullable = True
            .Editable = True
            .AliasName = "Shape"
            .GeometryDef = pGeomDef
        End With
        pFieldsEdit.Field(1) = pField

        'create
        Dim pUID As IUID
        pUID = New UID
        ' This CLSID makes the rows plain simple features.
        pUID.Value = "esriGeoDatabase.Feature"
        Dim pFClass As IFeatureClass
        ' The shape-field name "Shape" must match the name given to the geometry field above, or
        ' creation fails.
        pFClass = pFeatureWorkspace.CreateFeatureClass(className, pFieldsEdit, pUID, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Feature_CreateFeatureClass = pFClass
    End Function

    ''' <summary>
    ''' Creates a feature class inside a feature dataset. The class takes the dataset's spatial
    ''' reference, so its coordinates agree with the dataset, which the geodatabase requires for
    ''' classes in the same dataset.
    ''' </summary>
    Public Function CreateFeatureClassDS(ByRef pFDS As IFeatureDataset, ByRef sFCName As String, ByRef ShapeType As esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean) As IFeatureClass
        Dim pFields As IFields
        Dim pGeoDS As IGeoDataset
        pGeoDS = pFDS
        Dim pSR As ISpatialReference = pGeoDS.SpatialReference
        pFields = Table_CreateBasicFields(ShapeType, hasM, hasZ, pSR)
        Dim uid1 As UID
        uid1 = New UIDClass
        uid1.Value = "esriGeoDatabase.Feature"
        Dim pFCls As IFeatureClass
        ' The geometry type and Z/M flags reach the new class only through the field set built by
        ' Table_CreateBasicFields.
        pFCls = pFDS.CreateFeatureClass(sFCName, pFields, uid1, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Return pFCls
    End Function


    ''' <summary>
    ''' Exports the dataset (feature layer, feature class, feature dataset or table) to a feature class in a personal geodatabase or a shapefile folder.
    ''' </summary>
    ''' <param name="pApp"></param>
    ''' <param name="pInputDataset">the table to be exported</param>
    ''' <param name="sOutPathName">Pathname to the output workspace</param>
    ''' <param name="sOutDatasetName">Name of output shapefile or geodatabase feature class name (to be created)</param>
    ''' <param name="pSelset">Selection set</param>
    ''' <param name="ProIDType"></param>
    ''' <param name="bNewName">Create a unique new shapefile name (if existing is used)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Feature_ExportDataset(ByRef pApp As IApplication, ByRef pInputDataset As IDataset, ByRef sOutPathName As String, _
                                         ByRef sOutDatasetName As String, ByRef pSelset As ISelectionSet, _
                                         ByRef ProIDType As PRO.mshWS_PROGIDTYPE, Optional ByRef bNewName As Boolean = True) As IFeatureClass
        ' Any failure jumps to errHand, which shows the error text (if there is any) and leaves
        ' the function returning Nothing.
        On Error GoTo errHand
        Dim pFClss As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim pInputTable As ITable
        Dim pFSel As IFeatureSelection
        Dim X As Integer

        Dim m_bIsGDB As Boolean

        'check for dataset type
        If TypeOf pInputDataset Is IFeatureLayer Then
            pFLayer = pInputDataset
            pInputTable = pFLayer
            pFClss = pFLayer.FeatureClass
        ElseIf TypeOf pInputDataset Is IFeatureClass Then
            pFClss = pInputDataset
            pInputTable = pFClss
            pFLayer = conv_FeatureClassToFeatureLayer(pFClss)
        ElseIf TypeOf pInputDataset Is IFeatureDataset Then
            Dim pFDS As IFeatureDataset = pInputDataset
            pFClss = conv_FeatureDatasetToFeatureClass(pFDS)
            pInputTable = pFClss
            pFLayer = conv_FeatureClassToFeatureLayer(pFClss)
        ElseIf TypeOf pInputDataset Is ITable Then
            pFClss = pInputDataset
            pInputTable = pFClss
            pFLayer = conv_FeatureClassToFeatureLayer(pInputTable)
        End If

        ' With no selection given, every feature is selected on the layer and the export covers
        ' the whole class. pSelset is ByRef, so the caller's variable receives this selection.
        If pSelset Is Nothing Then
            pFSel = pFLayer
            pFSel.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
            pSelset = pFSel.SelectionSet
        End If

        Dim pDS As IDataset
        Dim pName As IName
        Dim pDSName As IDatasetName
        pDS = pInputTable
        pName = pDS.FullName
        ' The export reads from the source's name object, not from the opened table.
        pDSName = pName

        'Find the shape field in the dataset
        Dim pFields As IFields
        pFields = pFClss.Fields

        Dim geomFld As IGeometryDef
        ' Takes the geometry definition of the first geometry field found. If there is no geometry
        ' field, geomFld stays Nothing.
        For X = 0 To pFields.FieldCount - 1
            If pFields.Field(X).Type = esriFieldType.esriFieldTypeGeometry Then
                geomFld = pFields.Field(X).GeometryDef
                Exit For
            End If
        Next X

        Dim pExportOp As IExportOperation
        pExportOp = New ExportOperationClass

        'set up geodatabase and output filename
        Dim pOutClass As IFeatureClassName
        Dim pDSNme As IDatasetName
        Dim pWsName As IWorkspaceName

        pOutClass = New FeatureClassName
        pDSNme = pOutClass

        Dim pPropSet As IPropertySet

        pWsName = New WorkspaceName
        pPropSet = New PropertySet
        ' The output workspace is described by a connection property set plus a factory ProgID,
        ' not by opening it. "DATABASE" carries either a geodatabase file path or a shapefile
        ' folder.
        pPropSet.SetProperty("DATABASE", sOutPathName)
        pWsName.ConnectionProperties = pPropSet

        ' Only the Access geodatabase and shapefile options set a factory ProgID. Any other value
        ' leaves the workspace name without a factory.
        If ProIDType = PRO.mshWS_PROGIDTYPE.eAccessworkspacefactory Then
            pWsName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
            m_bIsGDB = True
        ElseIf ProIDType = PRO.mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory Then
            pWsName.WorkspaceFactoryProgID = "esriDataSourcesFile.shapefileWorkspaceFactory"
            m_bIsGDB = False
        End If

        pDSNme.WorkspaceName = pWsName
        Dim sOutName As String
        Dim pOutWSpace As IWorkspace
        ' With bNewName, WS_GetUniqueFileName is asked for a name that does not yet exist in the
        ' output location. Otherwise the given name is used as is.
        If bNewName = True Then
            If ProIDType = PRO.mshWS_PROGIDTYPE.eAccessworkspacefactory Then
                pOutWSpace = WS_setWorkspace(sOutPathName, PRO.mshDATATYPE_WORKSPACE.eSDE_mshDATATYPE_WORKSPACE)
            ElseIf ProIDType = PRO.mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory Then
                pOutWSpace = WS_setWorkspace(sOutPathName, PRO.mshDATATYPE_WORKSPACE.eSHAPE_mshDATATYPE_WORKSPACE)
            End If
            sOutName = WS_GetUniqueFileName(sOutPathName, sOutDatasetName, "")
            pOutWSpace = Nothing
        Else
            sOutName = sOutDatasetName
        End If

        ' The dataset name object now holds both the output name and the output workspace, and
        ' ExportFeatureClass creates the dataset from it. The last argument is the parent window
        ' handle, here 0.
        pDSNme.Name = sOutName
        pExportOp.ExportFeatureClass(pDSName, Nothing, pSelset, geomFld, pOutClass, 0)

        ' The new dataset is reopened by path and name, so the result is the actual created class,
        ' not the name object.
        Feature_ExportDataset = WS_OpenDataset(sOutPathName, sOutName)
' Skips past the error handler on success.
GoTo NextCode
errHand:
        If Err.Description = vbNullString Then
            Exit Function
        Else
            MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error")
            Exit Function
        End If
NextCode:
    End Function


    ''' <summary>
    ''' Copies the features of a source layer that match pSortQFlt into a new class with the same
    ''' fields, optionally ordered by sSortFieldName. The new class is created in the source's
    ''' feature dataset if it has one, otherwise in its workspace. An empty sOutName returns Nothing
    ''' before anything is created.
    ''' </summary>
    Public Function Feature_ExtractSelectedFeature(ByRef pApp As IApplication, ByRef pSrceFL As IFeatureLayer, ByRef pSortQFlt As IQueryFilter, _
                                                   ByRef sOutName As String, ByRef sSortFieldName As Object, ByRef bSortAscending As Boolean, _
                                                   ByRef bSortSensitive As Boolean, Optional ByRef bCopyContents As Boolean = True, _
                                                   Optional ByRef bNewOutName As Object = False) As IFeatureClass
        On Error GoTo errHand
        Dim pFeatWorkspace As IFeatureWorkspace
        Dim pDS As IDataset
        Dim pSrceFClss As IFeatureClass
        pSrceFClss = pSrceFL.FeatureClass
        pDS = pSrceFL
        pFeatWorkspace = pDS.Workspace

        If sOutName = vbNullString Then Exit Function
        Dim pFld As IFields
        pFld = pSrceFL.FeatureClass.Fields
        Dim pOutFClss As IFeatureClass
        ' The output class is created in the workspace, or in the source's feature dataset when it has one.
        If pSrceFClss.FeatureDataset Is Nothing Then
            ' Outside a feature dataset, bNewOutName decides between two cases. When it is False,
            ' any existing dataset with the output name is deleted first. When it is True, a
            ' unique name is chosen instead. bNewOutName is an Object and is evaluated late-bound.
            If Not bNewOutName Then
                'delete outname file if it exists
                If pDS.Workspace.PathName = vbNullString Then
                    Dim pEDS As IDataset
                    Dim pEnuD As IEnumDataset
                    pEDS = pSrceFL
                    pEnuD = pEDS.Workspace.Datasets(esriDatasetType.esriDTFeatureClass)
                    Dim pTmpDS As IDataset
                    pTmpDS = pEnuD.Next
                    While Not pTmpDS Is Nothing
                        If pTmpDS.BrowseName = sOutName Then
                            'found the outname dataset, delete it
                            pTmpDS.Delete()
                            Exit While
                        End If
                        pTmpDS = pEnuD.Next
                    End While
                    pEDS = Nothing
                    pEnuD = Nothing
                    pTmpDS = Nothing
                Else
                    ' For file-based workspaces, WS_DeleteFile removes the output name from the
                    ' workspace path.
                    Call WS_DeleteFile(pApp, pDS.Workspace.PathName, sOutName, Nothing)
                End If
            Else
                sOutName = WS_GetUniqueFileName(pDS.Workspace.PathName, sOutName, "")
            End If
            ' The source's field set and shape-field name are reused, so the output schema matches
            ' the source and the copy path of Feature_InsertFeature can insert the source rows
            ' directly.
            pOutFClss = pFeatWorkspace.CreateFeatureClass(sOutName, pFld, Nothing, Nothing, esriFeatureType.esriFTSimple, pSrceFClss.ShapeFieldName, "")
        Else
            ' Inside a feature dataset, no existing-name check or unique naming is done before
            ' creation.
            pOutFClss = pSrceFClss.FeatureDataset.CreateFeatureClass(sOutName, pFld, Nothing, Nothing, esriFeatureType.esriFTSimple, pSrceFClss.ShapeFieldName, "")
        End If

        Dim pQFtr As ITableSort
        ' A non-empty sort field switches from a plain filtered search to a TableSort with the
        ' same filter. pQFtr stays Nothing otherwise, and that choice is tested below.
        If sSortFieldName <> "" Then
            pQFtr = New TableSort
            With pQFtr
                .Fields = sSortFieldName
                .Ascending(sSortFieldName) = bSortAscending
                .CaseSensitive(sSortFieldName) = bSortSensitive
            End With
            pQFtr.QueryFilter = pSortQFlt
            pQFtr.Table = pSrceFClss
            pQFtr.Sort(Nothing)
        End If
        Dim pFCur As IFeatureCursor
        If pQFtr Is Nothing Then
            pFCur = pSrceFClss.Search(pSortQFlt, False)
        Else
            pFCur = pQFtr.Rows
        End If
        Dim pFtr As IFeature
        pFtr = pFCur.NextFeature
        Dim pGeom As IGeometry
        Dim pFeatBuffer As IFeatureBuffer
        ' Each source feature is passed as a feature buffer with bCopyContent True, so both shape
        ' and attributes are copied. Each insert is flushed on its own.
        While Not pFtr Is Nothing
            pGeom = pFtr.Shape
            pFeatBuffer = pFtr
            Call Feature_InsertFeature(pFeatBuffer, pOutFClss, pGeom, True)
            ' pFeatBuffer is the same object as the source feature, so Store writes the source
            ' feature itself back to its class.
            pFtr = pFeatBuffer
            pFtr.Store()
            pFtr = pFCur.NextFeature
        End While
        Feature_ExtractSelectedFeature = pOutFClss

        pDS = Nothing
        pFtr = Nothing
        pSrceFClss = Nothing
        pFCur = Nothing
        pFeatWorkspace = Nothing
        pFld = Nothing
        pOutFClss = Nothing
GoTo NextCode
errHand:
        ' Any error along the way ends here with one message and a return value of Nothing. An
        ' output name that already exists is one cause named in the text.
        MsgBox("An error occurred. Check that the shapefile specified doesn't already exist.")
NextCode:
    End Function

    ''' <summary>
    ''' Returns a cursor over the layer's feature class, filtered by pSortQFlt and ordered on
    ''' sSortFieldName. The ascending and case-sensitive settings are applied to that field name.
    ''' Sort(Nothing) runs without a progress tracker, and Rows then gives the ordered rows.
    ''' </summary>
    Public Function feature_sort(ByRef pSrceFL As IFeatureLayer, ByRef pSortQFlt As IQueryFilter, ByRef sSortFieldName As Object, ByRef bSortAscending As Boolean, _
                            ByRef bSortSensitive As Boolean) As ICursor
        Dim pSort As ITableSort ' Instance of a table sort

        pSort = New TableSortClass
        With pSort
            .Fields = sSortFieldName
            .Ascending(sSortFieldName) = bSortAscending
            .CaseSensitive(sSortFieldName) = bSortSensitive
        End With
        pSort.QueryFilter = pSortQFlt
        pSort.Table = pSrceFL.FeatureClass
        pSort.Sort(Nothing) 'Enable sorting
        feature_sort = pSort.Rows

    End Function

    ''' <summary>
    ''' Scans the layer in order and returns the first feature whose shape equals pSrcePnt. It
    ''' returns Nothing when none matches, because the cursor's final Nothing is what ends the loop.
    ''' Compare returns 0 for equal geometries. Each shape is assigned to an IPoint, so the layer is
    ''' expected to hold points.
    ''' </summary>
    Public Function feature_findSamePoint(ByRef pFL As IFeatureLayer, ByRef pSrcePnt As IPoint) As IFeature
        Dim pFcur As IFeatureCursor
        Dim pFeat As IFeature
        Dim pTmpPnt As IPoint
        pFcur = pFL.Search(Nothing, False)
        pFeat = pFcur.NextFeature
        While Not pFeat Is Nothing
            pTmpPnt = pFeat.ShapeCopy
            If pSrcePnt.Compare(pTmpPnt) = 0 Then
                Exit While
            Else
                pFeat = pFcur.NextFeature
            End If
        End While
        feature_findSamePoint = pFeat
    End Function
    ''' <summary>
    ''' Clips the input layer's features by the mask layer into a new shapefile named OutName in the
    ''' folder PATHNAME. The new shapefile keeps the input's shape type. If either layer gives no
    ''' table reference, a message is shown and the function returns Nothing.
    ''' </summary>
    Public Function feature_Clip(ByRef pApp As IApplication, ByRef pInputFeatlayer As IFeatureLayer, ByRef pMaskFL As IFeatureLayer, _
                                 ByRef PATHNAME As String, ByRef OutName As String) As IFeatureClass

        Dim pMxDoc As IMxDocument
        Dim pInputFeatures As ITable
        Dim pMaskFeatures As ITable
        Dim pFeatureClass As IFeatureClass
        pMxDoc = pApp.Document
        pInputFeatures = pInputFeatlayer
        pFeatureClass = pInputFeatlayer.FeatureClass
        pMaskFeatures = pMaskFL
        If pInputFeatures Is Nothing Then
            MsgBox("Table QI failed")
        ElseIf pMaskFeatures Is Nothing Then
            MsgBox("Table QI failed")
        Else

            'Set the output feature class
            Dim pFName As IFeatureClassName
            pFName = New FeatureClassName
            With pFName
                .FeatureType = esriFeatureType.esriFTSimple
                .ShapeFieldName = "Shape"
                .ShapeType = pFeatureClass.ShapeType
            End With

            ' Create a Shapefile Workspace
            Dim pWsName As IWorkspaceName
            pWsName = New WorkspaceName
            ' The output location is passed to the geoprocessor as a workspace-name object, so the
            ' folder is not opened here.
            pWsName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapeFileWorkspaceFactory.1"
            pWsName.PathName = PATHNAME
            Dim pDName As IDatasetName
            pDName = pFName
            pDName.Name = OutName
            pDName.WorkspaceName = pWsName
            Dim xyTol As Double
            xyTol = 0
            Dim pGeoProc As IBasicGeoprocessor
            pGeoProc = New BasicGeoprocessor
            ' The two False flags make the clip use all input and mask features, not only selected
            ' ones. The returned feature class is the newly written shapefile.
            feature_Clip = pGeoProc.Clip(pInputFeatures, False, pMaskFeatures, False, xyTol, pFName)
        End If
    End Function
    ''' <summary>
    ''' Adds one rectangle feature covering pExtent to pFeatureClass and returns the same class. For
    ''' an extent of X 0 to 10 and Y 0 to 5, the corners are added in the order (0,0), (10,0),
    ''' (10,5), (0,5).
    ''' </summary>
    Public Function Feature_CreatePolygonFeatures(ByRef pFeatureClass As IFeatureClass, ByRef pExtent As IEnvelope) As IFeatureClass
        Dim pFeature As IFeature
        pFeature = pFeatureClass.CreateFeature

        Dim pPoint As IPoint
        pPoint = New Point

        Dim pPtCol As IPointCollection ' Represent a collection of Point objects
        pPtCol = New Polygon


        ' The one point object is reused for all four corners, and its coordinates are changed
        ' between the AddPoint calls.
        pPoint.X = pExtent.XMin
        pPoint.Y = pExtent.YMin
        pPtCol.AddPoint(pPoint)
        pPoint.X = pExtent.XMax
        pPoint.Y = pExtent.YMin
        pPtCol.AddPoint(pPoint)
        pPoint.X = pExtent.XMax
        pPoint.Y = pExtent.YMax
        pPtCol.AddPoint(pPoint)
        pPoint.X = pExtent.XMin
        pPoint.Y = pExtent.YMax
        pPtCol.AddPoint(pPoint)

        With pPtCol
            Dim pGeom As ITopologicalOperator
            pGeom = pPtCol 'Represents the geometry that called the method.
            ' Simplify makes the four-corner point list into a valid closed polygon before it
            ' becomes the feature's shape.
            pGeom.Simplify()
            pFeature.Shape = pGeom
            pFeature.Store()
        End With
        Feature_CreatePolygonFeatures = pFeatureClass
    End Function
#End Region

End Module
End Namespace
