' Helpers for ArcMap work on the focus map: turning a layer into a table, building, replacing or
' inverting selections, reading spatial-reference units as conversion factors, plus small
' standalone utilities for array search, field extraction, quote stripping, raster arithmetic and
' shapefile merging. The selection helpers accept a layer, feature class, feature dataset or
' table. Feature kinds are routed to a layer's IFeatureSelection, so the result lives on that
' layer. Tables go to ITable.Select, which returns a standalone set, and several of these keep
' their sets in the shared WS_ScratchWorkspace. Inversion works by selecting everything and then
' removing the IDs of a second set, one ID at a time.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geoprocessor
Imports System.Math
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Namespace SWAT_PM
Partial Module mUtil

    ''' <summary>
    ''' Feature layers yield their feature class and raster layers yield the dataset from
    ''' conv_RasterLayerToRasterDataset, each returned through ITable; any other layer kind leaves
    ''' pTable unset, so the function returns Nothing.
    ''' </summary>
    Public Function Table_CreateTable2(ByRef pLayer As ILayer) As ITable
        Dim pFC As IFeatureClass
        Dim pFL As IFeatureLayer
        Dim pRD As IRasterDataset
        Dim pRL As IRasterLayer
        Dim pTable As ITable

        If TypeOf pLayer Is IFeatureLayer Then
            pFL = pLayer
            pFC = pFL.FeatureClass
            pTable = pFC ' assign to pTable
        ElseIf TypeOf pLayer Is IRasterLayer Then
            pRL = pLayer
            pRD = conv_RasterLayerToRasterDataset(pRL)
            pTable = pRD
        Else
            ' do nothing
        End If
        Table_CreateTable2 = pTable
    End Function

    ''' <summary>
    ''' Walks every selected feature in the focus map; the loop body only advances the enumerator,
    ''' so the sub reads the selection but returns and changes nothing.
    ''' </summary>
    Public Sub Sel_LoopThruSelection(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        Dim pIDoc As IMxDocument
        pIDoc = pApp.Document
        Dim pMap As IMap
        Dim pESelF As IEnumFeature
        Dim pFeat As IFeature
        pMap = pIDoc.FocusMap
        pESelF = pMap.FeatureSelection
        ' Next returns Nothing once the enumeration is exhausted; with an empty selection the
        ' first call already returns Nothing and the loop body never runs.
        pFeat = pESelF.Next
        Do While Not pFeat Is Nothing
            pFeat = pESelF.Next
        Loop
    End Sub

    ''' <summary>
    ''' Same walk as Sel_LoopThruSelection, except the enumerator is first set to hand back features
    ''' with all their fields loaded.
    ''' </summary>
    Public Sub Sel_LoopThruSelection2(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)

        Dim pIDoc As IMxDocument
        pIDoc = pApp.Document
        Dim pMap As IMap
        pMap = pIDoc.FocusMap
        Dim pESelF As IEnumFeature
        pESelF = pMap.FeatureSelection
        Dim pESelFSetup As IEnumFeatureSetup
        pESelFSetup = pESelF
        ' AllFields has to be set before the first Next call, because it governs which attribute
        ' values the returned features carry.
        pESelFSetup.AllFields = True 'Tell the enumerator what to return
        Dim pFeat As IFeature
        pFeat = pESelF.Next
        Do While Not pFeat Is Nothing
            pFeat = pESelF.Next
        Loop
    End Sub

    ''' <summary>
    ''' Builds a selection from a query filter whose where clause QF_where can override. Feature
    ''' layers and feature classes go through SelectFeatures, so eSelResult combines the matches
    ''' with that layer's existing selection. A table gets a fresh snapshot set from ITable.Select,
    ''' stored in pSelContainer, and eSelResult is not used.
    ''' </summary>
    Public Function Sel_GetQueriedFeatureSelectionSet(ByRef pGDS As IGeoDataset, ByRef pQFlt As IQueryFilter, ByRef eSelResult As esriSelectionResultEnum, ByRef justOne As Boolean, Optional ByRef QF_where As String = "", Optional ByRef pSelContainer As IWorkspace = Nothing) As ISelectionSet
        Dim pFeatSel As IFeatureSelection
        Dim pFL As IFeatureLayer
        Dim pCloneSelSet As ISelectionSet
        Dim pT As ITable
        Dim args As IQueryFilter
        Dim pSelSet As ISelectionSet

        ' With no filter, a new empty QueryFilter matches every row; when pQFlt is given, a
        ' non-empty QF_where overwrites the WhereClause on the caller's own filter object.
        If pQFlt Is Nothing Then args = New QueryFilter Else args = pQFlt
        If QF_where <> "" Then args.WhereClause = QF_where
        ' The layer and feature-class tests come before ITable because a feature class also
        ' implements ITable and would otherwise take the table branch.
        If TypeOf pGDS Is IFeatureLayer Then
            pFeatSel = pGDS
        ElseIf TypeOf pGDS Is IFeatureClass Then
            Dim pFC As IFeatureClass
            pFC = pGDS
            ' A feature class has no selection of its own, so the layer from
            ' conv_FeatureClassToFeatureLayer supplies the IFeatureSelection that holds the
            ' result.
            pFL = conv_FeatureClassToFeatureLayer(pFC)
            pGDS = pFC
            pFeatSel = pFL
        ElseIf TypeOf pGDS Is ITable Then
            pT = pGDS
            ' justOne selects esriSelectionOptionOnlyOne, which keeps at most one matching row;
            ' otherwise every match is kept.
            If justOne Then
                pCloneSelSet = pT.Select(args, esriSelectionType.esriSelectionTypeSnapshot, esriSelectionOption.esriSelectionOptionOnlyOne, pSelContainer)
            Else
                pCloneSelSet = pT.Select(args, esriSelectionType.esriSelectionTypeSnapshot, esriSelectionOption.esriSelectionOptionNormal, pSelContainer)
            End If
            Sel_GetQueriedFeatureSelectionSet = pCloneSelSet
            Exit Function
        End If
        ' pGDS must be a feature layer, feature class or table; for any other kind pFeatSel is
        ' still Nothing at this call.
        pFeatSel.SelectFeatures(args, eSelResult, justOne)
        Sel_GetQueriedFeatureSelectionSet = pFeatSel.SelectionSet
        pFeatSel = Nothing
    End Function

    ''' <summary>
    ''' Replaces the whole selection, because Clear runs first, and then redraws the active view.
    ''' A standalone table gives a new selection set of its rows instead.
    ''' </summary>
    Public Function Sel_UpdateFeatureSelection(ByRef pApp As IApplication, ByRef pDS As IDataset, ByRef pQFlt As IQueryFilter, Optional ByRef isSelectNonSelected As Boolean = False) As ISelectionSet
        Dim pIDoc As IMxDocument
        pIDoc = pApp.Document
        Dim pAV As IActiveView
        ' The view is captured up front but used only on the feature path, to redraw after the
        ' selection changes.
        pAV = pIDoc.ActivatedView
        Dim pFC As IFeatureClass
        Dim pFL As IFeatureLayer
        Dim pFeatSel As IFeatureSelection
        Dim pFDS As IFeatureDataset
        Dim pT As ITable
        If TypeOf pDS Is IFeatureLayer Then
            pFL = pDS
            pFC = pFL.FeatureClass
        ElseIf TypeOf pDS Is IFeatureClass Then
            pFC = pDS
            pFL = conv_FeatureClassToFeatureLayer(pFC)
        ElseIf TypeOf pDS Is IFeatureDataset Then
            pFDS = pDS
            pFC = conv_FeatureDatasetToFeatureClass(pFDS)
            pFL = conv_FeatureClassToFeatureLayer(pFC)
        ElseIf TypeOf pDS Is ITable Then
            pT = pDS
            Dim pTSelSet As ISelectionSet
            ' A table produces a hybrid selection set kept in WS_ScratchWorkspace; this path
            ' clears nothing and does not refresh the view.
            pTSelSet = pT.Select(pQFlt, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, WS_ScratchWorkspace)
            ' Inversion on a table hands the matched set to Sel_SwitchSelection2, which starts
            ' from all rows and removes the matched IDs.
            If isSelectNonSelected Then pTSelSet = Sel_SwitchSelection2(pT, pTSelSet)
            Sel_UpdateFeatureSelection = pTSelSet
            Exit Function
        End If
        pFeatSel = pFL
        pFeatSel.Clear()
        ' Layer inversion takes two calls: a Nothing filter selects every feature, then the
        ' features matching pQFlt are subtracted. For example, with 10 features and a filter
        ' matching OIDs 2 and 5, the result holds the other 8.
        If isSelectNonSelected Then 'select nonselected
            pFeatSel.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
            pFeatSel.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultSubtract, False)
        Else
            pFeatSel.SelectFeatures(pQFlt, esriSelectionResultEnum.esriSelectionResultNew, False)
        End If
        Sel_UpdateFeatureSelection = pFeatSel.SelectionSet
        pAV.Refresh()
    End Function

    ''' <summary>
    ''' Returns the layer's features that are not in pSubtractSelSet. The layer's selection is first
    ''' overwritten with all features, then each OID from pSubtractSelSet is removed from that set.
    ''' </summary>
    Public Function Sel_SwitchSelection(ByVal pSrceFL As IFeatureLayer, ByVal pSubtractSelSet As ISelectionSet) As ISelectionSet
        Dim pFeatSel As IFeatureSelection
        pFeatSel = pSrceFL
        Dim pIDs As IEnumIDs
        pIDs = pSubtractSelSet.IDs
        pFeatSel.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultNew, False)
        Dim pNewSelSet As ISelectionSet
        pNewSelSet = pFeatSel.SelectionSet
        Dim lngID As Integer

        Dim lngCount As Integer
        ' The loop stops when Next returns -1, which marks the end of the IDs, or once the number
        ' of removed IDs equals pSubtractSelSet.Count; an empty set exits on the first pass and
        ' leaves every feature selected.
        Do
            lngID = pIDs.Next
            If lngID = -1 Then Exit Do
            ' The first argument of RemoveList is the number of IDs passed, so exactly one OID is
            ' removed per pass.
            pNewSelSet.RemoveList(1, lngID)
            lngCount = lngCount + 1
        Loop Until lngCount = pSubtractSelSet.Count
        Sel_SwitchSelection = pNewSelSet
    End Function

    ''' <summary>
    ''' Table counterpart of Sel_SwitchSelection: a Nothing filter selects every row into an ID set
    ''' in WS_ScratchWorkspace, then each ID of pSubtractSelSet is removed. For example, rows 1 to 6
    ''' minus {2, 4} gives {1, 3, 5, 6}. No existing selection is changed.
    ''' </summary>
    Public Function Sel_SwitchSelection2(ByRef pTab As ITable, ByRef pSubtractSelSet As ISelectionSet) As ISelectionSet
        'pTab should be pre-selected with something surely
        Dim pIDs As IEnumIDs
        pIDs = pSubtractSelSet.IDs
        Dim pNewSelSet As ISelectionSet
        pNewSelSet = pTab.Select(Nothing, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, WS_ScratchWorkspace)

        Dim lngID As Integer
        Dim lngCount As Integer
        Do
            lngID = pIDs.Next
            If lngID = -1 Then Exit Do
            pNewSelSet.RemoveList(1, lngID)
            lngCount = lngCount + 1
        Loop Until lngCount = pSubtractSelSet.Count
        Sel_SwitchSelection2 = pNewSelSet
    End Function

    ''' <summary>
    ''' Joins the OIDs of the set into one string, reading exactly Count IDs and putting a space
    ''' before each; IDs 3, 7 and 9 give " 3 7 9", and an empty set leaves the string empty.
    ''' </summary>
    Public Function Sel_ListIDs(ByRef pSelectionSet As ISelectionSet) As String
        Dim pOIDs As IEnumIDs, strOIDs As String
        pOIDs = pSelectionSet.IDs
        strOIDs = ""

        Dim lngCount As Integer
        Do While lngCount < pSelectionSet.Count
            strOIDs = strOIDs & " " & pOIDs.Next
            lngCount = lngCount + 1
        Loop
        Sel_ListIDs = strOIDs
    End Function


    ''' <summary>
    ''' For each feature layer in the focus map, opens a cursor on that layer's selection and reads
    ''' every selected feature; the inner loop only advances, so nothing is returned or changed.
    ''' </summary>
    Public Sub Sel_QuerySelectedFeatures(ByRef pApp As ESRI.ArcGIS.Framework.IApplication)
        ' Used when we need to loop through and query the currently selected feature(s)

        Dim pIDoc As IMxDocument
        Dim pIEnumLayer As IEnumLayer
        Dim pMap As IMap
        Dim pFeatLayer As IFeatureLayer
        Dim pCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim pFeatSel As IFeatureSelection
        Dim pSelSet As ISelectionSet
        Dim pUID As New UID

        pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"

        'Loop through all feature layers that are selected
        pIDoc = pApp.Document
        pMap = pIDoc.FocusMap
        ' Layers returns only layers matching the type pUID names, and True makes it search inside
        ' group layers too; each returned layer is then cast to IFeatureLayer and
        ' IFeatureSelection.
        pIEnumLayer = pMap.Layers(pUID, True) ' Use pIUID and true to recursively get feature layers
        pIEnumLayer.Reset()
        pFeatLayer = pIEnumLayer.Next
        Do While Not pFeatLayer Is Nothing
            ' Get the feature selection and put it in a selection set
            pFeatSel = pFeatLayer
            pSelSet = pFeatSel.SelectionSet
            ' A Nothing filter returns every feature in the selection, and False asks for a
            ' non-recycling cursor, so each NextFeature hands back a separate feature object.
            pSelSet.Search(Nothing, False, pCursor)

            pFeat = pCursor.NextFeature

            Do While Not pFeat Is Nothing

                pFeat = pCursor.NextFeature
            Loop
            pFeatLayer = pIEnumLayer.Next
        Loop
    End Sub

    ''' <summary>
    ''' Clears the selection of every top-level feature layer whose name differs from strFLName,
    ''' using an exact text comparison. Layers inside group layers are not reached because Layer(i)
    ''' lists only the top level. If no layer carries the name, every feature layer is cleared; if
    ''' several do, all of them keep their selections.
    ''' </summary>
    Public Sub Sel_QueryGetOnlyOneFeatureLayerSelected(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef strFLName As String)
        ' Used when we need to clear all other feature layers than the one named in the arguement
        ' Assumes more than one FL is selected

        ' arg: strFLName: FL to be left selected (know name)
        Dim pIDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pIEnumLayer As ESRI.ArcGIS.Carto.IEnumLayer
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection

        pIDoc = CType(pApp.Document, IMxDocument)
        pMap = pIDoc.FocusMap
        For i = 0 To pMap.LayerCount - 1
            If strFLName <> pMap.Layer(i).Name Then
                If TypeOf pMap.Layer(i) Is IFeatureLayer Then
                    pFeatSel = pMap.Layer(i)
                    pFeatSel.Clear()
                End If
            End If
        Next
        pIDoc = Nothing
        pIEnumLayer = Nothing
        pFeatSel = Nothing
        pMap = Nothing
    End Sub


    ''' <summary>
    ''' Returns metres per unit for the given z unit: 0.01 for centimetres, 0.3048 for feet, 0.0254
    ''' for inches and 0.9144 for yards. A height of 100 ft therefore becomes 30.48 m. Any other
    ''' unit matches no Case, and the untyped function returns Nothing.
    ''' </summary>
    Public Function Unit_ZFactor(ByRef eUnit As mshGEO_UNIT)
        Select Case eUnit
            Case mshGEO_UNIT.eCENTIMETERS
                Unit_ZFactor = 0.01
            Case mshGEO_UNIT.eFEET_mshGEO_UNIT
                Unit_ZFactor = 0.3048
            Case mshGEO_UNIT.eINCHES_mshGEO_UNIT
                Unit_ZFactor = 0.0254
            Case mshGEO_UNIT.eYARDS_mshGEO_UNIT
                Unit_ZFactor = 0.9144
        End Select
    End Function

    ''' <summary>
    ''' For a projected map, reads the linear coordinate unit, and the value returned is its
    ''' ConversionFactor because that assignment comes last. A geographic, unknown or missing
    ''' spatial reference returns 0.
    ''' </summary>
    Public Function unit_GetMapUnitConversionFactor(ByRef pMap As IMap) As Double
        Dim pUnit As ILinearUnit
        Dim pProjCS As IProjectedCoordinateSystem2
        Dim pSR As ISpatialReference2

        pSR = pMap.SpatialReference

        If TypeOf pSR Is IProjectedCoordinateSystem2 Then
            pProjCS = pSR
            pUnit = pProjCS.CoordinateUnit
            unit_GetMapUnitConversionFactor = pUnit.MetersPerUnit
            unit_GetMapUnitConversionFactor = pUnit.ConversionFactor
        Else
            unit_GetMapUnitConversionFactor = 0
        End If
    End Function
    ''' <summary>
    ''' The z-factor is the z unit's conversion factor divided by the horizontal unit's: a z unit in
    ''' feet over x/y in metres gives 0.3048 / 1 = 0.3048. With no spatial reference on the dataset,
    ''' the focus map's factor is used instead. A reference with no z unit, or one that is not
    ''' projected, assigns nothing, so the function returns 0.
    ''' </summary>
    Public Function unit_CalcZFactor(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pGDS As IGeoDataset) As Double
        Dim pSR As ISpatialReference
        Dim pMap As IMap
        Dim pIDoc As IMxDocument
        Dim pZUnit As ILinearUnit
        Dim pProjCS As IProjectedCoordinateSystem
        Dim pUnit As ILinearUnit
        Dim dbMapUnitConv As Double

        pSR = pGDS.SpatialReference
        If Not pSR Is Nothing Then
            pZUnit = pSR.ZCoordinateUnit
            If Not pZUnit Is Nothing Then
                If TypeOf pSR Is IProjectedCoordinateSystem Then
                    pProjCS = pSR
                    pUnit = pProjCS.CoordinateUnit
                    unit_CalcZFactor = pZUnit.ConversionFactor / pUnit.ConversionFactor
                End If
            End If
        Else
            pIDoc = pApp.Document
            pMap = pIDoc.FocusMap
            dbMapUnitConv = unit_GetMapUnitConversionFactor(pMap)
            unit_CalcZFactor = dbMapUnitConv
        End If
    End Function

    ''' <summary>
    ''' Returns the horizontal unit's ConversionFactor: metres per unit for a projected system and
    ''' radians per unit for a geographic one (about 0.0174533 for degrees). An unknown or any other
    ''' system returns 0.
    ''' </summary>
    Public Function unit_XYFactor(ByRef pGDS As IGeoDataset) As Double
        Dim pSR As ISpatialReference
        Dim pZUnit As ILinearUnit
        Dim pProjCS As IProjectedCoordinateSystem
        Dim pUnit As ILinearUnit
        Dim dbMapUnitConv As Double

        Dim pAngUnit As IAngularUnit
        Dim pGeoCS As IGeographicCoordinateSystem
        Dim pUnknownCS As IUnknownCoordinateSystem

        pSR = pGDS.SpatialReference
        ' ZCoordinateUnit is read before any type test, so pGDS must have a spatial reference.
        pZUnit = pSR.ZCoordinateUnit
        If TypeOf pSR Is IProjectedCoordinateSystem Then
            pProjCS = pSR
            pUnit = pProjCS.CoordinateUnit
            unit_XYFactor = pUnit.ConversionFactor
        ElseIf TypeOf pSR Is IGeographicCoordinateSystem Then
            pGeoCS = pSR
            pAngUnit = pGeoCS.CoordinateUnit
            unit_XYFactor = pAngUnit.ConversionFactor
        ElseIf TypeOf pSR Is IUnknownCoordinateSystem Then
            pUnknownCS = pSR
            unit_XYFactor = 0
        End If
    End Function
    ''' <summary>
    ''' Same as unit_XYFactor but takes the spatial reference directly and returns MetersPerUnit for
    ''' projected systems; pSR must not be Nothing.
    ''' </summary>
    Public Function unit_XYFactor2(ByRef pSR As ISpatialReference) As Double
        Dim pZUnit As ILinearUnit
        Dim pProjCS As IProjectedCoordinateSystem
        Dim pUnit As ILinearUnit
        Dim dbMapUnitConv As Double

        Dim pAngUnit As IAngularUnit
        Dim pGeoCS As IGeographicCoordinateSystem

        pZUnit = pSR.ZCoordinateUnit
        If TypeOf pSR Is IProjectedCoordinateSystem Then
            pProjCS = pSR
            pUnit = pProjCS.CoordinateUnit
            unit_XYFactor2 = pUnit.MetersPerUnit
        ElseIf TypeOf pSR Is IGeographicCoordinateSystem Then
            pGeoCS = pSR
            pAngUnit = pGeoCS.CoordinateUnit
            unit_XYFactor2 = pAngUnit.ConversionFactor
        ElseIf TypeOf pSR Is IUnknownCoordinateSystem Then
            Dim pUnknownCS As IUnknownCoordinateSystem
            pUnknownCS = pSR
            unit_XYFactor2 = 0
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Linear search that returns the 1-based position of the first element equal to vSearchVal,
    ''' counted from the array's lower bound, or -1 if there is none. For bounds 0..3 holding 10,
    ''' 20, 30, 40, searching 30 returns 3.
    ''' </summary>
    Public Function FindValue(ByRef vSearchVal As Object, ByRef IDArry As Object) As Integer
        Dim cnt As Short
        Dim i As Integer
        ' UPGRADE_WARNING: UBound has new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        cnt = UBound(IDArry) - LBound(IDArry) + 1
        i = 1
        Do Until i > cnt
            ' UPGRADE_WARNING: Couldn't resolve default property of object vSearchVal. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            ' UPGRADE_WARNING: Couldn't resolve default property of object IDArry(i). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If vSearchVal = IDArry(LBound(IDArry) + i - 1) Then
                FindValue = i
                Exit Do
            End If
            i = i + 1
        Loop
        ' Only an unsuccessful search leaves i at cnt + 1, because a match exits with i no larger
        ' than cnt.
        If i = cnt + 1 Then FindValue = -1
    End Function

    ''' <summary>
    ''' Copies FieldName from every row, in cursor order, into an Integer array that is returned
    ''' through VB6.CopyArray. The array is sized RowCount + 1 and filled from index 1, so index 0
    ''' stays 0. The field index comes from the first row, so the table needs at least one row.
    ''' </summary>
    Public Function GetFieldValue(ByRef pLayer As ILayer, ByRef FieldName As String)
        Dim pTable As ITable
        pTable = pLayer
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim intVals() As Integer
        pCursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow
        ReDim intVals(pTable.RowCount(Nothing))
        Dim intIdx As Integer
        intIdx = pRow.Fields.FindField(FieldName)
        For i = 1 To pTable.RowCount(Nothing)
            intVals(i) = pRow.Value(intIdx)
            pRow = pCursor.NextRow
        Next
        GetFieldValue = VB6.CopyArray(intVals)
    End Function

    ''' <summary>
    ''' Appends a backslash unless the path already ends with one, so "C:\data" becomes "C:\data\".
    ''' The parameter is ByRef, so the caller's variable is changed as well.
    ''' </summary>
    Private Function EnsureBackslash(ByRef sPath As String) As String
        On Error Resume Next
        If Right(sPath, 1) <> "\" Then
            sPath = sPath + "\"
        End If
        EnsureBackslash = sPath
    End Function

    ''' <summary>
    ''' Trims the input, then strips one leading and one trailing quote, double or single, each
    ''' checked separately. Both '"abc"' and "'abc" become abc, and a lone quote character becomes
    ''' empty. Inner quotes stay. On error, the trimmed input is returned.
    ''' </summary>
    Public Function RemoveQuotes(ByVal sTempExp As Object) As String
        Dim bErr As Short
        Dim sReturnExp As String

        On Error GoTo ErrHandler
        ' UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sTempExp = Trim(sTempExp)
        sReturnExp = sTempExp
        ' UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If sTempExp <> Chr(34) And sTempExp <> Chr(39) Then
            ' UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If Left(Trim(sTempExp), 1) = Chr(34) Or Left(Trim(sTempExp), 1) = Chr(39) Or Right(Trim(sTempExp), 1) = Chr(34) Or Right(Trim(sTempExp), 1) = Chr(39) Then
                ' UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Left(Trim(sTempExp), 1) = Chr(34) Or Left(Trim(sTempExp), 1) = Chr(39) Then sTempExp = Mid(sTempExp, 2)
                ' UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Right(Trim(sTempExp), 1) = Chr(34) Or Right(Trim(sTempExp), 1) = Chr(39) Then
                    ' UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    sTempExp = Mid(sTempExp, 1, Len(sTempExp) - 1)
                End If
                ' UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                RemoveQuotes = sTempExp

            Else

                ' UPGRADE_WARNING: Couldn't resolve default property of object sTempExp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                RemoveQuotes = sTempExp
            End If
        Else
            RemoveQuotes = ""
        End If
        Exit Function
ErrHandler:
        RemoveQuotes = sReturnExp
    End Function

    ''' <summary>
    ''' Applies one raster operation through pMathOp: Plus, Minus, Divide and Times combine
    ''' pInputGDS with pOpGDS, while Int and Float use pInputGDS alone. The output is returned as an
    ''' IRaster.
    ''' </summary>
    Public Function Oper_math(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef pMathOp As IMathSupportOp, ByRef pInputGDS As IGeoDataset, ByRef pOpGDS As IGeoDataset, ByRef eOper As mshMATH_OPER, ByRef bMakeOpGDS As Boolean, Optional ByRef dbConstValue As Double = 1, Optional ByRef bTreatAsInteger As Boolean = True) As IGeoDataset
        ' Performs specific arithmetic operations as specified in arguements
        'arg: eOPer choice of mshMATH_OPER

        On Error GoTo ErrHandler

        Dim pGDS As IGeoDataset
        Dim pOpRaster As IRaster
        Dim pOutGDS As IGeoDataset
        Dim pOutRaster As IRaster

        If bMakeOpGDS = True Then

        End If

        Dim pRSB As IRasterBandCollection
        Dim pRB As IRasterBand

        'Get output raster
        Select Case eOper
            Case mshMATH_OPER.eAdd1
                pOutGDS = pMathOp.Plus(pInputGDS, pOpGDS)
            Case mshMATH_OPER.eSubtract
                pOutGDS = pMathOp.Minus(pInputGDS, pOpGDS)
            Case mshMATH_OPER.eDivide
                pOutGDS = pMathOp.Divide(pInputGDS, pOpGDS)
            Case mshMATH_OPER.eMultiply
                pOutGDS = pMathOp.Times(pInputGDS, pOpGDS)
            Case mshMATH_OPER.eInt
                pOutGDS = pMathOp.Int(pInputGDS)
            Case mshMATH_OPER.eFloat
                pOutGDS = pMathOp.Float(pInputGDS)
            ' An unrecognised eOper shows a message box and returns Nothing.
            Case Else
                MsgBox("Unknown choice")
                Exit Function
        End Select
        ' A Raster output is returned as is; a raster dataset output is turned into the default
        ' raster of its first band's dataset; any other output leaves the result Nothing.
        If TypeOf pOutGDS Is Raster Then
            Dim pRaster As IRaster
            pRaster = New Raster
            pRaster = pOutGDS
            Oper_math = pRaster
        ElseIf TypeOf pOutGDS Is IRasterDataset Then
            pRSB = pOutGDS
            pRB = pRSB.Item(0)
            Oper_math = pRB.RasterDataset.CreateDefaultRaster
        End If
        pRSB = Nothing
        pRB = Nothing
        pRSB = Nothing
        Exit Function
' Any error is shown in a message box and the function returns Nothing instead of raising the
' error to the caller.
ErrHandler:
        MsgBox(Err.Description)
    End Function

    ''' <summary>
    ''' Merges the tables in pArSrce into a new shapefile named OutName in folder OutPath using
    ''' IBasicGeoprocessor.Merge, and returns the new feature class as an ITable. The first element
    ''' supplies both the output geometry type and the table passed to Merge.
    ''' </summary>
    Public Function com_Merge(ByRef pArSrce As IArray, ByRef OutPath As String, ByRef OutName As String) As ITable
        ' Note that all layers for the merge must be feature layers with same geometry type
        ' It is known that merge does not work for all different geometry types.
        ' Produces output in SHP format

        Dim pGP As IBasicGeoprocessor
        Dim pDSName As IDatasetName
        Dim pFCName As IFeatureClassName
        Dim pWSName As IWorkspaceName
        Dim pFC As IFeatureClass
        Dim pTable As ITable
        Dim pGeomType As esriGeometryType

        pTable = pArSrce.Element(0)
        ' The first element must have a field named shape; otherwise FindField returns -1 and
        ' reading the field fails.
        pGeomType = pTable.Fields.Field(pTable.FindField("shape")).GeometryDef.GeometryType
        pFCName = New FeatureClassName
        ' UPGRADE_WARNING: Object pFCName may properly need to be assigned with Set. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        With pFCName
            .FeatureType = esriFeatureType.esriFTSimple
            ' UPGRADE_WARNING:Couldn't resolve default property of object pFCName.ShapeFieldName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            .ShapeFieldName = "Shape"
            .ShapeType = pGeomType
        End With

        pWSName = New WorkspaceName
        With pWSName
            ' The shapefile workspace factory makes OutPath a folder and the output a shapefile
            ' inside it.
            .WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory.1"
            .PathName = OutPath
        End With

        ' The same name object, seen as IDatasetName, receives the output name and workspace that
        ' Merge uses to create the result.
        pDSName = pFCName
        pDSName.Name = OutName
        pDSName.WorkspaceName = pWSName

        pGP = New BasicGeoprocessorClass
        pFC = pGP.Merge(pArSrce, pTable, pFCName)
        com_Merge = pFC
    End Function
End Module
End Namespace
