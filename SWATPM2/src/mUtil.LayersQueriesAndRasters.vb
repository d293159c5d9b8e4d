Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CartoUI

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster 'Different with ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry


Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.GeoDatabaseUI


Partial Module mUtil

#Region "CORE FUNCTIONS"

    
    '''<summary>
    ''' returns the layer connected to the Dataset
    ''' </summary>
    ''' <param name="pApp">  (IApplication) : MapDocument\Map\Layers</param>
    ''' <param name="WorkspaceName">  (String) : full path to workspace db</param>
    ''' <param name="DatasetName">  (String) : short name of dataset(e.g. "StreamNet")</param>
    ''' <returns>  (ILayer) : </returns>
    ''' <remarks></remarks>
    Public Function Layer_FindLayerByDataset(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef WorkspaceName As String, ByRef DatasetName As String) As ESRI.ArcGIS.Carto.ILayer
        On Error GoTo ErrHandler
        Dim idx As Short
        Dim pIDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
        Dim pRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer

        pDocument = pApp.Document
        pMap = pDocument.FocusMap


        With pMap
            For idx = 0 To .LayerCount - 1
                If TypeOf .Layer(idx) Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                    pFeatLayer = .Layer(idx)
                    pIDataset = pFeatLayer.FeatureClass
                    pLayer = pFeatLayer
                ElseIf TypeOf .Layer(idx) Is ESRI.ArcGIS.Carto.IRasterLayer Then
                    pRasterLayer = .Layer(idx)
                    pIDataset = pRasterLayer
                    pLayer = pRasterLayer
                Else
                    Continue For
                End If

                ' Workspace paths are compared case-insensitively, and a stored path with one
                ' trailing backslash still matches a WorkspaceName given without it.
                If UCase(pIDataset.Workspace.PathName) = UCase(WorkspaceName) Or _
                   UCase(pIDataset.Workspace.PathName) = UCase(WorkspaceName) & "\" Then
                    'short name e.g "StreamNet"
                    If UCase(pIDataset.Name) = UCase(DatasetName) Then
                        Layer_FindLayerByDataset = pLayer
                        ' The first matching layer in map order wins; with no match the function
                        ' returns Nothing.
                        Exit For
                    End If
                ElseIf pIDataset.Workspace.PathName = "" Then
                End If
            Next idx
        End With 'pMap
        Exit Function
ErrHandler:
        ' Unlike the other routines here, errors are rethrown to the caller with the original
        ' number and source, the description kept after the routine name.
        Err.Raise(Err.Number, Err.Source, "Error in routine: FindFeatureLayerByDS" & vbNewLine & Err.Description)
    End Function
    
    '''<summary>
    ''' Delete the layer from map
    ''' </summary>
    ''' <param name="pApp">  (IApplication) : </param>
    ''' <param name="pLayer">  (ILayer) : </param>
    ''' <returns>  (boolean) : </returns>
    ''' <remarks></remarks>
    Public Function Layer_delete(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pLayer As ESRI.ArcGIS.Carto.ILayer) As Boolean
        Dim i As Integer
        Dim pDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pDocument = pApp.Document
        pMap = pDocument.FocusMap

        If pLayer Is Nothing Then
            Layer_delete = False
            Exit Function
        End If
        'Find the layer
        i = Layer_Find(pMap, pLayer.Name)
        If (i = -1) Then
            Layer_delete = False
            Exit Function
        End If

        pMap.DeleteLayer(pLayer)
        ' Success is judged by searching for the name again, so if another layer with the same
        ' name remains, the result stays False even though pLayer was removed.
        i = Layer_Find(pMap, pLayer.Name)
        If (i = -1) Then
            Layer_delete = True
        End If
        pDocument = Nothing
        pMap = Nothing
    End Function

    '''<summary>
    ''' Delete the layer from map
    ''' </summary>
    ''' <param name="pApp">  (IApplication) : </param>
    ''' <param name="sName">  (String) : </param>
    ''' <returns>  (boolean) : </returns>
    ''' <remarks></remarks>
    Public Function Layer_delete1(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef sName As String) As Boolean
        Dim i As Integer
        Dim pDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pDocument = pApp.Document
        pMap = pDocument.FocusMap
        i = Layer_Find(pMap, sName)
        If (i = -1) Then
            Layer_delete1 = False
        Else
            ' Only the layer at the index Layer_Find returned is removed; other layers sharing the
            ' name stay in the map.
            pMap.DeleteLayer(pMap.Layer(i))
            Layer_delete1 = True
            pDocument = Nothing
            pMap = Nothing
        End If
    End Function

    
    '''<summary>
    ''' Find the feature layer in mao by passing shape type
    ''' </summary>
    ''' <param name="Map">  (IMap) : </param>
    ''' <param name="eSel">  (esriShapeType) : </param>
    ''' <returns>  (IArray) : </returns>
    ''' <remarks>This is used to change geom type</remarks>
    Public Function Layer_FindFeatureLayers(ByRef Map As ESRI.ArcGIS.Carto.IMap, ByRef eSel As ESRI.ArcGIS.Geometry.esriShapeType) As ESRI.ArcGIS.esriSystem.IArray
        On Error GoTo ErrHandler
        'Finds all the feature layers on a specific map corresponding to a shape type
        'list can be set to the combo box
        Dim i As Integer
        Dim pLayer  As ESRI.ArcGIS.Carto.ILayer
        Dim pFeatLayer  As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim argArray  As ESRI.ArcGIS.esriSystem.IArray
        Dim pGeoFClass  As ESRI.ArcGIS.Geodatabase.IGeoFeatureClass
        Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass

        argArray = New ESRI.ArcGIS.esriSystem.Array
        ' A missing map gives Nothing, not an empty array.
        If Map Is Nothing Then
            MsgBox("map is nothing")
            Exit Function
        End If

        ' Only the map's top-level layers are visited; a group layer is not an IFeatureLayer, so
        ' layers inside it are never listed.
        For i = 0 To Map.LayerCount - 1
            If TypeOf Map.Layer(i) Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                pFeatLayer  = Map.Layer(i)
                pFeatCls = pFeatLayer.FeatureClass
                If (pFeatCls.ShapeType = Layer_ShapeToGeometryType(eSel)) Then argArray.Add(pFeatLayer)
            End If
        Next i
        Layer_FindFeatureLayers = argArray
        Exit Function

ErrHandler:
        ' On any failure the partial list is discarded and the function returns Nothing after the
        ' message.
        MsgBox("Unable to process command - FindFeatureLayers.")
    End Function

    '''<summary>
    ''' Delete the feature layers from map  by passing shape type
    ''' </summary>
    ''' <param name="pMap">  (IMap) : </param>
    ''' <param name="eSel">  (esriShapeType) : </param>
    ''' <remarks></remarks>
    Public Sub Layer_DeleteFeatureLayers(ByRef pMap As ESRI.ArcGIS.Carto.IMap, ByRef eSel As ESRI.ArcGIS.Geometry.esriShapeType)
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        If pMap Is Nothing Then
            MsgBox("map is nothing")
            Exit Sub
        End If
        ' Walks from the last layer down because DeleteLayer shifts later layers one index lower;
        ' a forward walk would skip the layer after each deletion and run past the shrunken
        ' LayerCount.
        For i = pMap.LayerCount - 1 To 0 Step -1
            If TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                pFeatLayer = pMap.Layer(i)
                pFeatCls = pFeatLayer.FeatureClass
                If (pFeatCls.ShapeType = Layer_ShapeToGeometryType(eSel)) Then pMap.DeleteLayer(pFeatLayer)
            End If
        Next i

        Exit Sub
ErrHandler:
        MsgBox("Unable to process command - DeleteFeatureLayers.")
    End Sub

    Private Function Layer_ShapeToGeometryType(ByVal eShape As ESRI.ArcGIS.Geometry.esriShapeType) As ESRI.ArcGIS.Geometry.esriGeometryType
        Select Case eShape
            Case esriShapeType.esriShapeMultipoint
                Return esriGeometryType.esriGeometryMultipoint
            Case esriShapeType.esriShapePolygon
                Return esriGeometryType.esriGeometryPolygon
            Case Else
                Return CType(eShape, esriGeometryType)
        End Select
    End Function

    '''<summary>
    ''' Delete all the feature layers from map
    ''' </summary>
    ''' <param name="pMap">  (IMap) : </param>
    ''' <remarks></remarks>
    Public Sub Layer_DeleteAllFeatureLayers(ByRef pMap As ESRI.ArcGIS.Carto.IMap)
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim argArray  As ESRI.ArcGIS.esriSystem.IArray
        argArray = New ESRI.ArcGIS.esriSystem.Array
        Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        If pMap Is Nothing Then
            MsgBox("map is nothing")
            Exit Sub
        End If
        i = 0
        ' Layers are collected first and deleted in a second pass, so no index shifts while the
        ' map is still being scanned.
        For i = 0 To pMap.LayerCount - 1
            If TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                argArray.Add(pMap.Layer(i))
            End If
        Next i
        For i = 0 To argArray.Count - 1
            pFeatLayer = argArray.Element(i)
            pMap.DeleteLayer(pFeatLayer)
        Next
        Exit Sub
ErrHandler:
        MsgBox("Unable to process command - DeleteAllFeatureLayers.")
    End Sub

    '''<summary>
    ''' Find all the feature layer in map
    ''' </summary>
    ''' <param name="Map">  (IMap) : </param>
    ''' <param name="eShapeType">  (mshDATATYPE_OPENLAYER) [optional] : </param>
    ''' <returns>(IArray) :  All the feature layers in map</returns>
    ''' <remarks></remarks>
    Public Function Layer_FindAllFeatureLayers(ByRef Map As ESRI.ArcGIS.Carto.IMap, Optional ByRef eShapeType As mshDATATYPE_OPENLAYER = mshDATATYPE_OPENLAYER.eALL_mshDATATYPE_OPENLAYER) As ESRI.ArcGIS.esriSystem.IArray
        On Error GoTo ErrHandler
        'Finds all the feature layers on a specific map corresponding to a shape type
        'list can be set to the combo box
        Dim i As Integer
        Dim pLayer  As ESRI.ArcGIS.Carto.ILayer
        Dim pFeatLayer  As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pSelection As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim argArray  As ESRI.ArcGIS.esriSystem.IArray
        Dim pGeoFClass  As ESRI.ArcGIS.Geodatabase.IGeoFeatureClass
        Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass

        argArray = New ESRI.ArcGIS.esriSystem.Array

        If Map Is Nothing Then
            MsgBox("map is nothing")
        End If

        For i = 0 To Map.LayerCount - 1
            ' A layer is listed only if it also supports IFeatureSelection.
            If (TypeOf Map.Layer(i) Is ESRI.ArcGIS.Carto.IFeatureLayer And _
                TypeOf Map.Layer(i) Is ESRI.ArcGIS.Carto.IFeatureSelection) Then
                pFeatLayer  = Map.Layer(i)
                pFeatCls = pFeatLayer.FeatureClass
                ' eLINE, ePOINT and ePOLY admit the layers of that geometry type alone; any other
                ' value but eALL admits none.
                If eShapeType = mshDATATYPE_OPENLAYER.eALL_mshDATATYPE_OPENLAYER Then
                    argArray.Add(pFeatLayer)
                ElseIf eShapeType = mshDATATYPE_OPENLAYER.eLINE_mshDATATYPE_OPENLAYER And pFeatCls.ShapeType = esriGeometryType.esriGeometryPolyline Then
                    argArray.Add(pFeatLayer)
                ElseIf eShapeType = mshDATATYPE_OPENLAYER.ePOINT_mshDATATYPE_OPENLAYER And pFeatCls.ShapeType = esriGeometryType.esriGeometryPoint Then
                    argArray.Add(pFeatLayer)
                ElseIf eShapeType = mshDATATYPE_OPENLAYER.ePOLY_mshDATATYPE_OPENLAYER And pFeatCls.ShapeType = esriGeometryType.esriGeometryPolygon Then
                    argArray.Add(pFeatLayer)
                End If
            End If
        Next i
        Layer_FindAllFeatureLayers = argArray
        Exit Function

ErrHandler:
        MsgBox("Unable to process command - FindAllLayers.")
    End Function

    
    '''<summary>
    ''' Find all the rater layers in Map
    ''' </summary>
    ''' <param name="pMap">  (IMap) : </param>
    ''' <returns>  (IArray) : All the rater layers in map</returns>
    ''' <remarks></remarks>
    Public Function Layer_FindRasterLayers(ByRef pMap As ESRI.ArcGIS.Carto.IMap) As ESRI.ArcGIS.esriSystem.IArray
        On Error GoTo ErrHandler
        Dim pLayer  As ESRI.ArcGIS.Carto.ILayer
        Dim pRasterLayer  As ESRI.ArcGIS.Carto.IRasterLayer
        Dim pArray  As ESRI.ArcGIS.esriSystem.IArray
        pArray = New ESRI.ArcGIS.esriSystem.Array

        If pMap Is Nothing Then
            MsgBox("map pointer is nothing")
        End If

        If pMap.LayerCount > 0 Then
            For i = 0 To pMap.LayerCount - 1
                If (TypeOf pMap.Layer(i) Is ESRI.ArcGIS.Carto.IRasterLayer) Then
                    pRasterLayer  = pMap.Layer(i)
                    pArray.Add(pRasterLayer)
                End If
            Next i
        End If
        ' No raster layers yields Nothing rather than an empty array, so callers must test for
        ' Nothing before reading Count.
        If pArray.Count > 0 Then
            Layer_FindRasterLayers = pArray
            Exit Function
        End If
        Layer_FindRasterLayers = Nothing

        Exit Function
ErrHandler:
        MsgBox("Unable to process command - FindRasterLayers.")
    End Function

    
    '''<summary>
    ''' FOR THE IN-EDITING: if a layer duplicated, then find the a unique layer name
    ''' </summary>
    ''' <param name="Name">  : the preferred dup layer name</param>
    ''' <returns>  a unique layer name</returns>
    ''' <remarks></remarks>
    Public Function Layer_GetUniqueLayerName(ByRef Name As String, ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As String
        On Error GoTo ErrHandler
        Dim j As Short, lMax As Short, k As Short
        Dim lname As String, slayer As String
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMapFrame As ESRI.ArcGIS.Carto.IMapFrame
        Dim pLayer  As ESRI.ArcGIS.Carto.ILayer
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pBasicMap As ESRI.ArcGIS.Carto.IBasicMap

        pMxDocument = pApp.Document
        pBasicMap = pMxDocument.FocusMap


        k = pBasicMap.LayerCount
        If k <> 0 Then
            For j = 0 To k - 1
                pLayer = pBasicMap.Layer(j)
                lname = pLayer.Name
                'if the dup layer name is the substring of lname
                If (InStr(lname, Name) > 0) Then
                    'if the dup layer name is exactly matched with  source layer name
                    If (Len(Name) <> Len(lname)) Then
                        'extract the rest of dup layer name
                        slayer = Mid(lname, Len(Name) + 1, Len(lname) - Len(Name))
                        'convert to value
                        If IsNumeric(slayer) Then
                            ' A numeric suffix above 32767 overflows Short and jumps to
                            ' ErrHandler, so the function returns Nothing after the message.
                            If (CType(slayer, Short)) > lMax Then
                                lMax = CType(slayer, Short)
                            End If
                        End If
                    End If
                End If
            Next j
        End If
        ' When no numbered copy exists, including when only Name itself is present, the first copy
        ' gets 1, so the result always ends in a number.
        If lMax = 0 Then
            Layer_GetUniqueLayerName = Name & "1"
        Else
            'construct the new dup name
            Layer_GetUniqueLayerName = Name & CStr(lMax + 1)
        End If
        pBasicMap = Nothing
        pLayer = Nothing
        pMxDocument = Nothing
        Exit Function
ErrHandler:
        MsgBox("Failed in Creating duplicated layer name:" & Err.Description)
    End Function

#End Region

#Region "Editor toolbar from custom code"

    '''<summary>
    ''' Create a field with name and type from Code
    ''' </summary>
    ''' <param name="FieldName">  (String) : Name of a field</param>
    ''' <param name="FieldType">  (esriFieldType) : Type of field</param>
    ''' <returns>  (IField) : IField</returns>
    ''' <remarks></remarks>
    Public Function Qry_CreateField(ByRef FieldName As String, ByRef FieldType As ESRI.ArcGIS.Geodatabase.esriFieldType) As ESRI.ArcGIS.Geodatabase.IField
        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit

        ' Only name and type are set; every other field property keeps the Field defaults.
        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = FieldName
            .Type = FieldType
        End With
        Qry_CreateField = pField
    End Function

    
    '''<summary>
    ''' [NOT_IMPLEMENTED - Used in ad-hoc query form]
    ''' returns the field info
    ''' </summary>
    ''' <param name="pFeatCls">  (IFeatureClass) : </param>
    ''' <param name="FieldName">  (String) : field name</param>
    ''' <param name="Whereclause">  (String) : query string</param>
    ''' <param name="SubFields">  (String) [optional] : subfields return</param>
    ''' <returns>  (Field) : </returns>
    ''' <remarks></remarks>
    Public Function Qry_GetField(ByRef pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef FieldName As String, ByRef Whereclause As String, Optional ByRef SubFields As String = "*") As ESRI.ArcGIS.Geodatabase.Field
        Dim pCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pfields As ESRI.ArcGIS.Geodatabase.IFields

        Dim pQueryFilter  As ESRI.ArcGIS.Geodatabase.IQueryFilter
        pQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
        With pQueryFilter
            .SubFields = SubFields
            .WhereClause = Whereclause
        End With
        pCursor = pFeatCls.Update(pQueryFilter, False)

        pfields = pFeatCls.Fields
        Qry_GetField = pfields.Field(pfields.FindField(FieldName))
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        pCursor = Nothing
        pfields = Nothing
        pQueryFilter = Nothing
    End Function

    
    '''<summary>
    ''' returns a suitable IQueryFilter for selection
    ''' </summary>
    ''' <param name="Whereclause">  (String) : </param>
    ''' <param name="SubFields">  (String) [optional] : </param>
    ''' <returns>  (IQueryFilter) : </returns>
    ''' <remarks></remarks>
    Public Function Qry_GetQueryFilter(ByRef Whereclause As String, Optional ByRef SubFields As String = "*") As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
        pQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
        With pQueryFilter
            ' "*" asks for all fields.
            .SubFields = SubFields
            .WhereClause = Whereclause
        End With
        Qry_GetQueryFilter = pQueryFilter
        pQueryFilter = Nothing
    End Function

    
    '''<summary>
    ''' Attribute Query: selects a record set
    ''' </summary>
    ''' <param name="pTable">  (ITable) : the layer</param>
    ''' <param name="Whereclause">  (String) [optional] : the SQL expression</param>
    ''' <returns>(ICursor) :  the queried recordset, or Nothing</returns>
    ''' <remarks>It works for any kind of table (layer, raster value attribute table).</remarks>
    Public Function Qry_AttributeQuery(ByRef pTable As ESRI.ArcGIS.Geodatabase.ITable, Optional ByRef Whereclause As String = "") As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter

        pQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
        ' An empty where clause matches every row.
        pQueryFilter.WhereClause = Whereclause

        ' A non-recycling cursor, so each row returned by NextRow is a separate object that stays
        ' valid after the next call.
        pCursor = pTable.Search(pQueryFilter, False)
        Qry_AttributeQuery = pCursor
    End Function

#End Region

    
    '''<summary>
    ''' Extract values from pRaster with pRaster's attribute
    ''' </summary>
    ''' <param name="pRaster">  (IRaster) : input raster withIdentity_EditedVAT</param>
    ''' <param name="strFldName">  (Object) : the choose field in Identity_EditedVAT</param>
    ''' <param name="vVal">  (Object) : select value</param>
    ''' <param name="eLogical">  (mshLOGICAL) : select logic operator</param>
    ''' <remarks></remarks>
    Public Sub Raster_makeConditionalRaster(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster, ByRef strFldName As Object, ByRef vVal As Object, ByRef eLogical As mshLOGICAL)
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim iField As Integer
        Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pSrceRBandColl As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection
        Dim pSrceRBand As ESRI.ArcGIS.DataSourcesRaster.IRasterBand

        ' Only the first band is used; its attribute table holds the values being recoded.
        pSrceRBandColl = pRaster
        pSrceRBand = pSrceRBandColl.Item(0)

        pTable = pSrceRBand.AttributeTable
        ' A Nothing filter reads every row of the table.
        pCursor = pTable.Search(Nothing, False)
        iField = pCursor.Fields.FindField(CType(strFldName, String))

        Dim row As IRow
        row = pCursor.NextRow
        ' The chosen field is overwritten in place with 1 or 0, so its original values are gone;
        ' running this again compares vVal against those 1s and 0s.
        While Not row Is Nothing 'Attribute Table
            'Assign NEW VALUE to A CELL in the raster attribute table
            If eLogical = mshLOGICAL.eEqual Then
                If row.Value(iField) = vVal Then
                    row.Value(iField) = 1 'NEW Value
                Else
                    row.Value(iField) = 0
                End If
            ElseIf eLogical = mshLOGICAL.eNotEqual Then
                If row.Value(iField) <> vVal Then
                    row.Value(iField) = 1 'newValue
                Else
                    row.Value(iField) = 0
                End If
            ElseIf eLogical = mshLOGICAL.eGreaterThan Then
                If row.Value(iField) > vVal Then
                    row.Value(iField) = 1 'newValue
                Else
                    row.Value(iField) = 0
                End If
            ElseIf eLogical = mshLOGICAL.eGreaterThanEqual Then
                If row.Value(iField) >= vVal Then
                    row.Value(iField) = 1 'newValue
                Else
                    row.Value(iField) = 0
                End If
            ElseIf eLogical = mshLOGICAL.eLessThan Then
                If row.Value(iField) < vVal Then
                    row.Value(iField) = 1 'newValue
                Else
                    row.Value(iField) = 0
                End If
            ElseIf eLogical = mshLOGICAL.eLessThanEqual Then
                If row.Value(iField) <= vVal Then
                    row.Value(iField) = 1 'newValue
                Else
                    row.Value(iField) = 0
                End If
            End If
            ' Store runs for every row, including when eLogical is none of the six handled
            ' operators and the value is left as it was.
            row.Store()
            row = pCursor.NextRow
        End While
        pSrceRBandColl = Nothing
        pSrceRBand = Nothing
        pTable = Nothing
    End Sub

    '''<summary>
    ''' Make Conditional Raster[ACCEPT 999 input raster])
    ''' </summary>
    ''' <param name="pSrceR">  (IRaster) : input raster</param>
    ''' <param name="vVal">  (Object) : Input value</param>
    ''' <param name="eLogical">  (mshLOGICAL) : Logical operator</param>
    ''' <remarks></remarks>
    Public Sub Raster_makeConditionalRaster2(ByRef pSrceR As ESRI.ArcGIS.Geodatabase.IRaster, ByRef vVal As Object, ByRef eLogical As mshLOGICAL)
        On Error GoTo ErrHandler

        Dim ix As Double, ihi As Double, iy As Double, ilow As Double

        Dim M As Double, N As Double
        Dim pPnt As ESRI.ArcGIS.Geodatabase.IPnt
        Dim pPnt2 As ESRI.ArcGIS.Geodatabase.IPnt

        Dim pSrceRBandColl As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection
        Dim pSrceRBand As ESRI.ArcGIS.DataSourcesRaster.IRasterBand

        pSrceRBandColl = pSrceR
        pSrceRBand = pSrceRBandColl.Item(0)

        Dim pRasProps As ESRI.ArcGIS.DataSourcesRaster.IRasterProps
        Dim pRawPixels As ESRI.ArcGIS.DataSourcesRaster.IRawPixels
        'Get extent origin
        pRasProps = pSrceRBand
        pRawPixels = pSrceRBand
        'Construct the extent rectangle
        pPnt2 = New ESRI.ArcGIS.DataSourcesRaster.DblPnt
        ' The pixel block spans the band's full width and height, so one Read at 0,0 loads every
        ' cell and memory grows with the raster size.
        pPnt2.SetCoords(pRasProps.Width, pRasProps.Height)

        Dim pPixelBlock As ESRI.ArcGIS.Geodatabase.IPixelBlock
        pPixelBlock = pRawPixels.CreatePixelBlock(pPnt2)

        pPnt2.X = 0 : pPnt2.Y = 0
        pRawPixels.Read(pPnt2, pPixelBlock)

        Dim vArrayVals As Object
        ' Band 0's values as an array indexed (column, row), sized to the whole band by the pixel
        ' block created above.
        vArrayVals = pPixelBlock.SafeArray(0)

        ' These are the last offsets from the lower bound, not counts: for a band 100 pixels wide
        ' and 40 high, ihi is 99 and N is 39, and the loops run 0 through each, which lines up
        ' with the array only when its lower bounds are 0.
        ihi = UBound(vArrayVals, 1) - LBound(vArrayVals, 1)
        N = UBound(vArrayVals, 2) - LBound(vArrayVals, 2)

        'Assign NEW VALUE to A CELL
        If eLogical = mshLOGICAL.eEqual Then
            For ix = 0 To ihi
                For iy = 0 To N
                    If vArrayVals(ix, iy) = vVal Then
                        vArrayVals(ix, iy) = 1
                    Else : vArrayVals(ix, iy) = 0
                    End If
                Next iy
            Next ix
        ElseIf eLogical = mshLOGICAL.eNotEqual Then
            For ix = 0 To ihi
                For iy = 0 To N
                    If vArrayVals(ix, iy) <> vVal Then
                        vArrayVals(ix, iy) = 1
                    Else : vArrayVals(ix, iy) = 0
                    End If
                Next iy
            Next ix
        ElseIf eLogical = mshLOGICAL.eGreaterThan Then
            For ix = 0 To ihi
                For iy = 0 To N
                    If vArrayVals(ix, iy) > vVal Then
                        vArrayVals(ix, iy) = 1
                    Else : vArrayVals(ix, iy) = 0
                    End If
                Next iy
            Next ix
        ElseIf eLogical = mshLOGICAL.eGreaterThanEqual Then
            For ix = 0 To ihi
                For iy = 0 To N
                    If vArrayVals(ix, iy) >= vVal Then
                        vArrayVals(ix, iy) = 1
                    Else : vArrayVals(ix, iy) = 0
                    End If
                Next iy
            Next ix
        ElseIf eLogical = mshLOGICAL.eLessThan Then
            For ix = 0 To ihi
                For iy = 0 To N
                    If vArrayVals(ix, iy) < vVal Then
                        vArrayVals(ix, iy) = 1
                    Else : vArrayVals(ix, iy) = 0
                    End If
                Next iy
            Next ix
        ElseIf eLogical = mshLOGICAL.eLessThanEqual Then
            For ix = 0 To ihi
                For iy = 0 To N
                    If vArrayVals(ix, iy) <= vVal Then
                        vArrayVals(ix, iy) = 1
                    Else : vArrayVals(ix, iy) = 0
                    End If
                Next iy
            Next ix
        End If
        pPixelBlock.SafeArray(0) = vArrayVals
        pPnt = New ESRI.ArcGIS.DataSourcesRaster.DblPnt
        pPnt.SetCoords(0, 0)
        ' Writes the pixel block back at the top-left origin, the same place it was read from.
        pRawPixels.Write(pPnt, pPixelBlock)
        pSrceRBand = Nothing
        pSrceRBandColl = Nothing
        pRasProps = Nothing
        pRawPixels = Nothing
        pPixelBlock = Nothing
        pPnt = Nothing
        Exit Sub
ErrHandler:
        ' Errors end in a message box and are not rethrown, so the caller carries on as if the
        ' raster had been recoded.
        MsgBox(Err.Description, vbInformation, "mUtil: Raster_makeConditionalRaster2 ")
    End Sub


    
    '''<summary>
    ''' Extract values from cell by using query
    ''' </summary>
    ''' <param name="pRaster">  (IRaster) : input raster</param>
    ''' <param name="pQlt">  (IQueryFilter) : a query layer</param>
    ''' <param name="strFldName">  (String) : Field name</param>
    ''' <param name="vVal">  (Object) : select value</param>
    ''' <remarks></remarks>
    Public Sub Raster_SetValueFromQuery(ByRef pRaster As ESRI.ArcGIS.Geodatabase.IRaster, ByRef pQlt As ESRI.ArcGIS.Geodatabase.IQueryFilter, ByRef strFldName As String, ByRef vVal As Object)
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim iField As Integer
        Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pSrceRBandColl As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection
        Dim pSrceRBand As ESRI.ArcGIS.DataSourcesRaster.IRasterBand

        pSrceRBandColl = pRaster
        pSrceRBand = pSrceRBandColl.Item(0)

        pTable = pSrceRBand.AttributeTable
        ' Every row matched by pQlt is updated; a Nothing filter matches all rows.
        pCursor = pTable.Search(pQlt, False)

        ' The field index is taken from the table, so a query that matches no row updates nothing.
        pRow = pCursor.NextRow
        iField = pTable.FindField(strFldName)

        While Not pRow Is Nothing 'Attribute Table
            ' Every matched row gets the same vVal, and Store writes each row as it goes.
            pRow.Value(iField) = vVal
            pRow.Store()
            pRow = pCursor.NextRow
        End While
        pSrceRBandColl = Nothing
        pSrceRBand = Nothing
        pRow = Nothing
        pCursor = Nothing
    End Sub

End Module
