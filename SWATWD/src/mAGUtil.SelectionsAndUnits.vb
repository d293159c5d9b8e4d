' Helpers for an ArcMap extension. They run attribute queries into selection sets on feature
' layers, feature classes and tables, invert selections, read unit conversion factors from spatial
' references, and wrap Spatial Analyst extraction and math and a shapefile merge, along with small
' array and string helpers. Feature classes get IFeatureSelection by being wrapped in a layer
' through cvs_fc2fl, while tables are queried directly with ITable.Select.
' sel_UpdateFeatureSelection relies on sel_switch2 to invert table selections, and unit_ZFactor
' falls back to unit_ConversionFactor when no Z unit is set. The module keeps no state of its own;
' each function works only on the objects passed to it.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Carto.esriSelectionResultEnum
Imports ESRI.ArcGIS.Geodatabase.esriSelectionType
Imports ESRI.ArcGIS.Geodatabase.esriSelectionOption
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports Microsoft.VisualBasic.Compatibility

Partial Module mAGUtil

    ''' <summary>
    ''' Vb6-like selection
    ''' </summary>
    Public Function sel_fselset(ByRef pGDS As IGeoDataset, ByRef pQFlt As IQueryFilter, ByRef eSelResult As esriSelectionResultEnum, ByRef justOne As Boolean, Optional ByRef QF_where As String = "", Optional ByRef pSelContainer As IWorkspace = Nothing) As ISelectionSet

        Dim pFSll As IFeatureSelection
        Dim pFLayer As IFeatureLayer
        Dim pQFlt2 As IQueryFilter
        Dim pSelSet2 As ISelectionSet
        Dim pTable As ITable

        '... set query filter
        If pQFlt Is Nothing Then
            ' A new QueryFilter has no where clause and matches every row, so a Nothing filter and
            ' an empty QF_where select everything.
            pQFlt2 = New QueryFilter
        Else
            pQFlt2 = pQFlt
        End If
        ' When pQFlt was given, pQFlt2 is the same object, so a non-empty QF_where also overwrites
        ' the where clause of the caller's filter.
        If QF_where <> "" Then pQFlt2.WhereClause = QF_where

        If TypeOf pGDS Is IFeatureLayer Then
            pFSll = pGDS

        ElseIf TypeOf pGDS Is IFeatureClass Then
            Dim pFClass As IFeatureClass
            Dim pFLayer2 As IFeatureLayer
            pFClass = pGDS
            ' A feature class has no selection of its own, so cvs_fc2fl wraps it in a layer to
            ' reach IFeatureSelection; the returned set comes from that layer.
            pFLayer2 = cvs_fc2fl(pFClass)

            pGDS = pFClass
            pFLayer = pFLayer2
            pFSll = pFLayer
            ' Only the local reference is dropped; the layer stays reachable through pFSll for the
            ' SelectFeatures call below.
            pFLayer = Nothing
        ElseIf TypeOf pGDS Is ITable Then
            pTable = pGDS
            ' justOne maps to esriSelectionOptionOnlyOne, so at most one row is selected;
            ' eSelResult plays no part on this branch, and the set is created in pSelContainer as
            ' passed.
            If justOne Then
                pSelSet2 = pTable.Select(pQFlt2, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionOnlyOne, pSelContainer)
            Else
                pSelSet2 = pTable.Select(pQFlt2, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, pSelContainer)
            End If
            sel_fselset = pSelSet2
            ' The table result is already complete, so the jump skips the IFeatureSelection path
            ' below.
            GoTo CleanExit
        End If

        ' eSelResult decides how the query's rows combine with the layer's current selection, for
        ' example replacing it, adding to it or subtracting from it.
        pFSll.SelectFeatures(pQFlt2, eSelResult, justOne)

        sel_fselset = pFSll.SelectionSet

        pFSll = Nothing

CleanExit:

        Exit Function
    End Function
    ''' <summary>
    ''' Adds new selection set
    ''' </summary>
    Public Function sel_UpdateFeatureSelection( _
        ByRef pApp As IApplication, _
        ByRef pDS As IDataset, _
        ByRef pQFlt As IQueryFilter, _
        Optional ByRef isSelectNonSelected As Boolean = False) As ISelectionSet

        Dim pMxDoc As IMxDocument
        Dim pActiveView As IActiveView
        Dim pFClass As IFeatureClass
        Dim pFDSet As IFeatureDataset
        Dim pFLayer As IFeatureLayer
        Dim pTable As ITable
        Dim pFSelect As IFeatureSelection

        ' The active view is fetched first so it can be refreshed after a layer's selection
        ' changes; the table branch returns before the refresh.
        pMxDoc = pApp.Document
        pActiveView = pMxDoc.ActivatedView

        If TypeOf pDS Is IFeatureLayer Then
            pFLayer = pDS
            pFClass = pFLayer.FeatureClass
        ElseIf TypeOf pDS Is IFeatureClass Then
            pFClass = pDS
            pFLayer = cvs_fc2fl(pFClass)
        ElseIf TypeOf pDS Is IFeatureDataset Then
            pFDSet = pDS
            ' A feature dataset is first reduced to one feature class by cvs_fds2fc and then
            ' wrapped in a layer like a plain feature class.
            pFClass = cvs_fds2fc(pFDSet)
            pFLayer = cvs_fc2fl(pFClass)
        ElseIf TypeOf pDS Is ITable Then
            pTable = pDS
            Dim pTabSelSet As ISelectionSet
            ' Table rows are selected into the workspace given by ws_ScratchWorkspace rather than
            ' through any layer.
            pTabSelSet = pTable.Select(pQFlt, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, ws_ScratchWorkspace())
            ' Tables are inverted by sel_switch2, which starts from all rows and removes the IDs
            ' that matched.
            If isSelectNonSelected Then pTabSelSet = sel_switch2(pTable, pTabSelSet)
            sel_UpdateFeatureSelection = pTabSelSet
            Exit Function
        End If

        pFSelect = pFLayer
        ' Clearing first makes the result hold only this call's rows, whatever was selected
        ' before.
        pFSelect.Clear()

        If isSelectNonSelected Then
            ' Inversion selects all features with a Nothing filter and then subtracts the query's
            ' matches; 10 features with 3 matches leave 7 selected.
            pFSelect.SelectFeatures(Nothing, esriSelectionResultNew, False)
            pFSelect.SelectFeatures(pQFlt, esriSelectionResultSubtract, False)
        Else
            pFSelect.SelectFeatures(pQFlt, esriSelectionResultNew, False)
        End If

        sel_UpdateFeatureSelection = pFSelect.SelectionSet
        pActiveView.Refresh()

    End Function
    ''' <summary>
    ''' Replaces the layer's selection with all of its features and then removes each ID in
    ''' pSubtractSelSet, so the returned set is the complement of that set within the layer.
    ''' </summary>
    Public Function sel_switch(ByVal pSrceFL As IFeatureLayer, ByRef pSubtractSelSet As ISelectionSet) As ISelectionSet
        'searches pSubtractSelSet and pSelSet and outputs a SelSet where elements of SubtractSelSet are removed

        'used to remove/unselect some features from a currently selected featurelayer features
        Dim i As Integer
        Dim j As Integer
        Dim pSelFSet As IFeatureSelection
        pSelFSet = pSrceFL
        Dim pFIDs As IEnumIDs

        pFIDs = pSubtractSelSet.IDs
        ' A Nothing filter with esriSelectionResultNew selects every feature and discards the
        ' earlier selection.
        pSelFSet.SelectFeatures(Nothing, esriSelectionResultNew, False)

        Dim pOutSelSet As ISelectionSet

        pOutSelSet = pSelFSet.SelectionSet
        ' Do...Loop While tests after the body, so Next runs at least once; it stops on -1, which
        ' IEnumIDs.Next returns after the last ID, or once Count removals are done. A subtract set
        ' of 5 IDs ends after five RemoveList(1, j) calls.
        Do
            j = pFIDs.Next
            If j = -1 Then Exit Do
            pOutSelSet.RemoveList(1, j)
            i = i + 1
        Loop While i <> pSubtractSelSet.Count
        sel_switch = pOutSelSet
        pOutSelSet = Nothing
    End Function
    ''' <summary>
    ''' Table version of sel_switch: it builds an ID set of every row in pTab, removes each ID of
    ''' pSubtractSelSet, and returns the rows that are not in that set.
    ''' </summary>
    Public Function sel_switch2(ByRef pTab As ITable, ByRef pSubtractSelSet As ISelectionSet) As ISelectionSet
        'searches pSubtractSelSet and pSelSet and outputs a SelSet where elements of SubtractSelSet are removed
        'used to remove/unselect some features from a currently selected featurelayer features
        Dim pOutSelSet As ISelectionSet
        Dim i As Integer
        Dim j As Integer

        Dim pFIDs As IEnumIDs
        pFIDs = pSubtractSelSet.IDs

        ' esriSelectionTypeIDSet with a Nothing filter holds the ID of every row, with no layer
        ' involved.
        pOutSelSet = pTab.Select(Nothing, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, ws_ScratchWorkspace())
        ' Same removal loop as sel_switch: it ends on the -1 end marker or after Count IDs.
        Do
            j = pFIDs.Next
            If j = -1 Then Exit Do
            pOutSelSet.RemoveList(1, j)
            i = i + 1
        Loop While i <> pSubtractSelSet.Count
        sel_switch2 = pOutSelSet
    End Function
    ''' <summary>
    ''' Builds a string of the set's IDs, each preceded by a space; IDs 4, 7 and 9 give " 4 7 9",
    ''' and an empty set gives "". The loop is bounded by Count rather than by the -1 end marker.
    ''' </summary>
    Public Function sel_ListIDs(ByRef pSelectionSet As ISelectionSet) As String
        Dim i As Integer
        Dim pFIDs As IEnumIDs
        pFIDs = pSelectionSet.IDs

        Dim strTemp As String
        strTemp = ""

        Do While i < pSelectionSet.Count
            strTemp = strTemp & " " & pFIDs.Next
            i = i + 1
        Loop
        sel_ListIDs = strTemp
        Exit Function

    End Function
    ''' <summary>
    ''' Walks each layer in the focus map that matches the UID, opens a cursor on that layer's
    ''' selection set and reads every selected feature through to the end, without using the
    ''' features it reads.
    ''' </summary>
    Public Sub sel_QuerySelectedFeatures(ByRef pApp As IApplication)
        Dim pLayers As IEnumLayer
        Dim pFLayer As IFeatureLayer
        Dim pFSelect2 As IFeatureSelection
        Dim pUID2 As IUID
        Dim pMap2 As IMap
        Dim pMxDoc2 As IMxDocument
        Dim pSelSet3 As ISelectionSet
        Dim pFCursor As IFeatureCursor
        Dim pFtr As IFeature

        pUID2 = New UID
        pUID2.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
        pMxDoc2 = pApp.Document
        pMap2 = pMxDoc2.FocusMap
        ' True makes Layers recurse into group layers, and the UID limits which layer kinds are
        ' returned; each returned layer is then cast to IFeatureSelection.
        pLayers = pMap2.Layers(pUID2, True)
        pLayers.Reset()
        pFLayer = pLayers.Next
        Do While Not (pFLayer Is Nothing)
            pFSelect2 = pFLayer
            pSelSet3 = pFSelect2.SelectionSet
            ' Recycling False makes the cursor return a separate feature object for each row.
            pSelSet3.Search(Nothing, False, pFCursor)
            pFtr = pFCursor.NextFeature

            Do While Not (pFtr Is Nothing)
                pFtr = pFCursor.NextFeature
            Loop
            pFLayer = pLayers.Next
            ' The cursor reference is dropped and a collection forced on every pass so its COM
            ' object can be released before the next layer opens another cursor.
            pFCursor = Nothing
            'Clean
            System.GC.Collect()
        Loop
    End Sub
    ''' <summary>
    ''' Clears the selection of every top-level feature layer in the focus map whose name differs
    ''' from strFLName and leaves the named layer's selection as it was. Layer(i) does not descend
    ''' into group layers, and all layers that share the name keep their selection.
    ''' </summary>
    Public Sub sel_QueryGetOnlyOneFeatureLayerSelected(ByRef pApp As IApplication, ByRef strFLName As String)
        Dim pLayers As IEnumLayer
        Dim pFSelect2 As IFeatureSelection
        Dim pMap2 As IMap
        Dim pMxDoc2 As IMxDocument

        pMxDoc2 = pApp.Document
        pMap2 = pMxDoc2.FocusMap

        'clear selection for all other layers if exists
        For i = 0 To pMap2.LayerCount - 1
            If strFLName <> pMap2.Layer(i).Name Then
                If TypeOf pMap2.Layer(i) Is IFeatureLayer Then
                    pFSelect2 = pMap2.Layer(i)
                    pFSelect2.Clear()
                End If
            End If
        Next i
        pMxDoc2 = Nothing
        pLayers = Nothing
        pFSelect2 = Nothing
        pMap2 = Nothing
    End Sub


    ''' Purpose: return conversion factor for linear units
    '''
    ''' <param name="pMap"></param> IMap interface
    ''' <returns>double</returns> Conversion factor for map linear units
    ''' Comments:First get SpatialReference of map
    Public Function unit_ConversionFactor(ByRef pMap As IMap) As Double
        ' Returns the ConversionFactor of the map's projected linear unit; for a map in feet this
        ' is 0.3048.
        Dim pMxdSR As ISpatialReference2
        Dim pProjCoordSys As IProjectedCoordinateSystem2
        Dim pLinearUnit As ILinearUnit
        Dim dMetersPerUnit As Double
        pMxdSR = pMap.SpatialReference
        ' The cast needs a projected system; a geographic or unknown map raises an error here, and
        ' with no handler in this function that error reaches the caller.
        pProjCoordSys = pMxdSR

        pLinearUnit = pProjCoordSys.CoordinateUnit
        dMetersPerUnit = pLinearUnit.MetersPerUnit
        unit_ConversionFactor = pLinearUnit.ConversionFactor

    End Function
    ''Purpose: Gets the name of the vertical units for the data frame of a given layer
    '''
    ''' <param name="pFeaturelayer"></param> IFeatureLayer interface
    ''' <returns>string</returns> Unit name
    ''' Comments: Different from form frmInputLayer in ThisMapDoc.vb. "Meters" only, not Meters in the unit name
    ''' 1. Get spatialReference of the data frame
    ''' Found 2 DIFFERENT unit names in documents: IProjectedCoordinateSystem  --->CoordinateUnit.Name
    ''' Changes: November 16, 2012; November 20th
    Public Function unit_getMapUnit(ByRef pFeaturelayer As IFeatureLayer) As String
        ' Any error shows a message box, and the function then returns without having set a name.
        On Error GoTo ErrHandler
        Dim pmpSR As ISpatialReference
        Dim pGeoDS As IGeoDataset
        Dim pPCS As IProjectedCoordinateSystem
        Dim pGCS As IGeographicCoordinateSystem

        pGeoDS = pFeaturelayer
        'Get the layer's spatial reference
        pmpSR = pGeoDS.SpatialReference
        ' Projected systems give their linear unit's name and geographic systems their angular
        ' unit's name; unknown and other systems give fixed strings instead.
        If TypeOf pmpSR Is IProjectedCoordinateSystem Then
            pPCS = pmpSR
            unit_getMapUnit = pPCS.CoordinateUnit.Name
        ElseIf TypeOf pmpSR Is IGeographicCoordinateSystem Then
            pGCS = pmpSR
            unit_getMapUnit = pGCS.CoordinateUnit.Name
        ElseIf TypeOf pmpSR Is IUnknownCoordinateSystem Then
            unit_getMapUnit = "Unknown"
        Else : unit_getMapUnit = "Nonsense"
        End If

' Normal flow also falls into this label, so Err.Number is checked to show a message only after a
' real error.
ErrHandler:
        If Err.Number <> 0 Then
            MsgBox(Err.Description & " " & Err.Number, vbExclamation, "ArcSWAT")
        End If
    End Function
    ''' <summary>
    ''' Returns the ratio of the dataset's Z unit factor to its XY unit factor for scaling
    ''' elevations; Z in feet over XY in meters gives 0.3048 / 1 = 0.3048.
    ''' </summary>
    Public Function unit_ZFactor(ByRef pApp As IApplication, ByRef pGDS As IGeoDataset) As Double

        Dim pInUnit As ILinearUnit
        Dim pSpatialRef As ISpatialReference
        Dim pProjCoordS As IProjectedCoordinateSystem
        Dim OutUnit As ILinearUnit
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        pSpatialRef = pGDS.SpatialReference

        pInUnit = pSpatialRef.ZCoordinateUnit

        If Not pInUnit Is Nothing Then
            ' A Z unit on a non-projected system assigns nothing, so the result stays at its
            ' default of 0.
            If TypeOf pSpatialRef Is IProjectedCoordinateSystem Then
                pProjCoordS = pSpatialRef
                OutUnit = pProjCoordS.CoordinateUnit
                unit_ZFactor = (pInUnit.ConversionFactor) / (OutUnit.ConversionFactor)

            End If
        Else
            '.if Z unit is not specified
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap
            unit_ZFactor = unit_ConversionFactor(pMap)

        End If
    End Function

    ''' <summary>
    ''' Returns the linear ConversionFactor for projected systems, the angular ConversionFactor for
    ''' geographic ones, and 0 for unknown ones; any other kind of system also returns 0.
    ''' </summary>
    Public Function unit_XYFactor(ByRef pGDS As IGeoDataset) As Double
        Dim pSR As ISpatialReference
        Dim pPCS As IProjectedCoordinateSystem
        Dim pGCS As IGeographicCoordinateSystem
        Dim pLU As ILinearUnit
        Dim pAU As IAngularUnit
        Dim pZLU As ILinearUnit
        Dim pUnknownCS As IUnknownCoordinateSystem
        Dim dbFactor As Double
        pSR = pGDS.SpatialReference
        pZLU = pSR.ZCoordinateUnit

        If TypeOf pSR Is IProjectedCoordinateSystem Then
            pPCS = pSR
            pLU = pPCS.CoordinateUnit
            dbFactor = pLU.ConversionFactor
        ElseIf TypeOf pSR Is IGeographicCoordinateSystem Then
            pGCS = pSR
            pAU = pGCS.CoordinateUnit
            dbFactor = pAU.ConversionFactor
        ElseIf TypeOf pSR Is IUnknownCoordinateSystem Then
            pUnknownCS = pSR
            dbFactor = 0
            ' Leaving before the final assignment keeps the result at its default of 0.
            Exit Function
        End If
        unit_XYFactor = dbFactor
    End Function
    ''' <summary>
    ''' Takes the spatial reference directly and, for projected systems, returns MetersPerUnit
    ''' instead of ConversionFactor; the geographic and unknown cases match unit_XYFactor.
    ''' </summary>
    Public Function unit_XYFactor2(ByRef pSR As ISpatialReference) As Double
        Dim pPCS As IProjectedCoordinateSystem
        Dim pGCS As IGeographicCoordinateSystem
        Dim pLU As ILinearUnit
        Dim pAU As IAngularUnit
        Dim pZLU As ILinearUnit
        Dim pUnknownCS As IUnknownCoordinateSystem
        Dim dbFactor As Double
        pZLU = pSR.ZCoordinateUnit

        If TypeOf pSR Is IProjectedCoordinateSystem Then
            pPCS = pSR
            pLU = pPCS.CoordinateUnit
            dbFactor = pLU.MetersPerUnit

        ElseIf TypeOf pSR Is IGeographicCoordinateSystem Then
            pGCS = pSR
            pAU = pGCS.CoordinateUnit
            dbFactor = pAU.ConversionFactor

        ElseIf TypeOf pSR Is IUnknownCoordinateSystem Then
            pUnknownCS = pSR
            dbFactor = 0
            Exit Function
        End If
        unit_XYFactor2 = dbFactor

    End Function

    ''' <summary>
    ''' Searching for 7 in elements 3, 7 and 7 at indices 1 to 3 returns 2, the first match.
    ''' </summary>
    Public Function FindValue(ByRef vSearchVal As Object, ByRef IDArry As Object) As Integer
        Dim nSizeofArry As Short
        Dim i As Integer
        nSizeofArry = UBound(IDArry) - LBound(IDArry) + 1

        ' Only indices 1 to the upper bound are searched, so index 0 of a zero-based array is
        ' skipped. Found gives the first matching index, not found gives -1.
        For i = 1 To UBound(IDArry)
            If vSearchVal = IDArry(i) Then
                FindValue = i
                Exit For
            End If
        Next i
        ' When the loop runs to the end without a match, i is left at the upper bound + 1.
        If i = UBound(IDArry) + 1 Then FindValue = -1
    End Function
    ''' <summary>
    ''' Given a layer and a field name, gets the whole column of values in an array
    ''' </summary>
    ''' <param name="pLayer">A dBASE/ESRI table</param>
    Public Function GetFieldValue(ByRef pLayer As ILayer, ByRef FieldName As String) As Object
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim FieldIndex As Integer
        Dim ValueArry() As Integer

        ' The layer object must also expose ITable, as feature layers do, or this cast fails.
        pTable = pLayer
        pCursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow

        ' ReDim takes an upper bound, so RowCount rows give RowCount + 1 elements, including the
        ' unused slot 0.
        ReDim ValueArry(pTable.RowCount(Nothing))
        ' The field index is taken from the table, so an empty table still gives an index.
        FieldIndex = pTable.FindField(FieldName)

        For i = 1 To pTable.RowCount(Nothing)
            ' Values are converted on storing into the Integer array, so fractional field values
            ' are rounded.
            ValueArry(i) = pRow.Value(FieldIndex)
            pRow = pCursor.NextRow
        Next i
        GetFieldValue = VB6.CopyArray(ValueArry)
        pCursor = Nothing

        System.GC.Collect()

    End Function
    ''' <summary>
    ''' Appends a backslash when sPath lacks one, so "data" becomes "data\"; sPath is ByRef, so the
    ''' caller's variable changes too.
    ''' </summary>
    Private Function EnsureBackslash(ByRef sPath As String) As String
        On Error Resume Next
        If Right(sPath, 1) <> "\" Then sPath &= "\"
        EnsureBackslash = sPath
    End Function
    ''' <summary>
    ''' Trims the value, then strips one leading and one trailing quote mark, double or single, each
    ''' checked on its own. "  'abc"  " becomes abc, and a value made only of two quotes becomes
    ''' empty.
    ''' </summary>
    Public Function RemoveQuotes(ByVal sTempExp As Object) As String

        On Error GoTo Err_Handler

        sTempExp = Trim(sTempExp)
        RemoveQuotes = sTempExp

        ' A value that is just one quote character becomes "" here, because stripping it from both
        ' ends would leave nothing to cut.
        If sTempExp <> Chr(34) And sTempExp <> Chr(39) Then

            'UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If Left(Trim(sTempExp), 1) = Chr(34) Or Left(Trim(sTempExp), 1) = Chr(39) Or Right(Trim(sTempExp), 1) = Chr(34) Or Right(Trim(sTempExp), 1) = Chr(39) Then
                'UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Left(Trim(sTempExp), 1) = Chr(34) Or Left(Trim(sTempExp), 1) = Chr(39) Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    sTempExp = Mid(sTempExp, 2)
                End If
                'UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Right(Trim(sTempExp), 1) = Chr(34) Or Right(Trim(sTempExp), 1) = Chr(39) Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    sTempExp = Mid(sTempExp, 1, Len(sTempExp) - 1)
                End If
                'UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                RemoveQuotes = sTempExp
            Else
                'UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                RemoveQuotes = sTempExp
            End If
        Else
            RemoveQuotes = ""
        End If
        Exit Function

' On an error the function returns whatever was assigned last, which is the trimmed input once the
' first assignment has run.
Err_Handler:

    End Function
    ''' <summary>
    ''' Clips the raster to the mask feature's polygon with Spatial Analyst; True keeps the cells
    ''' inside the polygon.
    ''' </summary>
    Public Function Op_ExtractbyPolygon(ByRef pInGeoDS As IGeoDataset, ByRef pMaskFeature As IFeature) As IGeoDataset
        Dim pSAExtOp As IExtractionOp

        pSAExtOp = New RasterExtractionOp

        Op_ExtractbyPolygon = pSAExtOp.Polygon(pInGeoDS, pMaskFeature.Shape, True)

        pSAExtOp = Nothing
    End Function

    ''' <summary>
    ''' Keeps the raster cells that match sWhereclause, with sTableName passed to the
    ''' RasterDescriptor as its field; pApp is not read.
    ''' </summary>
    Public Function Op_ExtractAttributeByRaster(ByRef pApp As IApplication, ByRef pRaster As IRaster, ByRef sWhereclause As String, ByRef sTableName As String) As IGeoDataset
        Dim pExtractOp As IExtractionOp
        Dim pRasterDescr As IRasterDescriptor
        Dim pQueryFilter As IQueryFilter
        Dim pGDS As IGeoDataset

        pExtractOp = New RasterExtractionOp
        pRasterDescr = New RasterDescriptor
        pQueryFilter = New QueryFilter
        pQueryFilter.WhereClause = sWhereclause
        pRasterDescr.Create(pRaster, pQueryFilter, sTableName)

        pGDS = pExtractOp.Attribute(pRasterDescr)

        Op_ExtractAttributeByRaster = pGDS

    End Function

    ''' <summary>
    ''' Runs the operation chosen by eOper through pMathOp; only the four binary operations use
    ''' pOpGDS, and bMakeOpGDS, dbConstValue and bTreatAsInteger are not read.
    ''' </summary>
    Public Function Op_math(ByRef pApp As IApplication, ByRef pMathOp As IMathSupportOp, ByRef pInputGDS As IGeoDataset, ByRef pOpGDS As IGeoDataset, ByRef eOper As mxeMathOp, ByRef bMakeOpGDS As Boolean, Optional ByRef dbConstValue As Double = 1, Optional ByRef bTreatAsInteger As Boolean = True) As IGeoDataset
        On Error GoTo ErrHandler

        Dim pRasterBand As IRasterBand
        Dim pRasterBandCol As IRasterBandCollection
        Dim pRaster As IRaster
        Dim pOutputGDS As IGeoDataset

        Select Case eOper
            Case mxeMathOp.mxeMathOpAdd
                pOutputGDS = pMathOp.Plus(pInputGDS, pOpGDS)
            Case mxeMathOp.mxeMathOpSub
                pOutputGDS = pMathOp.Minus(pInputGDS, pOpGDS)
            Case mxeMathOp.mxeMathOpDiv
                pOutputGDS = pMathOp.Divide(pInputGDS, pOpGDS)
            Case mxeMathOp.mxeMathOpMult
                pOutputGDS = pMathOp.Times(pInputGDS, pOpGDS)
            Case mxeMathOp.mxeMathOpInt
                pOutputGDS = pMathOp.Int(pInputGDS)
            Case mxeMathOp.mxeMathOpFloat
                pOutputGDS = pMathOp.Float(pInputGDS)
            ' An unrecognised operation shows a message and returns Nothing.
            Case Else
                MsgBox("Unknown choice", MsgBoxStyle.Exclamation, "ArcSWAT")
                Exit Function
        End Select

        ' A Raster result is returned as it is, and a raster dataset is turned into its first
        ' band's default raster; any other result type leaves the return value at Nothing.
        If TypeOf pOutputGDS Is Raster Then
            pRaster = New Raster
            pRaster = pOutputGDS
            Op_math = pRaster
        ElseIf TypeOf pOutputGDS Is IRasterDataset Then
            pRasterBandCol = pOutputGDS
            pRasterBand = pRasterBandCol.Item(0)
            Op_math = pRasterBand.RasterDataset.CreateDefaultRaster
        End If

        pRasterBandCol = Nothing
        pRasterBand = Nothing
        pRasterBandCol = Nothing

        Exit Function

' A failed operation or cast shows the error text, and the function returns Nothing.
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Merges the tables in pArSrce into a new shapefile named OutName in the folder OutPath; the
    ''' first element supplies the geometry type and serves as the field template for Merge.
    ''' </summary>
    Public Function geoproc_merge(ByRef pArSrce As IArray, ByRef OutPath As String, ByRef OutName As String) As ITable
        Dim pTabSource As ITable
        Dim pFields As IFields
        Dim pField As IField
        Dim pBGP As IBasicGeoprocessor
        Dim pDSName As IDatasetName
        Dim pFCName As IFeatureClassName
        Dim pWSName As IWorkspaceName
        Dim pFC As IFeatureClass
        Dim eGeoType As ESRI.ArcGIS.Geometry.esriGeometryType


        'Get first source table
        pTabSource = pArSrce.Element(0)

        'Get field
        pFields = pTabSource.Fields
        ' The first source must have a field named shape; FindField gives -1 when it is missing,
        ' and the Field call then fails.
        pField = pFields.Field(pTabSource.FindField("shape"))
        eGeoType = pField.GeometryDef.GeometryType

        pFCName = New FeatureClassName
        With pFCName
            .FeatureType = esriFeatureType.esriFTSimple
            .ShapeFieldName = "Shape"
            .ShapeType = eGeoType
        End With
        pWSName = New WorkspaceName
        With pWSName
            ' The shapefile workspace factory makes OutPath a folder and OutName the shapefile
            ' inside it.
            .WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"
            .PathName = OutPath
        End With
        ' The same FeatureClassName object is set up through IDatasetName with its name and
        ' workspace before Merge uses it as the output name.
        pDSName = pFCName
        pDSName.Name = OutName
        pDSName.WorkspaceName = pWSName


        pBGP = New BasicGeoprocessor

        ' Merge returns an IFeatureClass, which is passed back as an ITable because feature
        ' classes expose both interfaces.
        pFC = pBGP.Merge(pArSrce, pTabSource, pFCName)

        geoproc_merge = pFC

    End Function


End Module
