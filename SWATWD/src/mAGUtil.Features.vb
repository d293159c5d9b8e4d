' Helpers for feature data: wrapping datasets in feature layers, creating shapefiles and feature
' classes with fixed schemas, adding features and points, exporting or extracting a selection into
' a new class, sorting, finding a coincident point, and clipping one layer by another. The
' creation, export and extraction functions settle the output name first, either through
' ws_uniqueFilename or by deleting an existing dataset. They then build a field collection or a
' name object, and finally call a workspace, export or geoprocessor method to write the data.
' feat_ExtractSelectedFeature adds each row through feat_InsertFeature. feat_AddPoint shares the
' module variable gxerl with ErrHandler as a step marker.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.DataManagementTools
Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.CartoUI
Partial Module mAGUtil


    '############################################################################
    '# classes: IFeatureClass, ITable, IFeatureLayer, IDataset
    '# returns: IFeatureLayer
    '############################################################################
    '2005.10.27
    Function cvs_ds2fl(ByRef pInDataset As IDataset) As IFeatureLayer

        ' Nothing input returns Nothing with no message. The other branches convert according to
        ' the COM interface the object supports.
        If pInDataset Is Nothing Then
            cvs_ds2fl = Nothing
        Else
            Dim pFC As IFeatureClass
            Dim pFL As IFeatureLayer
            ' A layer passes through unchanged. Feature class and table inputs are both cast to
            ' IFeatureClass and wrapped in a layer by cvs_fc2fl.
            If TypeOf pInDataset Is IFeatureLayer Then
                pFL = pInDataset

            ElseIf TypeOf pInDataset Is IFeatureClass Then
                pFC = pInDataset
                pFL = cvs_fc2fl(pFC)

            ElseIf TypeOf pInDataset Is ITable Then
                pFC = pInDataset
                pFL = cvs_fc2fl(pFC)

            Else
                ' For any other dataset kind the user is warned and the function exits before its
                ' result is assigned, so the caller receives Nothing.
                MsgBox("Dataset is not feature data", MsgBoxStyle.Exclamation, "ArcSWAT")
                Exit Function
            End If
            cvs_ds2fl = pFL
            pFC = Nothing
            pFL = Nothing
        End If

    End Function
    '######################################################################
    '2007.01
    Sub feat_InsertFeature(ByRef pSrcFBuf As IFeatureBuffer, ByRef pTargetFC As IFeatureClass, ByRef pTargetGeom As IGeometry, ByRef bCopyContent As Boolean)

        ' Insert(True) opens a buffered insert cursor on the target. A new cursor is opened on
        ' every call, and each call inserts one feature.
        Dim pFCur As IFeatureCursor = pTargetFC.Insert(True)

        Dim pTargetFBuf As IFeatureBuffer

        ' With bCopyContent True, the source buffer itself is inserted and pTargetGeom is ignored,
        ' so the source fields must line up with the target's. With False, a fresh buffer from the
        ' target gets only pTargetGeom and keeps default values in its other fields.
        If bCopyContent = True Then
            pTargetFBuf = pSrcFBuf
            pTargetFBuf.Shape = pSrcFBuf.Shape
        Else ' new feature
            pTargetFBuf = pTargetFC.CreateFeatureBuffer
            pTargetFBuf.Shape = pTargetGeom
        End If

        pFCur.InsertFeature(pTargetFBuf)
        ' Dropping the reference and forcing a collection releases the COM insert cursor at once
        ' instead of waiting for the garbage collector.
        pFCur = Nothing
        GC.Collect()

    End Sub

    Sub feat_CreateFeature(ByRef pFeatureClass As IFeatureClass, ByRef pGeom As IGeometry)

        ' CreateFeature adds the row immediately and gives it an object ID, but the shape is saved
        ' only when Store runs.
        Dim pFeat As IFeature = pFeatureClass.CreateFeature
        pFeat.Shape = pGeom
        pFeat.Store()

    End Sub
    ' strShapeFieldName: eg "Shape"
    '2007.01
    ' if AlreadyExists error occurs, we need to add a Exit and return Nothing. All mfGTDB functions either "ieo.Execute" or this function
    Public Function feat_CreateShapefile(ByRef strFolder As String, _
            ByRef strName As String, ByRef strShapeFieldName As String, _
            ByRef pSpatRef As ISpatialReference) As IFeatureClass
        ' Any error goes to ErrHandler, after which the function returns Nothing.
        On Error GoTo errH

        Dim pWSF As IWorkspaceFactory
        Dim pFWS As IFeatureWorkspace
        Dim pFields As IFields
        Dim pFieldsEdit As IFieldsEdit
        Dim pFieldEdit As IFieldEdit
        Dim pField As IField
        Dim pGeomDef As IGeometryDef
        Dim pGeomDefEdit As IGeometryDefEdit

        ' OpenFromFile treats strFolder as the shapefile workspace directory, and 0 is the parent
        ' window handle.
        pWSF = New ShapefileWorkspaceFactory
        pFWS = pWSF.OpenFromFile(strFolder, 0)
        pFields = New Fields
        pFieldsEdit = pFields

        pField = New Field

        pFieldEdit = pField

        ' The shape field is built first with a polygon geometry definition carrying pSpatRef, so
        ' the new class is always a polygon class in that spatial reference.
        pFieldEdit.Name = strShapeFieldName
        pFieldEdit.Type = esriFieldType.esriFieldTypeGeometry

        ' gemeotry definition, needed for shape fields
        pGeomDef = New GeometryDef
        pGeomDefEdit = pGeomDef
        With pGeomDefEdit
            .GeometryType = esriGeometryType.esriGeometryPolygon
            .SpatialReference = pSpatRef
        End With
        pFieldEdit.GeometryDef = pGeomDef

        ' 1. add shape field
        pFieldsEdit.AddField(pField)

        ' 2. add basin name
        pField = New Field
        pFieldEdit = pField ' re-set the field to basin name
        With pFieldEdit
            .Length = 30
            .Name = "BasinName"
            .Type = esriFieldType.esriFieldTypeString
        End With
        pFieldsEdit.AddField(pField)

        ' 3. Setup name of output feature class in output folder shapefile

        feat_CreateShapefile = pFWS.CreateFeatureClass(strName, pFields, Nothing, Nothing, _
            esriFeatureType.esriFTSimple, strShapeFieldName, "")

        ' Leaving here keeps a successful call from falling through into the error handler.
        Exit Function

errH:
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "feat_CreateShapefile")

    End Function

    ' strShapeFieldName: eg "Shape"
    ' 2007.07 summit
    Public Function feat_CreateShapefile2(ByRef strFolder As String, _
            ByRef strName As String, ByRef strShapeFieldName As String, _
            ByRef pSpatRef As ISpatialReference) As IFeatureClass

        Dim pWSF As IWorkspaceFactory
        Dim pFWS As IFeatureWorkspace
        Dim pFields As IFields
        Dim pFieldsEdit As IFieldsEdit
        Dim pFieldEdit As IFieldEdit
        Dim pField As IField
        Dim pGeomDef As IGeometryDef
        Dim pGeomDefEdit As IGeometryDefEdit

        ' This follows the same schema steps as feat_CreateShapefile, with three differences. The
        ' class name comes from ws_uniqueFilename, the second field is a 15-character
        ' Enclosed_Area string, and there is no error handler, so failures reach the caller.
        pWSF = New ShapefileWorkspaceFactory
        pFWS = pWSF.OpenFromFile(strFolder, 0)
        pFields = New Fields
        pFieldsEdit = pFields

        pField = New Field

        '1. Add shape

        pFieldEdit = pField
        pFieldEdit.Name = strShapeFieldName
        pFieldEdit.Type = esriFieldType.esriFieldTypeGeometry

        '2. Setup name of output feature class
        Dim strNewName As String = strName
        ' The name returned here, not strName, is passed to CreateFeatureClass, so a caller that
        ' needs the written name must read it from the returned class.
        strNewName = ws_uniqueFilename(strFolder, strNewName)

        ' gemeotry definition, needed for shape fields
        pGeomDef = New GeometryDef
        pGeomDefEdit = pGeomDef
        With pGeomDefEdit
            .GeometryType = esriGeometryType.esriGeometryPolygon
            .SpatialReference = pSpatRef
        End With
        pFieldEdit.GeometryDef = pGeomDef
        pFieldsEdit.AddField(pField)

        'add enclosed area
        pField = New Field

        pFieldEdit = pField ' re-set the field to enclosed area
        With pFieldEdit
            .Length = 15
            .Name = "Enclosed_Area"
            .Type = esriFieldType.esriFieldTypeString
        End With

        pFieldsEdit.AddField(pField)

        feat_CreateShapefile2 = pFWS.CreateFeatureClass(strNewName, pFields, Nothing, Nothing, _
            esriFeatureType.esriFTSimple, strShapeFieldName, "")
    End Function

    '2008.08.12
    Public Function feat_AddPoint(ByRef pFC As IFeatureClass, ByRef pTargetPt As IPoint, ByRef unPrjX As Double, ByRef unPrjY As Double, ByRef strType As String) As Integer
        On Error GoTo errH
        ' The new row gets its object ID before any value is written, which lets PointID copy it
        ' further down.
        Dim pFeat As IFeature = pFC.CreateFeature

        ' FindField returns -1 for a missing field, and writing to index -1 raises an error that
        ' goes to errH. pFC must therefore contain all six fields.
        Dim iFld_X_ID As Integer = pFeat.Fields.FindField("Xpr")
        Dim iFld_Y_ID As Integer = pFeat.Fields.FindField("Ypr")
        Dim iFld_Long_ID As Integer = pFeat.Fields.FindField("long_")
        Dim iFld_Lat_ID As Integer = pFeat.Fields.FindField("lat")
        Dim iFld_Type_ID As Integer = pFeat.Fields.FindField("Type")
        Dim iFld_PointID_ID As Integer = pFeat.Fields.FindField("PointID")
        ' gxerl holds the last step reached and is passed to ErrHandler, so an error report shows
        ' which group of writes was under way.
        gxerl = "1"

        gxerl = "1_1"
        ' The point is written by position, so field 1 of pFC must be its shape field.
        pFeat.Value(1) = pTargetPt
        gxerl = "2"
        ' Projected coordinates come from pTargetPt, while lat receives unPrjY and long_ receives
        ' unPrjX exactly as passed in.
        pFeat.Value(iFld_X_ID) = pTargetPt.X
        pFeat.Value(iFld_Y_ID) = pTargetPt.Y
        pFeat.Value(iFld_Lat_ID) = unPrjY
        pFeat.Value(iFld_Long_ID) = unPrjX
        pFeat.Value(iFld_Type_ID) = strType
        gxerl = "3"
        ' Field 0 is read as the object ID and copied into PointID, so field 0 must be the OID
        ' field.
        pFeat.Value(iFld_PointID_ID) = pFeat.Value(0)
        ' The result is set before Store. If Store fails, this OID is still returned after
        ' ErrHandler runs; if an earlier step fails, the result stays 0.
        feat_AddPoint = pFeat.OID
        gxerl = "4"
        pFeat.Store()
        Exit Function

errH:
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "feat_AddPoint", gxerl)

    End Function

    '2008.08.12
    Public Function feat_AddShapeToFeatureClass(ByRef pGeom As IGeometry, ByRef pFC As IFeatureClass) As IFeature
        ' -------------------------------------------------------------------------------------
        Dim pFeat As IFeature = pFC.CreateFeature
        ' Works like feat_CreateFeature but returns the stored feature, so the caller can read its
        ' OID or set more values.
        pFeat.Shape = pGeom
        pFeat.Store()
        feat_AddShapeToFeatureClass = pFeat

    End Function


    '2008.08.15
    Public Function feat_CreateFeatureClass(ByRef pFeatureWorkspace As IFeatureWorkspace, ByRef className As String, ByRef geomType As esriGeometryType) As IFeatureClass

        ' Create the field collection needed for CreateFeatureclass

        Dim pFieldsEdit As IFieldsEdit = New Fields
        ' Setting FieldCount to 2 creates two empty slots, filled below by index: 0 for the OID
        ' and 1 for the shape.
        pFieldsEdit.FieldCount = 2

        Dim pFieldEdit As IFieldEdit = New Field

        ' Create an OID field, this will also be created by CreateFeatureClass but we will need it for the CreateFeatureclass call
        With pFieldEdit
            .Name = "OID"
            .Type = esriFieldType.esriFieldTypeOID
            .AliasName = "Object ID"
            .IsNullable = False
        End With
        pFieldsEdit.Field(0) = pFieldEdit


        ' Create the geometry definition
        Dim numPts As Integer = 1
        ' AvgNumPoints is a storage hint: 1 for points, 2 for polylines, 4 for polygons. Any other
        ' geometry type keeps the initial 1.
        Select Case geomType
            Case esriGeometryType.esriGeometryPoint
                numPts = 1
            Case esriGeometryType.esriGeometryPolyline
                numPts = 2
            Case esriGeometryType.esriGeometryPolygon
                numPts = 4
        End Select

        Dim pGeomDefEdit As IGeometryDefEdit = New GeometryDef

        With pGeomDefEdit
            .AvgNumPoints = numPts
            .GeometryType = geomType
            ' One spatial index grid of size 100 is set, and with M and Z off the class stores
            ' plain 2D shapes.
            .GridCount = 1
            .GridSize(0) = 100
            .HasM = False
            .HasZ = False
        End With

        ' Create a shape field
        pFieldEdit = New Field
        With pFieldEdit
            .Name = "Shape"
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
            .IsNullable = True
            .Editable = True
            .AliasName = "Shape"
            .GeometryDef = pGeomDefEdit
        End With
        pFieldsEdit.Field(1) = pFieldEdit

        'Create the feature class
        Dim pClassID As IUID = New UID
        ' This class ID makes the rows plain features. The shape field name "Shape" passed next
        ' must match the field built above.
        pClassID.Value = "esriGeoDatabase.Feature"
        feat_CreateFeatureClass = pFeatureWorkspace.CreateFeatureClass(className, pFieldsEdit, pClassID, Nothing, esriFeatureType.esriFTSimple, "Shape", "")

    End Function

    '24.25 2000413121500411
    Public Function CreateFeatureClassDS(ByRef pFDS As IFeatureDataset, ByRef sFCName As String, ByRef ShapeType As esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean) As IFeatureClass

        ' The feature dataset's spatial reference is handed to Table_CreateBasicFields so the new
        ' class matches the dataset it is created in.
        Dim geoDS As IGeoDataset = pFDS
        Dim pFields As IFields = Table_CreateBasicFields(ShapeType, hasM, hasZ, geoDS.SpatialReference)
        Dim pClassID As UID = New UID
        pClassID.Value = "esriGeoDatabase.Feature"

        ' "Shape" is passed as the shape field name, so the fields from Table_CreateBasicFields
        ' must name their geometry field that way.
        CreateFeatureClassDS = pFDS.CreateFeatureClass(sFCName, pFields, pClassID, Nothing, esriFeatureType.esriFTSimple, "Shape", "")

    End Function

    '2008.08.05
    '1100.21 20100903
    '20121110 make last parameter an optional parameter
    'bNewName = false: delete the file from shapefile directory before fc_exportds
    'bNewName = True: provide a new shapefile name to avoid file already exists error.
    Public Function fc_exportds(ByRef pApp As IApplication, ByRef pInputDataset As IDataset, _
                                ByRef sOutPathName As String, ByRef sOutDatasetName As String, _
                                ByRef pInSelset As ISelectionSet, ByRef ProIDType As mxeProgIDType, _
                                Optional ByRef bNewName As Boolean = True) As IFeatureClass
        On Error GoTo Label1

        Dim pFL As IFeatureLayer : Dim pTable As ITable
        Dim pFC As IFeatureClass

        ' Each input kind is reduced to three views of one class: a layer for selecting, a table
        ' for the dataset name, and the class for its fields.
        If TypeOf pInputDataset Is IFeatureLayer Then
            pFL = pInputDataset
            pTable = pFL
            pFC = pFL.FeatureClass
        ElseIf TypeOf pInputDataset Is IFeatureClass Then
            pFC = pInputDataset
            pTable = pFC
            pFL = cvs_fc2fl(pFC)
        ElseIf TypeOf pInputDataset Is IFeatureDataset Then
            Dim pFDS As IFeatureDataset
            pFDS = pInputDataset
            pFC = cvs_fds2fc(pFDS)
            pTable = pFC
            pFL = cvs_fc2fl(pFC)
        ElseIf TypeOf pInputDataset Is ITable Then
            pFC = pInputDataset
            pTable = pFC
            pFL = cvs_fc2fl(pTable)
        End If

        ' When no selection is given, selecting with a Nothing filter selects every feature of the
        ' layer, so the whole class is exported. Because the parameter is ByRef, the caller's
        ' variable also receives this selection set.
        If pInSelset Is Nothing Then
            Dim pFeatSel As IFeatureSelection = pFL
            pFeatSel.SelectFeatures(Nothing, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
            pInSelset = pFeatSel.SelectionSet
        End If

        Dim pDataset As IDataset = pTable
        Dim pInName As IName = pDataset.FullName
        Dim pDSName As IDatasetName = pInName
        Dim pFields As IFields : pFields = pFC.Fields
        Dim pgeoFLDef As IGeometryDef
        Dim ip As Integer
        ' The first geometry field's definition becomes the output geometry definition. If the
        ' class has no geometry field, Nothing is passed to the export.
        For ip = 0 To pFields.FieldCount - 1
            If pFields.Field(ip).Type = esriFieldType.esriFieldTypeGeometry Then
                pgeoFLDef = pFields.Field(ip).GeometryDef
                Exit For
            End If
        Next ip

        Dim pNewName As String

        Dim pFCName As IFeatureClassName = New FeatureClassName
        Dim pFCDsName As IDatasetName = pFCName
        If bNewName = True Then
            pNewName = ws_uniqueFilename(sOutPathName, sOutDatasetName)
        Else
            ws_deletefile(pApp, sOutPathName, sOutDatasetName)
            pNewName = sOutDatasetName
        End If
        ' Whichever branch ran, pNewName is the name the class is written under and later reopened
        ' by.
        pFCDsName.Name = pNewName
        pFCName = pFCDsName

        Dim AccessFile As Boolean
        Dim pWrkspFact As IWorkspaceFactory
        Dim pWorkspace As IWorkspace
        ' The factory is chosen by ProIDType: a personal geodatabase file for Access, a folder for
        ' shapefiles. For any other value the factory stays Nothing, OpenFromFile raises, and
        ' control ends in Label1.
        If ProIDType = mxeProgIDType.mxeProgIDTypeAccess Then
            AccessFile = True
            pWrkspFact = New AccessWorkspaceFactory
        ElseIf ProIDType = mxeProgIDType.mxeProgIDTypeShape Then
            AccessFile = False
            pWrkspFact = New ShapefileWorkspaceFactory
        End If

        pWorkspace = pWrkspFact.OpenFromFile(sOutPathName, 0)
        Dim pWsDataset As IDataset = pWorkspace
        Dim pWrkspName As IWorkspaceName
        pWrkspName = pWsDataset.FullName

        ' The output name needs the workspace's full name object, which is why the workspace is
        ' opened first even though ExportFeatureClass does the writing.
        pFCDsName.WorkspaceName = pWrkspName
        Dim pExOper As IExportOperation = New ExportOperation
        '2012.08.09 add Export option = 0, export all (including InvisibleShape) field
        pExOper.ExportFeatureClass(pDSName, Nothing, pInSelset, pgeoFLDef, pFCName, 0)
        ' The written class is reopened by path and name, so the caller gets the new class as
        ' stored on disk.
        fc_exportds = ws_opendataset(sOutPathName, pNewName)
        Exit Function

Label1:
        ' Errors without a description exit silently and others are shown to the user. In both
        ' cases the function returns Nothing.
        If Err.Description = "" Then
            Exit Function
        Else
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ArcSWAT")
            Exit Function
        End If

    End Function

    '2007.01
    ' sOutPathName, path of the output (note: for old SDS this includesthe filename)
    ' sOutName, name of the feature layer created
    ' bNewOutName, it set to false, delete the sOutName before creating the file. It's very important to set this value to false if pSortQFlt is not empty
    ' SortFields separated by "",
    Public Function feat_ExtractSelectedFeature(ByRef pApp As IApplication, _
                                           ByRef pSrceFL As IFeatureLayer, ByRef pSortQFlt As IQueryFilter, _
                                           ByRef sOutName As String, _
                                           ByRef sSortFieldName As Object, _
                                           ByRef bSortAscending As Boolean, _
                                           ByRef bSortSensitive As Boolean, _
                                           Optional ByRef bCopyContents As Boolean = True, _
                                           Optional ByRef bNewOutName As Object = False) As IFeatureClass

        ' Extract out the only those polygons selected.  Save them to a new feature class.
        ' pSrceFL - source feature layer

        On Error GoTo EndSub

        Dim pInFC As IFeatureClass = pSrceFL.FeatureClass
        Dim pInDS As IDataset = pSrceFL
        Dim pInWS As IFeatureWorkspace = pInDS.Workspace
        ' An empty output name returns Nothing before anything is created or deleted.
        If sOutName = "" Then Exit Function

        Dim pSrceFields As IFields : pSrceFields = pSrceFL.FeatureClass.Fields

        Dim pOutFC As IFeatureClass

        ' When the source class is not inside a feature dataset, the output class goes in the
        ' source workspace; otherwise it goes in the source feature dataset. Both use the source fields.
        If pInFC.FeatureDataset Is Nothing Then
            ' bNewOutName is an Object, so Not acts on its Boolean value. With the default False,
            ' any existing class of that name is removed first.
            If Not bNewOutName Then ' delete existing
                ' An empty workspace path leaves no folder to delete from. Instead the workspace's
                ' feature classes are listed, and the first whose browse name equals sOutName is
                ' deleted.
                If pInDS.Workspace.PathName = "" Then
                    Dim pDS As IDataset : pDS = pSrceFL
                    Dim pEnumDS As IEnumDataset
                    pEnumDS = pDS.Workspace.Datasets(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass)
                    Dim pD As IDataset = pEnumDS.Next
                    Do Until pD Is Nothing
                        If pD.BrowseName = sOutName Then
                            pD.Delete()
                            Exit Do
                        End If
                        pD = pEnumDS.Next
                    Loop
                    pDS = Nothing
                    pEnumDS = Nothing
                    pD = Nothing
                Else
                    ws_deletefile(pApp, pInDS.Workspace.PathName, sOutName)
                End If
            Else ' create a new name
                sOutName = ws_uniqueFilename(pInDS.Workspace.PathName, sOutName)
            End If

            pOutFC = pInWS.CreateFeatureClass(sOutName, pSrceFields, Nothing, Nothing, esriFeatureType.esriFTSimple, pInFC.ShapeFieldName, "")

        Else
            ' Inside a feature dataset nothing is deleted or renamed, so an existing sOutName
            ' there makes CreateFeatureClass fail and jump to EndSub.
            pOutFC = pInFC.FeatureDataset.CreateFeatureClass(sOutName, pSrceFields, Nothing, Nothing, esriFeatureType.esriFTSimple, pInFC.ShapeFieldName, "")
        End If

        ' Sort table
        Dim pTableSort As ITableSort
        ' The sort runs only for a non-empty field name, and it applies pSortQFlt, so the sorted
        ' rows are also the filtered ones.
        If sSortFieldName <> "" Then
            pTableSort = New TableSortClass
            With pTableSort
                .Fields = sSortFieldName
                .Ascending(sSortFieldName) = bSortAscending
                .CaseSensitive(sSortFieldName) = bSortSensitive
            End With
            pTableSort.QueryFilter = pSortQFlt
            pTableSort.Table = pInFC
            pTableSort.Sort(Nothing)
        End If

        ' loop thru the selected features extracting geometry and attribute
        Dim pCursor As IFeatureCursor
        ' Without a sort, the same filter is used in a plain search, and a Nothing filter returns
        ' every feature.
        If pTableSort Is Nothing Then
            pCursor = pInFC.Search(pSortQFlt, False)
        Else
            pCursor = pTableSort.Rows
        End If

        Dim pFSrcefeat As IFeature
        pFSrcefeat = pCursor.NextFeature
        Do Until pFSrcefeat Is Nothing
            Dim pGeom As IGeometry
            pGeom = pFSrcefeat.Shape ' shape of the source file

            ' The source feature serves as the buffer, so feat_InsertFeature copies its shape and
            ' attributes into pOutFC. This works because pOutFC was created with the source
            ' fields.
            Dim pFRsltFBuf As IFeatureBuffer : pFRsltFBuf = pFSrcefeat

            feat_InsertFeature(pFRsltFBuf, pOutFC, pGeom, True)
            ' The buffer is the same object as the source feature, so Store writes the source
            ' feature back to its own class.
            pFSrcefeat = pFRsltFBuf
            pFSrcefeat.Store()

            pFSrcefeat = pCursor.NextFeature
        Loop

        'Clean up
        feat_ExtractSelectedFeature = pOutFC
        pInFC = Nothing
        pInDS = Nothing
        pInWS = Nothing
        pSrceFields = Nothing
        pOutFC = Nothing

        pCursor = Nothing
        pFSrcefeat = Nothing

        GC.Collect()
        Exit Function

EndSub:
        ' Any error ends here with a message and a result of Nothing. A class already created by
        ' this call stays in place.
        MsgBox("An error occurred. Check that the shapefile specified doesn't already exist.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ArcSWAT")

    End Function
    '2007.08.05
    Public Sub feat_sort(ByRef pSrceFL As IFeatureLayer, ByRef pSortQFlt As IQueryFilter, _
                                           ByRef sSortFieldName As Object, _
                                           ByRef bSortAscending As Boolean, _
                                           ByRef bSortSensitive As Boolean)

        Dim pTableSort As ITableSort
        ' Uses the same sort setup as feat_ExtractSelectedFeature: sSortFieldName is both the
        ' field list and the key for its ascending and case-sensitivity settings. The sort object
        ' is local to this sub.
        pTableSort = New TableSortClass
        With pTableSort
            .Fields = sSortFieldName
            .Ascending(sSortFieldName) = bSortAscending
            .CaseSensitive(sSortFieldName) = bSortSensitive
        End With

        pTableSort.QueryFilter = pSortQFlt
        pTableSort.Table = pSrceFL.FeatureClass
        pTableSort.Sort(Nothing)
    End Sub

    '2007.01.05
    Public Function feat_findSamePoint(ByRef pFL As IFeatureLayer, ByRef pSrcePnt As IPoint) As IFeature
        Dim pCursor As IFeatureCursor
        ' Every feature of the layer is scanned in cursor order. ShapeCopy returns a separate
        ' geometry, so the stored shape is never touched.
        pCursor = pFL.Search(Nothing, False)

        Dim pFeat As IFeature
        pFeat = pCursor.NextFeature
        Do Until pFeat Is Nothing
            Dim pPnt As IPoint
            pPnt = pFeat.ShapeCopy
            ' Compare returns 0 when both points have the same coordinates, and the first such
            ' feature ends the scan.
            If pSrcePnt.Compare(pPnt) = 0 Then
                Exit Do
            End If
            pFeat = pCursor.NextFeature
        Loop

        'Clean up
        feat_findSamePoint = pFeat
        ' When no feature matches, the loop ends with pFeat Nothing, so the result is Nothing.
        pCursor = Nothing
        GC.Collect()
    End Function

    ' Clip the feature class using another feature class
    '20120110 to add to ase directory
    Public Function feat_Clip(ByRef pApp As IApplication, _
                             ByRef pInputFeatLayer As IFeatureLayer, _
                             ByRef pMaskFL As IFeatureLayer, _
                             ByRef pathname As String, _
                             ByRef OutName As String) As IFeatureClass

        Dim pBasicGeoproc As IBasicGeoprocessor
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMaskTable As ITable
        Dim pInputTable As ITable
        'Set Output featureclass
        Dim pOutFtrClsName As IFeatureClassName
        Dim pOutDatasetName As IDatasetName
        Dim pOutWorkspaceName As IWorkspaceName
        Dim pInputFeatClass As IFeatureClass


        ' Both layers are used as tables for the clip, and the checks below stop with a message if
        ' either one yields Nothing.
        pInputTable = pInputFeatLayer
        pInputFeatClass = pInputFeatLayer.FeatureClass
        pMaskTable = pMaskFL
        If pInputTable Is Nothing Then
            MsgBox("Table QI failed", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ArcSWAT")
            Exit Function
        End If
        If pMaskTable Is Nothing Then
            MsgBox("Table QI failed", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ArcSWAT")
            Exit Function
        End If

        ' Set the output feature class properties
        pOutFtrClsName = New FeatureClassName
        ' The output takes the input's shape type and is written as a shapefile named OutName in
        ' the folder pathname.
        With pOutFtrClsName
            .FeatureType = esriFeatureType.esriFTSimple
            .ShapeFieldName = "Shape"
            .ShapeType = pInputFeatClass.ShapeType
        End With

        pOutWorkspaceName = New WorkspaceName

        pOutWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapeFileWorkspaceFactory.1"
        pOutWorkspaceName.PathName = pathname
        pOutDatasetName = pOutFtrClsName

        pOutDatasetName.Name = OutName

        pOutDatasetName.WorkspaceName = pOutWorkspaceName

        Dim xytol As Double : xytol = 0
        pBasicGeoproc = New BasicGeoprocessor
        ' Clip cuts the input features by the mask features and returns the new class. Both
        ' selection flags are False, so all features of each layer are used.
        feat_Clip = pBasicGeoproc.Clip(pInputTable, False, pMaskTable, False, xytol, pOutFtrClsName)

    End Function

End Module
