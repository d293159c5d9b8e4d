' Finds, lists and removes layers in the focus map of an ArcMap document, and builds geodatabase
' fields, query filters and cursors, plus one routine that rewrites a raster attribute table as
' 0/1 flags. The finders share one pattern: they get the focus map through the application
' document, walk its top-level layers by index, and compare data source strings without regard to
' case, or compare layer type and shape type. Finders that use bExist set it to False first, so a
' caller sees False both when nothing matched and when the loop ended early. Deletion routines
' pair with lyr_findIndexByLayerName, and the query helpers hand cursors and filters back to the
' caller.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports System.Runtime.InteropServices

Partial Module mAGUtil

    ''' <summary>
    ''' Compares each layer's full data source with the full source of pSourceDS,
    ''' case-insensitively, and returns the first match; any error is re-raised with extra text
    ''' while keeping the original number and source.
    ''' </summary>
    Public Function lyr_findbyDataset(ByRef pApp As IApplication, ByRef pSourceDS As IDataset, Optional ByRef bExist As Boolean = False) As ILayer
        'if found, return the layer object and set bExist = true
        'if not found, return nothing and bExist = false
        On Error GoTo ERRHANDLER
        Dim CompStr As String
        Dim SourceStr As String
        Dim pLayer As ILayer
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        Dim i As Short
        bExist = False

        Dim tempVar As mxeDTNameType = mxeDTNameType.mxeDTNameTypeFullName
        ' tempVar is passed ByRef, so it is reset before each later call in case the callee
        ' changed it.
        CompStr = DS_DataSource(pSourceDS, tempVar)
        'get the active view of the application
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        With pMap

            For i = 0 To .LayerCount - 1

                pLayer = .Layer(i)
                tempVar = mxeDTNameType.mxeDTNameTypeFullName
                SourceStr = lyr_dataSource(pLayer, tempVar)
                If UCase(SourceStr) = UCase(CompStr) Then
                    lyr_findbyDataset = .Layer(i)
                    bExist = True
                    Exit Function
                End If

            Next i

        End With

        Exit Function
        'common error handler
ERRHANDLER:
        Err.Raise(Err.Number, Err.Source, "Error in routine: FindFeatureLayerByDS" & vbCrLf & Err.Description)

    End Function

    ''' <summary>
    ''' Returns the first top-level layer whose dataset full name, minus any trailing band part,
    ''' equals fullname with case ignored.
    ''' </summary>
    Public Function lyr_findByFullname(ByRef pApp As IApplication, ByRef fullname As String, Optional ByRef bExist As Boolean = False) As ILayer
        'if found, return the layer object and set bExist = true
        'if not found, return nothing and bExist = false
        On Error GoTo ERRHANDLER
        Dim j As Integer, i As Short
        Dim SourceStr As String, CompStr As String
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        Dim pLayer As ILayer
        Dim pDS As IDataset

        bExist = False
        CompStr = fullname
        'get the active view of the application
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        With pMap

            For i = 0 To .LayerCount - 1

                ' Each layer is used as an IDataset here, so a layer that does not implement it
                ' raises an error and goes to the handler.
                pDS = .Layer(i)
                SourceStr = DS_DataSource(pDS, mxeDTNameType.mxeDTNameTypeFullName)
                ' A raster band source such as "...\dem\Band_1" is cut at the last "\Band_" to
                ' "...\dem", so a band layer matches its raster dataset path.
                j = InStrRev(SourceStr, "\Band_")
                If (j > 0) Then
                    SourceStr = Left(SourceStr, j - 1)
                End If
                If UCase(SourceStr) = UCase(CompStr) Then
                    lyr_findByFullname = .Layer(i)
                    bExist = True
                    Exit Function
                End If

            Next i

        End With

        Exit Function
        'common error handler
ERRHANDLER:
        Err.Raise(Err.Number, Err.Source, "Error in routine: FindFeatureLayerByDS" & vbCrLf & Err.Description)

    End Function

    ''' <summary>
    ''' Builds the expected source as workspace path plus "\" plus dataset name; for example
    ''' "...\data" and "soils" give "...\data\soils", which is compared with each layer's full
    ''' source, case ignored.
    ''' </summary>
    Public Function lyr_findByName(ByRef pApp As IApplication, ByRef WorkspaceName As String, ByRef DatasetName As String, Optional ByRef bExist As Boolean = False) As ILayer
        'if found, return the layer object and set bExist = true
        'if not found, return nothing and bExist = false
        On Error GoTo ERRHANDLER
        Dim i As Short
        Dim SourceStr As String, CompStr As String
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        Dim pLayer As ILayer

        bExist = False
        CompStr = WorkspaceName & "\" & DatasetName
        'get the active view of the application
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        With pMap

            For i = 0 To .LayerCount - 1

                pLayer = .Layer(i)
                Dim tempVar As mxeDTNameType = mxeDTNameType.mxeDTNameTypeFullName
                SourceStr = lyr_dataSource(pLayer, tempVar)
                If UCase(CompStr) = UCase(SourceStr) Then
                    lyr_findByName = .Layer(i)
                    bExist = True
                    Exit Function
                End If

            Next i

        End With

        Exit Function
        'common error handler
ERRHANDLER:
        Err.Raise(Err.Number, Err.Source, "Error in routine: FindFeatureLayerByDS" & vbCrLf & Err.Description)

    End Function

    ''' <summary>
    ''' Deletes the given layer object from the focus map, then looks the name up again to confirm
    ''' it is gone; the result is True only when that second lookup returns -1.
    ''' </summary>
    Public Function lyr_delete(ByRef pApp As IApplication, ByRef pLayer As ILayer) As Boolean
        Dim i As Integer
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        ' A Nothing layer returns False before the map is touched.
        If pLayer Is Nothing Then
            lyr_delete = False
            Exit Function
        End If
        i = lyr_findIndexByLayerName(pMap, pLayer.Name)
        If i = -1 Then
            lyr_delete = False
        End If
        pMap.DeleteLayer((pLayer))
        ' If another layer shares the same name, this lookup still finds it and the function
        ' returns its default False.
        i = lyr_findIndexByLayerName(pMap, pLayer.Name)
        If i = -1 Then
            lyr_delete = True
        End If
        pMxDoc = Nothing
        pMap = Nothing

    End Function

    ''' <summary>
    ''' Removes the layer at the index lyr_findIndexByLayerName reports for sName; a result of -1
    ''' means no such name, and the function returns False with the map unchanged.
    ''' </summary>
    Public Function lyr_delete1(ByRef pApp As IApplication, ByRef sName As String) As Boolean
        Dim i As Integer
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        i = lyr_findIndexByLayerName(pMap, sName)
        If i = -1 Then
            lyr_delete1 = False
            Exit Function
        End If
        pMap.DeleteLayer(pMap.Layer(i))

        lyr_delete1 = True
        pMxDoc = Nothing
        pMap = Nothing

    End Function


    ''' <summary>
    ''' Collects feature layers whose feature class shape type matches eSel into a new IArray; an
    ''' error shows a message box instead of raising.
    ''' </summary>
    Public Function lyr_FindFeatureLayers(ByRef Map As IMap, ByRef eSel As esriShapeType) As ESRI.ArcGIS.esriSystem.IArray
        On Error GoTo hell
        Dim i As Integer
        Dim FlArray As IArray

        Dim pFl As IFeatureLayer
        Dim pFc As IFeatureClass
        FlArray = New ESRI.ArcGIS.esriSystem.Array
        ' With no map, no value is assigned, so the caller gets Nothing rather than an empty
        ' array.
        If Map Is Nothing Then Exit Function

        With Map
            For i = 0 To .LayerCount - 1
                If TypeOf .Layer(i) Is IFeatureLayer Then
                    pFl = .Layer(i)
                    pFc = pFl.FeatureClass
                    ' The extra clause lets a request for esriShapePolygon also accept classes
                    ' that report esriGeometryPolygon.
                    If pFc.ShapeType = eSel Or (eSel = esriShapeType.esriShapePolygon And pFc.ShapeType = esriGeometryType.esriGeometryPolygon) Then
                        FlArray.Add(pFl)
                    End If
                End If
            Next i
        End With
        ' The Return exits before the handler label, so the message box runs only after an error.
        Return FlArray
hell:

        MsgBox("Unable to process command - FindFeatureLayers.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Removes every feature layer whose shape type matches eSel, using the same polygon rule as
    ''' lyr_FindFeatureLayers.
    ''' </summary>
    Public Sub lyr_DeleteFeatureLayers(ByRef pMap As IMap, ByRef eSel As esriShapeType)
        On Error GoTo hell
        Dim i As Integer
        Dim pFl As IFeatureLayer
        Dim pFc As IFeatureClass
        If pMap Is Nothing Then

            MsgBox("map is nothing", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")

            Exit Sub
        End If
        With pMap
            ' Walks from the last index down, so removing a layer shifts only layers that were
            ' already visited and no layer is skipped.
            For i = .LayerCount - 1 To 0 Step -1

                If TypeOf .Layer(i) Is IFeatureLayer Then
                    pFl = .Layer(i)
                    pFc = pFl.FeatureClass
                    If pFc.ShapeType = eSel Or (eSel = esriShapeType.esriShapePolygon And pFc.ShapeType = esriGeometryType.esriGeometryPolygon) Then
                        pMap.DeleteLayer(pFl)
                    End If
                End If
            Next i
        End With
        Exit Sub
hell:

        MsgBox("Unable to process command - DeleteFeatureLayers.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")
    End Sub

    ''' <summary>
    ''' Removes all top-level feature layers in two passes: it gathers them into an array, then
    ''' deletes them, so removal does not change the indexes the first loop is reading.
    ''' </summary>
    Public Sub lyr_DeleteAllFeatureLayers(ByRef pMap As IMap)
        On Error GoTo hell
        Dim i As Integer
        Dim pFl As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pFlArray As IArray = New ESRI.ArcGIS.esriSystem.Array
        If pMap Is Nothing Then

            MsgBox("map is nothing", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")

            Exit Sub
        End If

        i = 0
        With pMap
            For i = 0 To .LayerCount - 1
                If TypeOf .Layer(i) Is IFeatureLayer Then
                    pFlArray.Add(.Layer(i))
                End If
            Next i
            For i = 0 To pFlArray.Count - 1
                pFl = pFlArray.Element(i)
                pMap.DeleteLayer(pFl)
            Next i
        End With

        Exit Sub
hell:

        MsgBox("Unable to process command - DeleteAllFeatureLayers.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")
    End Sub
    ''' <summary>
    ''' Returns feature layers that also support IFeatureSelection and whose class shape type equals
    ''' eShapeType exactly; matching is by equality, with no grouping of related types.
    ''' </summary>
    Public Function lyr_FindAllFeatureLayers(ByRef Map As IMap, Optional ByRef eShapeType As esriGeometryType = esriGeometryType.esriGeometryAny) As ESRI.ArcGIS.esriSystem.IArray
        On Error GoTo hell
        Dim i As Integer
        Dim FLArray As IArray = New ESRI.ArcGIS.esriSystem.Array

        Dim pFl As IFeatureLayer
        Dim pFc As IFeatureClass

        ' After this message the code goes on to use Map, so a Nothing map raises an error that
        ' the handler turns into a second message box.
        If Map Is Nothing Then

            MsgBox("map is nothing", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")

        End If
        With Map
            For i = 0 To .LayerCount - 1
                If TypeOf .Layer(i) Is IFeatureLayer And TypeOf .Layer(i) Is IFeatureSelection Then
                    pFl = .Layer(i)
                    pFc = pFl.FeatureClass
                    If (eShapeType = pFc.ShapeType) Then

                        FLArray.Add(pFl)
                    End If
                End If
            Next i
        End With

        Return FLArray

hell:

        MsgBox("Unable to process command - FindAllLayers.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")

    End Function

    ''' <summary>
    ''' Gathers raster layers from the focus map and returns Nothing, not an empty array, when none
    ''' are found, so callers must test for Nothing before using Count.
    ''' </summary>
    Public Function lyr_FindRasterLayers(ByRef pMap As IMap) As ESRI.ArcGIS.esriSystem.IArray
        On Error GoTo hell
        Dim pRL As IRasterLayer
        Dim pRLArray As IArray = New ESRI.ArcGIS.esriSystem.Array
        If pMap Is Nothing Then

            MsgBox("map pointer is nothing", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")

        End If

        ' i is not declared, so with Option Explicit On it is expected to resolve to a variable
        ' declared outside this function.
        If pMap.LayerCount > 0 Then
            For i = 0 To pMap.LayerCount - 1
                If TypeOf pMap.Layer(i) Is IRasterLayer Then
                    pRL = pMap.Layer(i)
                    pRLArray.Add(pRL)
                End If
            Next i
        End If
        If pRLArray.Count > 0 Then
            Return pRLArray
        Else
            lyr_FindRasterLayers = Nothing
            Exit Function
        End If

hell:

        MsgBox("Unable to process command - FindRasterLayers.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")

    End Function

    ''' <summary>
    ''' Produces a layer name by finding the largest numeric suffix among layers whose names contain
    ''' Name and appending one more; for example, with "Basin" and layers "Basin", "Basin2" and
    ''' "Basin7", imax is 7 and the result is "Basin8".
    ''' </summary>
    Public Function lyr_GetUniqueLayerName(ByRef Name As String, ByRef pApp As IApplication) As String

        On Error GoTo plugError

        Dim pMxDoc As IMxDocument
        Dim pBasicMap As IBasicMap
        Dim i As Short, Max As Short
        Dim pLayer As ILayer
        Dim sTempName, sNumber As String, imax As Short

        pMxDoc = CType(pApp.Document, IMxDocument)
        pBasicMap = pMxDoc.FocusMap

        Max = pBasicMap.LayerCount

        imax = 0
        ' Max is a Short, used as a condition, so an empty map skips the loop and the result is
        ' Name unchanged.
        If Max Then
            For i = 0 To Max - 1
                pLayer = pBasicMap.Layer(i)
                sTempName = pLayer.Name

                If InStr(sTempName, Name) > 0 Then
                    If Len(Name) <> Len(sTempName) Then
                        ' The suffix is taken by position, after the first Len(Name) characters of
                        ' the layer name, not after the place where InStr found the match.
                        sNumber = Mid(sTempName, Len(Name) + 1, Len(sTempName) - Len(Name))
                        If IsNumeric(sNumber) Then  'only consider a name ending with a number
                            ' CShort limits suffixes to the Short range; a larger numeric suffix
                            ' raises an error that goes to the handler.
                            If CShort(sNumber) > imax Then imax = CShort(sNumber)
                        End If
                    End If
                End If
            Next
        End If
        ' If no numeric suffix was found, including when a layer named exactly Name exists, imax
        ' stays 0 and Name comes back as given.
        If imax = 0 Then

            lyr_GetUniqueLayerName = Name

        Else

            lyr_GetUniqueLayerName = Name & CStr(imax + 1)

        End If

        pBasicMap = Nothing
        pLayer = Nothing
        pMxDoc = Nothing
        Exit Function
plugError:

        MsgBox("Failed in Creating duplicated layer name:" & Err.Description, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ArcSWAT")
    End Function
    ''' <summary>
    ''' Builds a new field definition with only name and type set, through the IFieldEdit view of
    ''' the same object, and returns it.
    ''' </summary>
    Public Function Qry_CreateField(ByRef FieldName As String, ByRef FieldType As esriFieldType) As ESRI.ArcGIS.Geodatabase.IField
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField
        With pFieldEdit
            .Name = FieldName
            .Type = FieldType

        End With
        Return pField
    End Function

    ''' <summary>
    ''' Opens an update cursor on the class with the given where clause and subfields, then returns
    ''' the named field from the class schema; FieldName must exist, because FindField's index is
    ''' passed straight to Field.
    ''' </summary>
    Public Function Qry_GetField(ByRef pFeatCls As IFeatureClass, ByRef FieldName As String, ByRef Whereclause As String, Optional ByRef SubFields As String = "*") As ESRI.ArcGIS.Geodatabase.Field
        Dim pFCursor As IFeatureCursor
        Dim pQF As IQueryFilter
        Dim pField As Field
        Dim pFields As IFields

        pQF = New QueryFilter

        With pQF
            .SubFields = SubFields
            .WhereClause = Whereclause
        End With

        pFCursor = pFeatCls.Update(pQF, False)

        pFields = pFeatCls.Fields
        pField = pFields.Field(pFields.FindField(FieldName))

        ' The cursor is released at once, since only the field definition is returned and not the
        ' rows.
        If Marshal.IsComObject(pFCursor) Then Marshal.ReleaseComObject(pFCursor)
        pFCursor = Nothing
        pFields = Nothing
        pQF = Nothing

        Return pField

    End Function
    ''' <summary>
    ''' Wraps a where clause and subfield list in a new query filter; subfields default to "*",
    ''' meaning all fields.
    ''' </summary>
    Public Function Qry_GetQueryFilter(ByRef Whereclause As String, Optional ByRef SubFields As String = "*") As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pQF As IQueryFilter
        pQF = New QueryFilter

        With pQF
            .SubFields = SubFields
            .WhereClause = Whereclause
        End With

        Qry_GetQueryFilter = pQF
        pQF = Nothing


    End Function

    ''' <summary>
    ''' Searches pTable with a non-recycling cursor and hands it back, so the caller owns the cursor
    ''' and must release it; an empty where clause places no condition on the search.
    ''' </summary>
    Public Function Qry_AttributeQuery(ByRef pTable As ITable, Optional ByRef Whereclause As String = "") As ESRI.ArcGIS.Geodatabase.ICursor

        Dim pCursor As ICursor
        Dim pQF As IQueryFilter
        pQF = New QueryFilter
        pQF.WhereClause = Whereclause

        pCursor = pTable.Search(pQF, False)

        Qry_AttributeQuery = pCursor

    End Function
    ''' <summary>
    ''' Overwrites strFldName in the attribute table of band 0 with 1 where the row's value meets
    ''' the comparison with vVal, and 0 where it does not; for example, with mxeLogicalOpGT and vVal
    ''' 100, a value of 150 becomes 1 and a value of 100 becomes 0.
    ''' </summary>
    Public Sub ras_makeConditionalRaster(ByRef pRaster As IRaster, ByRef strFldName As Object, ByRef vVal As Object, ByRef eLogical As mxeLogicalOp)
        Dim pRB As IRasterBand
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRCol As IRasterCursor
        Dim pRBC As IRasterBandCollection
        Dim pRow As IRow
        Dim iFld As Integer
        pRBC = pRaster
        pRB = pRBC.Item(0)
        pTable = pRB.AttributeTable
        ' A Nothing filter reads every row, and each row is changed in place, so the original
        ' values are lost.
        pCursor = pTable.Search(Nothing, False)
        iFld = pCursor.Fields.FindField(strFldName)

        pRow = pCursor.NextRow
        Do While Not pRow Is Nothing
            If eLogical = mxeLogicalOp.mxeLogicalOpE Then
                ' The comparisons use late binding on Object values, which Option Strict Off
                ' permits, so vVal must be comparable with the field's stored type.
                If pRow.Value(iFld) = vVal Then
                    pRow.Value(iFld) = 1
                Else
                    pRow.Value(iFld) = 0
                End If
            ElseIf eLogical = mxeLogicalOp.mxeLogicalOpNE Then
                If pRow.Value(iFld) <> vVal Then
                    pRow.Value(iFld) = 1
                Else
                    pRow.Value(iFld) = 0
                End If
            ElseIf eLogical = mxeLogicalOp.mxeLogicalOpGT Then
                If pRow.Value(iFld) > vVal Then
                    pRow.Value(iFld) = 1
                Else
                    pRow.Value(iFld) = 0
                End If
            ElseIf eLogical = mxeLogicalOp.mxeLogicalOpGTE Then
                If pRow.Value(iFld) >= vVal Then
                    pRow.Value(iFld) = 1
                Else
                    pRow.Value(iFld) = 0
                End If
            ElseIf eLogical = mxeLogicalOp.mxeLogicalOpLT Then
                If pRow.Value(iFld) < vVal Then
                    pRow.Value(iFld) = 1
                Else
                    pRow.Value(iFld) = 0
                End If
            ElseIf eLogical = mxeLogicalOp.mxeLogicalOpLTE Then
                If pRow.Value(iFld) <= vVal Then
                    pRow.Value(iFld) = 1
                Else
                    pRow.Value(iFld) = 0
                End If
            End If
            ' Store runs for every row, even when eLogical matches none of the six operators and
            ' the value is unchanged.
            pRow.Store()
            pRow = pCursor.NextRow
        Loop
        pRBC = Nothing
        pRB = Nothing
        pTable = Nothing
        pCursor = Nothing
        ' A forced collection follows dropping the references, so the runtime wrappers for the
        ' table and cursor can be released.
        GC.Collect()
    End Sub


End Module
