' Cleans up a stream network and the layers derived from it after outlets have been removed.
' RemoveDeletedOutletStreamsOld scans every stream and deletes headwater streams that have no
' matching outlet point. It merges each stream that has upstream neighbours but no outlet into its
' downstream neighbour, and repeats whole passes until a pass makes no merge.
' DeleteUnnessaryObjects goes through a selection of streams and deletes, for each one, the
' watershed polygon at its outlet point, the outlet point itself unless its Type is "W", and the
' stream. Both procedures match streams to outlet points by comparing the stream's ArcID with the
' point's POINTID, and link streams to each other through FROM_NODE and TO_NODE values.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.NetworkAnalystTools
Imports ESRI.ArcGIS.NetworkAnalyst
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports Microsoft.VisualBasic.Compatibility.VB6

Imports System.Math
Imports ESRI.ArcGIS.Analyst3D
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.SystemUI

Partial Module mSWFlow

    Public Sub RemoveDeletedOutletStreamsOld(ByRef pHEFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pMPFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pApp As ESRI.ArcGIS.Framework.IApplication, strDatabase As String)
        '*******************************************************************************************************
        'Purpose: remove Mapping outlet that has no streamline
        'Date of Creation: 04/07/2014
        'Input: Mapping outlet layer
        'Output: deleted point
        '***********************************************************************************************************
        Dim bvalid As Boolean = False
        ' Each pass scans all streams. A merge sets bvalid back to False, so another full pass
        ' runs, because the merged stream may itself need merging again. The loop ends only after
        ' a pass with no merge.
        Do Until bvalid = True
            bvalid = True

            bvalid = True

            Dim Arc_Field As Integer
            Dim pFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
            pFCursor = pHEFL.Search(Nothing, False)

            Dim pHEF As ESRI.ArcGIS.Geodatabase.IFeature
            Dim pMPCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
            Dim pMPQF As ESRI.ArcGIS.Geodatabase.IQueryFilter
            pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            Dim pMPF As ESRI.ArcGIS.Geodatabase.IFeature


            Dim pTemp As ESRI.ArcGIS.Geodatabase.IFeatureCursor
            Dim pTempFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
            Dim pTempF As ESRI.ArcGIS.Geodatabase.IFeature

            pHEF = pFCursor.NextFeature
            ' Field indexes are read from the first stream, so the layer is expected to hold at
            ' least one feature. The same indexes are then reused for the upstream, downstream and
            ' newly created features of this class.
            Arc_Field = pHEF.Fields.FindField("ArcID")
            Dim From_Field, To_Field As Integer
            From_Field = pHEF.Fields.FindField("FROM_NODE")
            To_Field = pHEF.Fields.FindField("TO_NODE")

            Dim Code_Field As Integer
            Code_Field = pHEF.Fields.FindField("GRID_CODE")

            Do Until pHEF Is Nothing
                Dim to_node, from_node, arc_value As Integer
                from_node = pHEF.Value(From_Field)
                to_node = pHEF.Value(To_Field)
                arc_value = pHEF.Value(Arc_Field)

                pTempFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
                ' An upstream stream is one whose TO_NODE equals this stream's FROM_NODE. Only
                ' whether such a stream exists is used, not which one it is.
                pTempFilter.WhereClause = "TO_NODE = " & from_node

                pTemp = pHEFL.Search(pTempFilter, False)
                pTempF = pTemp.NextFeature
                ' Each cursor is released as soon as its one row has been read, so no COM cursor
                ' stays open across iterations.
                If Marshal.IsComObject(pTemp) Then Marshal.ReleaseComObject(pTemp)

                ' No upstream stream means this is a headwater arc. It is kept only if some outlet
                ' point has a POINTID equal to its ArcID.
                If pTempF Is Nothing Then
                    ' Str puts a leading space before a positive number, so ArcID 10 gives
                    ' "POINTID= 10", which is still a valid comparison.
                    pMPQF.WhereClause = "POINTID=" + Str(pHEF.Value(Arc_Field))
                    pMPCur = pMPFL.Search(pMPQF, False)
                    pMPF = pMPCur.NextFeature
                    If Marshal.IsComObject(pMPCur) Then Marshal.ReleaseComObject(pMPCur)
                    If pMPF Is Nothing Then
                        'if the stream is totally a deleted arc and it is not mapped as an outlet, delete the deleted arc
                        pHEF.Delete()
                    End If
                Else

                    pMPQF.WhereClause = "POINTID=" + Str(pHEF.Value(Arc_Field))
                    pMPCur = pMPFL.Search(pMPQF, False)
                    pMPF = pMPCur.NextFeature
                    If Marshal.IsComObject(pMPCur) Then Marshal.ReleaseComObject(pMPCur)

                    ' A stream that has upstream neighbours but no outlet of its own is joined to
                    ' its downstream stream, so the junction without an outlet disappears.
                    If pMPF Is Nothing Then

                        pTempFilter = New ESRI.ArcGIS.Geodatabase.QueryFilter
                        ' The downstream stream is the one whose FROM_NODE equals this stream's
                        ' TO_NODE. The most downstream stream has none and is left as it is.
                        pTempFilter.WhereClause = "FROM_NODE = " & to_node

                        pTemp = pHEFL.Search(pTempFilter, False)
                        pTempF = pTemp.NextFeature
                        If Marshal.IsComObject(pTemp) Then Marshal.ReleaseComObject(pTemp)
                        If Not pTempF Is Nothing Then
                            Dim from_node_1, arc_value_1 As Integer
                            Dim to_node_1 As Integer
                            Dim Code_Value_1 As Integer
                            ' from_node_1 receives the downstream stream's ArcID, which becomes
                            ' the merged feature's ArcID. For example, this stream (ArcID 10,
                            ' FROM_NODE 3, TO_NODE 5) and its downstream stream (ArcID 12,
                            ' FROM_NODE 5, TO_NODE 8, GRID_CODE 4) give a merged feature with
                            ' ArcID 12, FROM_NODE 3, TO_NODE 8 and GRID_CODE 4.
                            from_node_1 = pTempF.Value(Arc_Field)

                            to_node_1 = pTempF.Value(To_Field)
                            Code_Value_1 = pTempF.Value(Code_Field)

                            Dim bEditValid As Boolean
                            Dim pEditor As ESRI.ArcGIS.Editor.IEditor
                            pEditor = Editor_GetEditor(pApp)
                            bEditValid = Editor_StartEditing(pHEFL, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline, pEditor, pApp)
                            ' If editing cannot start, the whole procedure returns at once. Merges
                            ' already saved stay in place and the remaining streams are not
                            ' processed.
                            If bEditValid = False Then
                                Exit Sub
                            End If
                            Dim pTopo As ESRI.ArcGIS.Geometry.ITopologicalOperator
                            Dim pTopogeo As ESRI.ArcGIS.Geometry.IGeometry
                            pTopo = pHEF.ShapeCopy
                            ' The union of the two shape copies becomes the single line geometry
                            ' of the new feature. The source features are left unchanged until
                            ' they are deleted below.
                            pTopogeo = pTopo.Union(pTempF.ShapeCopy)
                            Dim pNewFeature As IFeature
                            pNewFeature = pHEFL.FeatureClass.CreateFeature()
                            pNewFeature.Shape = pTopogeo
                            pNewFeature.Value(Arc_Field) = from_node_1
                            pNewFeature.Value(From_Field) = from_node
                            pNewFeature.Value(To_Field) = to_node_1
                            pNewFeature.Value(Code_Field) = Code_Value_1
                            ' The new feature is stored before both source streams are deleted,
                            ' and StopEditing(True) saves each merge as its own edit session.
                            pNewFeature.Store()
                            pHEF.Delete()
                            pTempF.Delete()
                            pEditor.StopEditing(True)
                            bvalid = False
                        End If

                    End If

                End If
                pHEF = pFCursor.NextFeature

                pTemp = Nothing
                ' A collection is forced on every iteration to reclaim discarded COM wrappers
                ' during the long scan.
                System.GC.Collect()
            Loop
            pFCursor = Nothing
            pMPCur = Nothing
            pMPQF = Nothing
        Loop


    End Sub

    Public Sub DeleteUnnessaryObjects(ByRef pMPFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pWSDFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pHEFL As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pHESelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet)
        '*******************************************************************************************************
        'Purpose: remove any watershed deliniation for non-outlet
        'Date of Creation: 10/30/2014
        'Inputs:      Mapping outlet layer
        'Outputs:     delete redundant features
        '***********************************************************************************************************
        Dim pFCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor

        Dim pHEF As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pMPCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pMPQF As ESRI.ArcGIS.Geodatabase.IQueryFilter
        pMPQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
        Dim pMPF As ESRI.ArcGIS.Geodatabase.IFeature


        'get the selected sreamfeatureclass before it gets deleted
        pHESelSet.Search(Nothing, False, pFCursor)
        ' The ArcID index comes from the first selected stream, so the selection is expected to be
        ' non-empty.
        pHEF = pFCursor.NextFeature
        Dim Arc_Field, POINTTYPEField As Integer
        Arc_Field = pHEF.Fields.FindField("ArcID")
        pMPCur = pMPFL.Search(Nothing, False)
        ' The Type field index is read from the first outlet point, so the outlet layer is
        ' expected to hold at least one feature. That cursor is released straight away.
        POINTTYPEField = pMPCur.NextFeature.Fields.FindField("Type")
        If Marshal.IsComObject(pMPCur) Then Marshal.ReleaseComObject(pMPCur)
        Do Until pHEF Is Nothing

            'Search for the corresponding mapping outlet point
            'First, set the filter
            pMPQF.WhereClause = "POINTID=" + Str(pHEF.Value(Arc_Field))
            ' Every selected stream is expected to have a matching outlet point, because that
            ' point's Shape and Type are used below without a check.
            pMPCur = pMPFL.Search(pMPQF, False)
            'And get the matching mapping outlet feature
            pMPF = pMPCur.NextFeature
            If Marshal.IsComObject(pMPCur) Then Marshal.ReleaseComObject(pMPCur)

            'Delete the delineated watershed polygons for stream deleted in stream network
            Dim pWSDF As IFeature
            ' The polygon removed is whichever feature ExtractFeatureFromOnePoint returns for the
            ' outlet's point location.
            pWSDF = ExtractFeatureFromOnePoint(pWSDFL, CType(pMPF.Shape, IPoint))
            pWSDF.Delete()

            ' With Option Strict Off, this comparison of the field value with "W" is resolved at
            ' run time.
            If pMPF.Value(POINTTYPEField) <> "W" Then
                'only when the outlet is not a mandatory outlet (if it is, do nothing)
                pMPF.Delete()
            End If

            'delete the current arc
            pHEF.Delete() : pHEF = pFCursor.NextFeature
        Loop

    End Sub

End Module
