Partial Module mUtil

    Public Function conv_GeoDatasetToRasterDataset(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Geodatabase.IRasterDataset
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IGeoDataset to ESRI.ArcGIS.Geodatabase.IRasterDataset
        '           ESRI.ArcGIS.Geodatabase.IRaster and ESRI.ArcGIS.Carto.IRasterLayer
        'Copy From: UtilESRI
        'Inputs:    pGeoDataset as ESRI.ArcGIS.Geodatabase.IGeoDataset
        'Outputs:   Return ESRI.ArcGIS.Geodatabase.IRasterDataset.
        'Note:      ESRI.ArcGIS.Geodatabase.IGeoDataset is super Interface of
        '           ESRI.ArcGIS.Geodatabase.IRasterDataset, ESRI.ArcGIS.Carto.IRasterLayer,
        '           ESRI.ArcGIS.Carto.IFeatureLayer, ESRI.ArcGIS.Geodatabase.IRaster,
        '           ESRI.ArcGIS.Geodatabase.IFeatureClass
        '**************************************************************************************
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset
        ' An object that supports several of these interfaces takes the first branch that matches,
        ' so IRaster is tried before IRasterLayer and IRasterDataset.
        If TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IRaster Then
            pDataset = conv_RasterToRasterDataset(pGeoDataset)
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Carto.IRasterLayer Then
            pDataset = conv_RasterLayerToRasterDataset(pGeoDataset)
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IRasterDataset Then
            pDataset = pGeoDataset
        Else
            ' For any other type, and for Nothing, the message is shown and the function returns
            ' Nothing.
            MsgBox("This can not be converted to rasterdataset")
        End If
        ' pDataset is still Nothing here when no branch matched.
        conv_GeoDatasetToRasterDataset = pDataset
    End Function

    ''' <summary>
    ''' Unsupported input, including Nothing, shows the message and returns Nothing.
    ''' </summary>
    Public Function conv_GeoDatasetToRasterLayer(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Carto.IRasterLayer
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IGeoDataset to ESRI.ArcGIS.Carto.IRasterLayer
        '           ESRI.ArcGIS.Geodatabase.IRaster and ESRI.Geodatabase.Carto.IRasterLayer
        'Copy From: UtilESRI
        'Inputs:    pGeoDataset as ESRI.ArcGIS.Geodatabase.IGeoDataset
        'Outputs:   Return ESRI.ArcGIS.Carto.IRasterLayer.
        'Note:      ESRI.ArcGIS.Geodatabase.IGeoDataset is super Interface of
        '           ESRI.ArcGIS.Geodatabase.IRasterDataset, ESRI.ArcGIS.Carto.IRasterLayer,
        '           ESRI.ArcGIS.Carto.IFeatureLayer, ESRI.ArcGIS.Geodatabase.IRaster,
        '           ESRI.ArcGIS.Geodatabase.IFeatureClass
        '**************************************************************************************
        If TypeOf pGeoDataset Is ESRI.ArcGIS.Carto.IRasterLayer Then
            conv_GeoDatasetToRasterLayer = pGeoDataset
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IRaster Then
            conv_GeoDatasetToRasterLayer = conv_RasterToRasterLayer(pGeoDataset)
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IRasterDataset Then
            conv_GeoDatasetToRasterLayer = conv_RasterDataToRasterLayer(pGeoDataset)
        Else
            MsgBox("Conversion failed", MsgBoxStyle.Critical)
        End If
    End Function

    ''' <summary>
    ''' Only a feature class or a feature layer is accepted. Anything else, including Nothing, shows
    ''' the message and returns Nothing.
    ''' </summary>
    Public Function conv_GeoDatasetToFeatureClass(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IGeoDataset to ESRI.ArcGIS.Geodatabase.IFeatureClass
        '           ESRI.ArcGIS.Geodatabase.IFeature and ESRI.ArcGIS.Carto.IFeatureLayer
        'Copy From: UtilESRI
        'Inputs:    pGeoDataset as ESRI.ArcGIS.Geodatabase.IGeoDataset
        'Outputs:   Return ESRI.ArcGIS.Geodatabase.IFeatureClass.
        'Note:      ESRI.ArcGIS.Geodatabase.IGeoDataset is super Interface of
        '           ESRI.ArcGIS.Geodatabase.IRasterDataset, ESRI.ArcGIS.Carto.IRasterLayer,
        '           ESRI.ArcGIS.Carto.IFeatureLayer, ESRI.ArcGIS.Geodatabase.IRaster,
        '           ESRI.ArcGIS.Geodatabase.IFeatureClass
        '**************************************************************************************

        If TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            conv_GeoDatasetToFeatureClass = pGeoDataset
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = pGeoDataset
            conv_GeoDatasetToFeatureClass = pFeatureLayer.FeatureClass
        Else
            MsgBox("This is not feature data type")
        End If
    End Function

    ''' <summary>
    ''' Nothing returns Nothing silently. Other unsupported types show a message and also return
    ''' Nothing.
    ''' </summary>
    Public Function conv_GeoDatasetToFeatureLayer(ByRef pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset) As ESRI.ArcGIS.Carto.IFeatureLayer
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IGeoDataset to ESRI.ArcGIS.Carto.IFeatureLayer
        '           ESRI.ArcGIS.Geodatabase.IFeature and ESRI.ArcGIS.Carto.IFeatureLayer
        'Copy From: UtilESRI
        'Inputs:    pGeoDataset as ESRI.ArcGIS.Geodatabase.IGeoDataset
        'Outputs:   Return ESRI.ArcGIS.Carto.IFeatureLayer.
        'Note:      ESRI.ArcGIS.Geodatabase.IGeoDataset is super Interface of
        '           ESRI.ArcGIS.Geodatabase.IRasterDataset, ESRI.ArcGIS.Carto.IRasterLayer,
        '           ESRI.ArcGIS.Carto.IFeatureLayer, ESRI.ArcGIS.Geodatabase.IRaster,
        '           ESRI.ArcGIS.Geodatabase.IFeatureClass
        '**************************************************************************************
        If pGeoDataset Is Nothing Then Exit Function

        If TypeOf pGeoDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            conv_GeoDatasetToFeatureLayer = pGeoDataset
        ElseIf TypeOf pGeoDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            conv_GeoDatasetToFeatureLayer = conv_FeatureClassToFeatureLayer(pGeoDataset)
        Else
            MsgBox("This is not feature data type")
        End If
    End Function

    ''' <summary>
    ''' Only the class at index 0 is returned. Any further classes in the dataset are ignored.
    ''' </summary>
    Public Function conv_FeatureDatasetToFeatureClass(ByRef pFeatureDataset As ESRI.ArcGIS.Geodatabase.IFeatureDataset) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IFeatureDataset to
        '           ESRI.ArcGIS.Geodatabase.IFeatureClass
        '           ESRI.ArcGIS.Geodatabase.IFeature and ESRI.ArcGIS.Carto.IFeatureLayer
        'Copy From: UtilESRI
        'Inputs:    pFeatureDataset as ESRI.ArcGIS.Geodatabase.IFeatureDataset
        'Outputs:   Return ESRI.ArcGIS.Geodatabase.IFeatureClass.
        '**************************************************************************************
        Dim pFeatureClassContainer As ESRI.ArcGIS.Geodatabase.IFeatureClassContainer
        pFeatureClassContainer = pFeatureDataset
        conv_FeatureDatasetToFeatureClass = pFeatureClassContainer.Class(0)
    End Function

    ''' <summary>
    ''' Like conv_FeatureDatasetToFeatureClass, only the first class in the dataset is wrapped in a
    ''' layer.
    ''' </summary>
    Public Function conv_FeatureDatasetToFeatureLayer(ByRef pFeatureDataset As ESRI.ArcGIS.Geodatabase.IFeatureDataset) As ESRI.ArcGIS.Carto.IFeatureLayer
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IfeatureDataset to ESRI.ArcGIS.Carto.IFeatureLayer
        '           ESRI.ArcGIS.Geodatabase.IFeatureClassContainer and ESRI.ArcGIS.Carto.IFeatureLayer
        'Copy From: UtilESRI
        'Inputs:    pFeatureDataset as ESRI.ArcGIS.Geodatabase.IFeatureDataset
        'Outputs:   Return ESRI.ArcGIS.Carto.IFeatureLayer.
        '**************************************************************************************
        Dim pFeatureClassContainer As ESRI.ArcGIS.Geodatabase.IFeatureClassContainer
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        pFeatureClassContainer = pFeatureDataset
        pFeatureClass = pFeatureClassContainer.Class(0)
        conv_FeatureDatasetToFeatureLayer = conv_FeatureClassToFeatureLayer(pFeatureClass)
        ' Clearing the locals does not affect the layer already returned.
        pFeatureClass = Nothing
        pFeatureClassContainer = Nothing
    End Function

    ''' <summary>
    ''' A new layer is built on every call and is not added to any map, so its selection is separate
    ''' from any map layer on the same class.
    ''' </summary>
    Public Function conv_FeatureClassToFeatureLayer(ByRef pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As ESRI.ArcGIS.Carto.IFeatureLayer
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IFeatureClass to ESRI.ArcGIS.Carto.IFeatureLayer
        '           ESRI.ArcGIS.Geodatabase.IFeatureClassContainer and ESRI.ArcGIS.Carto.IFeatureLayer
        'Copy From: CallUtils
        'Inputs:    pFC as ESRI.ArcGIS.Geodatabase.IFeatureClass
        'Outputs:   Return ESRI.ArcGIS.Carto.IFeatureLayer.
        '**************************************************************************************
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        pFeatureLayer = New ESRI.ArcGIS.Carto.FeatureLayer
        pFeatureLayer.FeatureClass = pFC
        conv_FeatureClassToFeatureLayer = pFeatureLayer
        pFeatureLayer = Nothing
    End Function
    ''' <summary>
    ''' The result comes from the feature's owning class, so it is the dataset that class belongs
    ''' to.
    ''' </summary>
    Function conv_FeatureToFeatureDataset(ByRef pInF As ESRI.ArcGIS.Geodatabase.IFeature) As ESRI.ArcGIS.Geodatabase.IFeatureDataset
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IFeature to ESRI.ArcGIS.Geodatabase.IFeatureDataset
        'Copy From: UtilESRI
        'Inputs:    pInF as ESRI.ArcGIS.Geodatabase.IFeature.
        'Outputs:   Return ESRI.ArcGIS.Geodatabase.IFeatureDataset.
        '**************************************************************************************
        Dim pF As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pTableClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        pTableClass = pInF.Class
        pF = pInF
        conv_FeatureToFeatureDataset = pTableClass.FeatureDataset
    End Function
    ''' <summary>
    ''' Nothing returns Nothing without a message. A type that matches no branch shows a message and
    ''' returns Nothing.
    ''' </summary>
    Public Function conv_DatasetToFeatureLayer(ByRef pInDataset As ESRI.ArcGIS.Geodatabase.IDataset) As ESRI.ArcGIS.Carto.IFeatureLayer
        '**************************************************************************************
        'Purpose:   Convert ESRI.ArcGIS.Geodatabase.IDataset to ESRI.ArcGIS.Carto.IFeatureLayer
        'Copy From: UtilESRI
        'Inputs:    pInDataset as ESRI.ArcGIS.Geodatabase.IDataset
        'Outputs:   Return ESRI.ArcGIS.Carto.IFeatureLayer
        'Note:      ESRI.ArcGIS.Geodatabase.IDataset is super Interface of ESRI.ArcGIS.Geodatabase.IFeatureClass,ITable and Ifeaturelayer
        '**************************************************************************************

        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer
        If pInDataset Is Nothing Then
            conv_DatasetToFeatureLayer = Nothing
            Exit Function
        End If

        ' Branch order matters: a layer is used as it is before the class and table checks are
        ' tried.
        If TypeOf pInDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            pFL = pInDataset
        ElseIf TypeOf pInDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            pFC = pInDataset
            pFL = conv_FeatureClassToFeatureLayer(pFC)
        ElseIf TypeOf pInDataset Is ESRI.ArcGIS.Geodatabase.ITable AndAlso TypeOf pInDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            pFC = pInDataset
            pFL = conv_FeatureClassToFeatureLayer(pFC)
        Else
            MsgBox("Dataset is not feature data")
            Exit Function
        End If

        conv_DatasetToFeatureLayer = pFL

        pFC = Nothing
        pFL = Nothing

    End Function
    ''' <summary>
    ''' pTargetGeom is used only when bCopyContent is False. Each call opens a new insert cursor on
    ''' pTargetFC.
    ''' </summary>
    Public Sub Feature_InsertFeature(ByRef pSrcFBuf As ESRI.ArcGIS.Geodatabase.IFeatureBuffer, ByRef pTargetFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef pTargetGeom As ESRI.ArcGIS.Geometry.IGeometry, ByRef bCopyContent As Boolean)
        '**************************************************************************************
        'Purpose:   Insert feature into featureclass.
        'Copy From: UtilESRI
        'Inputs:    pSrcFBuf as ESRI.ArcGIS.Geodatabase.IFeatureBuffer,
        '           pTargetFC as ESRI.ArcGIS.Geodatabase.IFeatureClass,
        '           pTargetGeom as IGeometry and
        '           bCopyContent as Boolean.
        'Outputs:   No output.
        'Note:      If you need to set the fields values for feature, you can use
        '           ESRI.ArcGIS.Geodatabase.IFeatureBuffer.
        '**************************************************************************************

        Dim pTargetFBuf As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
        Dim pTargetFCurs As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        pTargetFCurs = pTargetFC.Insert(True)
        If bCopyContent Then
            ' The source buffer is inserted as it is. Its attribute values go with it, and
            ' pTargetGeom is ignored in this mode.
            pTargetFBuf = pSrcFBuf
            pTargetFBuf.Shape = pSrcFBuf.Shape
        Else
            ' A fresh buffer holds only the given geometry. All other fields keep the values the
            ' buffer starts with.
            pTargetFBuf = pTargetFC.CreateFeatureBuffer
            pTargetFBuf.Shape = pTargetGeom
        End If
        pTargetFCurs.InsertFeature(pTargetFBuf)
        pTargetFCurs.Flush()
        If System.Runtime.InteropServices.Marshal.IsComObject(pTargetFCurs) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pTargetFCurs)
    End Sub
    ''' <summary>
    ''' Store writes the new feature immediately. The class must accept the given geometry type.
    ''' </summary>
    Private Sub Feature_CreateFeature(ByRef pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef pGeometry As ESRI.ArcGIS.Geometry.IGeometry)
        'Purpose:   to add new feature
        'Copy From: UtilESRI
        'Inputs:    pFeatureClass,pGeometry
        'Note:      You use this method to create new geometry and add new feature, don't use it to select geometry and feature from exist featureclass
        '**************************************************************************************
        Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
        pFeature = pFeatureClass.CreateFeature
        pFeature.Shape = pGeometry
        pFeature.Store()
    End Sub
    ''' <summary>
    ''' This always creates a polygon shapefile named strName in strFolder. It has the given shape
    ''' field plus one text field, MiscText.
    ''' </summary>
    Public Function feature_CreateShapefile(ByRef strFolder As String, _
                                            ByRef strName As String, _
                                            ByRef strShapeFieldName As String, _
                                            ByRef pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        'Purpose:   Exports a simple Polygon shapefile
        'Inputs:    strFolder, strName, strShapeFildName, pSpatRef
        'Outputs:   feature_CreateShapefile
        '**************************************************************************************

        'create open a shapefile
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        Dim pFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pWorkspaceFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
        Dim pGeometryDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
        Dim pGeometryDefEdit As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit

        pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
        ' The second argument is the parent window handle, 0 for none.
        pFeatureWorkspace = pWorkspaceFactory.OpenFromFile(strFolder, 0)
        'now add the fields
        pFields = New ESRI.ArcGIS.Geodatabase.Fields
        pFieldsEdit = pFields 'Explicit Cast
        '    so now add required geometry field. this includes things like the
        '    geometry type and projections.
        'create the geometry def object
        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField 'Explicit Cast
        pFieldEdit.Name = strShapeFieldName
        pFieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
        pGeometryDef = New ESRI.ArcGIS.Geodatabase.GeometryDef
        pGeometryDefEdit = pGeometryDef 'Explicit Cast
        With pGeometryDefEdit
            'note that this determines whether the output will be a polygon
            'line or point feature class.
            .GeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
            ' The caller's spatial reference becomes the coordinate system of the new geometry
            ' field.
            .SpatialReference = pSpatRef
        End With
        'the esriFieldTypeGeometry field must have the geometry definition
        pFieldEdit.GeometryDef = pGeometryDef
        pFieldsEdit.AddField(pField)
        'now add a misc attribute...just so that the table is not just empty
        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField 'Explicit Cast
        With pFieldEdit
            ' MiscText holds at most 30 characters.
            .Length = 30
            .Name = "MiscText"
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
        End With
        pFieldsEdit.AddField(pField)
        'create the class...it automatically gets opened
        pFeatureClass = pFeatureWorkspace.CreateFeatureClass(strName, pFields, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, strShapeFieldName, "")
        'may want to add it to the map...leave this to the client program
        feature_CreateShapefile = pFeatureClass

    End Function
    ''' <summary>
    ''' The class must already hold at least one point feature to use as a template. If it is empty,
    ''' NextFeature gives Nothing and reading its Shape fails. Example: Feature_AddPoint(pFC, 120.5,
    ''' 35.2) adds a point at those coordinates in the template's spatial reference.
    ''' </summary>
    Public Sub Feature_AddPoint(ByRef pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef X As Double, ByRef Y As Double)
        '**************************************************************************************
        'Purpose:   Add a point in point feauture class
        'Copy From: www.arcscripts.com
        'Input:     pFC, X , Y coordinator of point
        'Out:       no output
        'Note:
        '       1. the reason of use PClone to clone pPoint is Pshape will inherit the space reference of pPoint
        'Example:
        '       call Feature_AddPoint(pMyFC, 120.12234234, 35.2342)

        Dim pFeatureCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
        ' Recycling is False, so the feature returned here stays valid and is not reused by the
        ' cursor.
        pFeatureCursor = pFC.Search(Nothing, False)
        pFeature = pFeatureCursor.NextFeature
        If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeatureCursor)
        Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim PShape As ESRI.ArcGIS.Geometry.IGeometry
        pPoint = pFeature.Shape
        Dim PClone As ESRI.ArcGIS.esriSystem.IClone
        PClone = pPoint
        ' The clone is needed because setting X and Y on the original point would change the
        ' geometry of the feature read above. The copy keeps the template's spatial reference and
        ' other settings, so X and Y are taken in that spatial reference and are not projected.
        pPoint = PClone.Clone
        pPoint.X = X
        pPoint.Y = Y
        PShape = pPoint
        Feature_AddShapeToFeatureClass(PShape, pFC)
    End Sub
    ''' <summary>
    ''' The feature is stored at once, so no separate save step is needed for it to reach the class.
    ''' </summary>
    Public Sub Feature_AddShapeToFeatureClass(ByRef pGeom As ESRI.ArcGIS.Geometry.IGeometry, ByRef pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass)
        'Purpose:   Create a feature in a DEFINED featureClass with a given geometry
        'Copy From: UtilESRI
        'Inputs:    pGeom$ the geometry of the feature
        '           pFC     the Feature Calss
        'Outputs:   None
        '**************************************************************************************

        Dim pF As ESRI.ArcGIS.Geodatabase.IFeature

        '   Create a feature in the output FeatureClass
        pF = pFC.CreateFeature
        pF.Shape = pGeom
        pF.Store()

        pF = Nothing
    End Sub
    '*************************************************************
    ' Creates a new feature class
    ' Adds two fields: an OID field, and a geometry
    ' with a grid size (if grid count > 1, set size > 0).
    '*************************************************************


    Public Function Feature_CreateFeatureClass(ByRef pFeatureWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, ByRef className As String, ByRef geomType As ESRI.ArcGIS.Geometry.esriGeometryType) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        ' Purpose:   Creates a new feature class in the workspace for a given type of geometry.
        'Copy From: UtilESRI
        'Inputs:    className$
        '           geomType$ the type of geometry
        'Return:    Feature_CreateFeatureClass, FeatureClass
        '**************************************************************************************
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        pFields = New ESRI.ArcGIS.Geodatabase.Fields
        pFieldsEdit = pFields
        ' FieldCount reserves exactly two slots, filled by index at 0 and 1. Adding a field means
        ' raising this count first.
        pFieldsEdit.FieldCount = 2
        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        pField = New ESRI.ArcGIS.Geodatabase.Field
        Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
        pFieldEdit = pField
        pFieldEdit.Name = "OID"
        pFieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
        pFieldEdit.AliasName = "Object ID"
        pFieldEdit.IsNullable = False
        pFieldsEdit.Field(0) = pField

        Dim Count As Integer
        ' AvgNumPoints is a size hint: 1 for points, 2 for polylines, 4 for polygons. Any other
        ' geometry type keeps 1, so a multipoint class gets 1.
        Count = 1       'If Point
        If geomType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then Count = 2
        If geomType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then Count = 4
        Dim pGeometryDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
        pGeometryDef = New ESRI.ArcGIS.Geodatabase.GeometryDef
        Dim pGeometryDefEdit As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit
        pGeometryDefEdit = pGeometryDef
        pGeometryDefEdit.AvgNumPoints = Count
        pGeometryDefEdit.GeometryType = geomType
        pGeometryDefEdit.GridCount = 1
        ' A single grid level is used, so only index 0 is set.
        pGeometryDefEdit.GridSize(0) = 100
        pGeometryDefEdit.HasM = False
        pGeometryDefEdit.HasZ = False

        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField

        pFieldEdit.Name = "Shape"
        pFieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
        pFieldEdit.IsNullable = True
        pFieldEdit.Editable = True
        pFieldEdit.AliasName = "Shape"
        pFieldEdit.GeometryDef = pGeometryDef
        pFieldsEdit.Field(1) = pField

        Dim clsid As ESRI.ArcGIS.esriSystem.IUID
        clsid = New ESRI.ArcGIS.esriSystem.UID
        clsid.Value = "esriGeoDatabase.Feature"

        ' The shape field name passed here must match the "Shape" field named above, or the class
        ' has no valid geometry field.
        Return pFeatureWorkspace.CreateFeatureClass(className, pFields, clsid, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    '*************************************************************
    ' Creates a new feature class
    ' Adds two fields: an OID field, and a geometry
    ' with a grid size (if grid count > 1, set size > 0).
    '*************************************************************
    Public Function CreateFeatureClassDS(ByRef pFDS As ESRI.ArcGIS.Geodatabase.IFeatureDataset,
                                         ByRef sFCName As String, ByRef ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        ' The new class takes its spatial reference from the feature dataset, so its geometry
        ' matches the dataset's coordinate system.
        Dim pGeoDS As ESRI.ArcGIS.Geodatabase.IGeoDataset = pFDS
        Dim pSpRef As ESRI.ArcGIS.Geometry.ISpatialReference = pGeoDS.SpatialReference
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = Table_CreateBasicFields(ShapeType, hasM, hasZ, pSpRef)
        Dim clsid As ESRI.ArcGIS.esriSystem.IUID
        clsid = New ESRI.ArcGIS.esriSystem.UID
        clsid.Value = "esriGeoDatabase.Feature"
        ' The "Shape" argument must match the geometry field name built by
        ' Table_CreateBasicFields.
        Return pFDS.CreateFeatureClass(sFCName, pFields, clsid, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    ''' <summary>
    ''' Export the dataset to the specified type of the workspace (shape or M$ ACCESS .mdb)
    ''' </summary>
    ''' <param name="pApp">Parent Application</param>
    ''' <param name="pInputDataset"></param>
    ''' <param name="sOutPathName">The full path name for the workspace</param>
    ''' <param name="sOutDatasetName">The file name ,if the bNewName is false,the existed file name will be used.</param>
    ''' <param name="pSelset">Optional Selection Set</param>
    ''' <param name="ProIDType">the type of the workspace needed to output</param>
    ''' <param name="bNewName">Optional. If the bNewName is false,the existed file name will be used.</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' The dataset can be named same as the input dataset name and as same as the dataset has been delete if 
    ''' it had existed under workspace.
    ''' </remarks>
    Public Function Feature_ExportDataset(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pInputDataset As ESRI.ArcGIS.Geodatabase.IDataset, ByRef sOutPathName As String, ByRef sOutDatasetName As String, ByRef pSelset As ESRI.ArcGIS.Geodatabase.ISelectionSet, ByRef ProIDType As mCommon.mshWS_PROGIDTYPE, Optional ByRef bNewName As Boolean = True) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        '**************************************************************************************
        'Purpose:       To export dataset to the specified dataset of the workspace workspace
        'Copy From:     UtilESRI
        'Inputs:        pApp                    Parent Application
        '               pInputDataset           Dataset variable
        '               sOutPathName            String type, The path name of the output datagbase, as 'C:\Temp"
        '               sOutDatasetName         String type, the name of output dataset, as "MyShp.shp"
        '               pSelset                 If pSelset is nothing or equal Nothing(default)
        '                                       then all features in dataset will be output, if
        '                                       pSelset is not nothing that features contained in pSelset will be output
        '               ProIDType               The type of new workspace
        '               bNewName                Optional. Default=true,if it is true, find out a unique name from the
        '                                       workspace, else, use the same name as the input dataset name.
        'Returns:       Return ESRI.ArcGIS.Geodatabase.IFeatureClass type.
        'Notes:         PrgID of shape file filter is "esritDataSourcesFile.ShapefileWorkspaceFactory.1"
        '               PrgId of personal geodatabase filtre is "esriDataSourcesGDB.AccessWorkspaceFactory.1"
        '**************************************************************************************

        On Error GoTo eHandle

        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim iGeoFieldIndex As Integer
        Dim pGeoDef As ESRI.ArcGIS.Geodatabase.IGeometryDef

        ' Branch order matters: a layer is checked before a class, and an IFeatureDataset
        ' contributes only its first class. If no branch matches, pFeatureLayer is Nothing, and
        ' the select-all step below raises an error that goes to eHandle.
        If TypeOf pInputDataset Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            pFeatureLayer = pInputDataset
            pTable = pInputDataset
            pFeatureClass = pFeatureLayer.FeatureClass
        ElseIf TypeOf pInputDataset Is ESRI.ArcGIS.Geodatabase.IFeatureClass Then
            pFeatureClass = pInputDataset
            pTable = pFeatureClass
            pFeatureLayer = conv_FeatureClassToFeatureLayer(pFeatureClass)
        ElseIf TypeOf pInputDataset Is ESRI.ArcGIS.Geodatabase.IFeatureDataset Then
            Dim pFDS As ESRI.ArcGIS.Geodatabase.IFeatureDataset = pInputDataset
            pFeatureClass = conv_FeatureDatasetToFeatureClass(pFDS)
            pTable = pFeatureClass
            pFeatureLayer = conv_FeatureClassToFeatureLayer(pFeatureClass)
        ElseIf TypeOf pInputDataset Is ESRI.ArcGIS.Geodatabase.ITable Then
            pFeatureClass = pInputDataset
            pTable = pFeatureClass
            pFeatureLayer = conv_FeatureClassToFeatureLayer(pTable)
        End If

        'Default select all features in dataset
        If pSelset Is Nothing Then
            Dim pFeatureSel As ESRI.ArcGIS.Carto.IFeatureSelection
            pFeatureSel = pFeatureLayer
            ' When a layer is passed in, this replaces that layer's current selection with all of
            ' its features. A class or dataset input gets a fresh layer, so only that new layer's
            ' selection changes.
            pFeatureSel.SelectFeatures(Nothing, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
            ' pSelset is ByRef, so a caller that passed Nothing gets back the select-all set built
            ' here, not Nothing.
            pSelset = pFeatureSel.SelectionSet
        End If

        Dim pDS As ESRI.ArcGIS.Geodatabase.IDataset
        pDS = pTable
        Dim pDSN As ESRI.ArcGIS.esriSystem.IName
        pDSN = pDS.FullName
        Dim pInputDatasetName As ESRI.ArcGIS.Geodatabase.IDatasetName
        pInputDatasetName = pDSN


        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        pFields = pFeatureClass.Fields
        Dim idx As Integer
        ' Only the first geometry field is used. If the class has none, pGeoDef stays Nothing.
        For idx = 0 To pFields.FieldCount - 1
            If pFields.Field(idx).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then
                pGeoDef = pFields.Field(idx).GeometryDef
                Exit For
            End If
        Next
        Dim pExportOp As ESRI.ArcGIS.GeoDatabaseUI.IExportOperation
        pExportOp = New ESRI.ArcGIS.GeoDatabaseUI.ExportOperation
        Dim pOutDatasetName As ESRI.ArcGIS.Geodatabase.IFeatureClassName
        pOutDatasetName = New ESRI.ArcGIS.Geodatabase.FeatureClassName
        Dim pOutputDatasetName As ESRI.ArcGIS.Geodatabase.IDatasetName
        pOutputDatasetName = pOutDatasetName

        Dim pWorkspaceName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
        pWorkspaceName = New ESRI.ArcGIS.Geodatabase.WorkspaceName
        Dim pPropertySet As ESRI.ArcGIS.esriSystem.IPropertySet
        pPropertySet = New ESRI.ArcGIS.esriSystem.PropertySet
        ' The same DATABASE property carries the output path for both workspace types: a folder
        ' for shapefiles or a .mdb file for a personal geodatabase.
        pPropertySet.SetProperty("DATABASE", sOutPathName)
        pWorkspaceName.ConnectionProperties = pPropertySet

        Dim bGP As Boolean

        If ProIDType = mCommon.mshWS_PROGIDTYPE.eAccessworkspacefactory Then
            pWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
            bGP = True
        ElseIf ProIDType = mCommon.mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory Then
            pWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesFile.shapefileWorkspaceFactory"
            bGP = False
        End If
        pOutputDatasetName.WorkspaceName = pWorkspaceName

        Dim outDsName As String
        Dim pDst As ESRI.ArcGIS.Geodatabase.IWorkspace
        ' With bNewName True, a name not yet used in sOutPathName is derived from sOutDatasetName.
        ' Otherwise sOutDatasetName is used as given.
        If bNewName = True Then
            If ProIDType = mCommon.mshWS_PROGIDTYPE.eAccessworkspacefactory Then
                pDst = WS_setWorkspace(sOutPathName, mCommon.mshDATATYPE_WORKSPACE.eSDE_mshDATATYPE_WORKSPACE)
            ElseIf ProIDType = mCommon.mshWS_PROGIDTYPE.eShapeFileWorkspaceFactory Then
                pDst = WS_setWorkspace(sOutPathName, mCommon.mshDATATYPE_WORKSPACE.eSHAPE_mshDATATYPE_WORKSPACE)
            End If
            outDsName = WS_GetUniqueFileName(sOutPathName, sOutDatasetName, "")
            pDst = Nothing
        Else
            outDsName = sOutDatasetName
        End If

        pOutputDatasetName.Name = outDsName

        ' Only features in pSelset are exported, using the geometry definition of the first
        ' geometry field found. The last argument is the parent window handle, 0 for none.
        pExportOp.ExportFeatureClass(pInputDatasetName, Nothing, pSelset, pGeoDef, pOutDatasetName, 0)
        ' Returning here keeps a successful run from falling into the error handler. The output is
        ' reopened by the name that was actually used.
        Return WS_OpenDataset(sOutPathName, outDsName)
' Any failure from the On Error line onward jumps here. An error with an empty description exits
' without a message. Either way the function returns Nothing.
eHandle:
        If Err.Description = "" Then
            Exit Function
        Else
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Error")
            Exit Function
        End If
    End Function
    Public Function Feature_ExtractSelectedFeature(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
                                                   ByRef pSrceFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
                                                   ByRef pSortQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter, _
                                                   ByRef sOutName As String, _
                                                   ByRef sSortFieldName As Object, _
                                                   ByRef bSortAscending As Boolean, _
                                                   ByRef bSortSensitive As Boolean, _
                                                   Optional ByRef bCopyContents As Boolean = True, _
                                                   Optional ByRef bNewOutName As Object = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        '**************************************************************************************
        'Purpose:   extract features selected from input featureclass to a new featureclass
        '           if bnewtname true,sOutName will strip out string after last .
        '           if bnewName false,sOutname will deleted if the featureclass exist and the created featureclass has no extend of sOutname.
        'Copy From: UtilESRI
        'Inputs:    pApp,pScrceFL as ESRI.ArcGIS.Carto.IFeatureLayer,
        '           sOutname as String, sSortFieldName,bSortAscending,
        '           bSortSensitive as Boolean, bCopyContents as Boolean,
        '           bNewOutname as Boolean.
        'Outputs:   Feature_ExtractSelectedFeature as ESRI.ArcGIS.Geodatabase.IFeatureClass.
        '**************************************************************************************
        On Error GoTo eHandle

        Dim pSrceFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass = pSrceFL.FeatureClass
        Dim pDSrceFF As ESRI.ArcGIS.Geodatabase.IDataset = pSrceFL
        ' The output class is created in the same workspace as the source layer.
        Dim pWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = pDSrceFF.Workspace
        Dim pNewFC As ESRI.ArcGIS.Geodatabase.IFeatureClass

        ' An empty output name returns Nothing without a message. The source layer has already
        ' been read by this point, so a Nothing layer fails earlier and reaches eHandle.
        If sOutName = "" Then Exit Function
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        pFields = pSrceFL.FeatureClass.Fields

        If pSrceFeatCls.FeatureDataset Is Nothing Then
            '   If it is a standalone FeatureClass
            If Not bNewOutName Then
                ' A workspace with an empty PathName cannot be cleared by deleting files. The
                ' existing output is found among its feature classes and deleted, so that
                ' CreateFeatureClass below does not collide with it. Only the first class whose
                ' BrowseName equals sOutName is removed.
                If pDSrceFF.Workspace.PathName = "" Then
                    Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset
                    pDataset = pSrceFL
                    Dim pDatasetNames As ESRI.ArcGIS.Geodatabase.IEnumDataset
                    pDatasetNames = pDataset.Workspace.Datasets(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass)
                    Dim pDatasetName As ESRI.ArcGIS.Geodatabase.IDataset

                    pDatasetName = pDatasetNames.Next
                    Do Until pDatasetName Is Nothing
                        If pDatasetName.BrowseName = sOutName Then
                            pDatasetName.Delete()
                            Exit Do
                        End If
                        pDatasetName = pDatasetNames.Next
                    Loop
                    pDataset = Nothing
                    pDatasetNames = Nothing
                    pDatasetName = Nothing
                Else
                    ' For a file-based workspace, the existing output is removed by name from the
                    ' source workspace path before it is created again.
                    WS_DeleteFile(pApp, pDSrceFF.Workspace.PathName, sOutName, Nothing)
                End If

            Else
                ' The unique name is derived in the source workspace's folder, because the output
                ' is always written to the source's workspace.
                sOutName = WS_GetUniqueFileName(pDSrceFF.Workspace.PathName, sOutName, "")
            End If
            ' The output copies the source's field set and shape field name, so features inserted
            ' whole below match its schema.
            pNewFC = pWS.CreateFeatureClass(sOutName, pFields, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, pSrceFeatCls.ShapeFieldName, "")
        Else
            pNewFC = pSrceFeatCls.FeatureDataset.CreateFeatureClass(sOutName, pFields, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, pSrceFeatCls.ShapeFieldName, "")
        End If

        Dim pTableSort As ESRI.ArcGIS.Geodatabase.ITableSort
        ' Sorting is set up only when a sort field name is given.
        If sSortFieldName <> "" Then
            pTableSort = New ESRI.ArcGIS.Geodatabase.TableSort
            With pTableSort
                ' sSortFieldName is used both as the field list and as the key for Ascending and
                ' CaseSensitive, so it has to name a single field.
                .Fields = sSortFieldName
                .Ascending(sSortFieldName) = bSortAscending
                .CaseSensitive(sSortFieldName) = bSortSensitive
            End With
            'use the query filter if only sorting one source
            pTableSort.QueryFilter = pSortQFlt
            ' The query filter limits which source rows are sorted and copied.
            pTableSort.Table = pSrceFeatCls
            pTableSort.Sort(Nothing)
        End If

        Dim pFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        If pTableSort Is Nothing Then
            pFCursor = pSrceFeatCls.Search(pSortQFlt, False)
        Else
            pFCursor = pTableSort.Rows
        End If

        Dim pNextFeat As ESRI.ArcGIS.Geodatabase.IFeature
        pNextFeat = pFCursor.NextFeature

        Do Until pNextFeat Is Nothing
            Dim pNewGeom As ESRI.ArcGIS.Geometry.IGeometry
            pNewGeom = pNextFeat.Shape

            ' With bCopyContent True the source feature itself is inserted, so every attribute is
            ' copied and pNewGeom is not used. Each call opens its own insert cursor on the
            ' target.
            Call Feature_InsertFeature(pNextFeat, pNewFC, pNewGeom, True)

            pNextFeat.Store()
            pNextFeat = pFCursor.NextFeature

        Loop

        ' The result is assigned before the locals are cleared, so setting pNewFC to Nothing below
        ' does not change the returned class.
        Feature_ExtractSelectedFeature = pNewFC
        pDSrceFF = Nothing
        pNextFeat = Nothing
        pSrceFeatCls = Nothing
        pFCursor = Nothing
        pWS = Nothing
        pFields = Nothing
        pNewFC = Nothing
        Exit Function
' Every failure shows the same message and leaves the result as Nothing unless it was already set.
eHandle:
        MsgBox("An error occurred. Check that the shapefile specified doesn't already exist.")
        Exit Function

    End Function

End Module
