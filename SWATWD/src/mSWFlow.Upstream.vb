Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module mSWFlow
#Region "Stream Network Functions"
	Public Function ExtractUpstreamFromOutlet(ByRef pOutletFL As IFeatureLayer, ByRef pStreamFL As IFeatureLayer, Optional ByRef bGetOutlet As Boolean = False, Optional ByRef bRemoveMostDownstream As Object = True, Optional ByRef dDistance As Double = 2) As ISelectionSet
		'Extract stream network starting from all downstream point
		'PointID field has ArcID of downstream station in stream network
		'Input outlet
		'Output: stream network or outlet (PointID field)
		'Assume unique ArcID field in stream and it is ordered

		On Error GoTo ErrHandler

		Dim pOutputFeatCur As IFeatureCursor 'Outlet cursor
		Dim pStmFeatCur As IFeatureCursor 'Stream cursor
		Dim vOutFeat As IFeature 'Outlet feature
		Dim vStmFeat As IFeature 'Stream feature
		Dim pStmFC As IFeatureClass 'Stream feature class
		Dim pOutletFS As IFeatureSelection 'Outlet Feature selection
		Dim vValues 'Array of downstream Arcs
		Dim vOutletValues 'Arcs at the outlets
		Dim vValuesTmp 'Temporary array of arcs
		Dim vValuesTo 'Array of from node
		Dim lUpStreamCount As Integer 'Number of upstream Arcs to current Arc
		Dim lNewArcID As Integer 'UpStream Arc ID
		Dim iArc As Short
		Dim iLim As Short
		Dim j As Short
		Dim iToNODE As Short
		Dim iFromNODE As Short
		Dim lFieldIndexFrom As Integer
		Dim nIndex As Integer
		Dim sUIDField As String 'Name of UniqueIDfield
		Dim pFeatSel As IFeatureSelection 'Feature selection
		Dim pSelSet As ISelectionSet 'Selection set
		Dim pRowBuf As IRow
		Dim pOutletInStream As IRow
		Dim pOutputFeat As IFeature
		Dim pOutputTable As ITable
		Dim pStandTable As IStandaloneTable
		Dim pStandTableColl As IStandaloneTableCollection
		Dim pOutletFeatCur As IFeatureCursor
		Dim pPnt As IPoint
		Dim pType As Type
		Dim iNewLim As Short
		Dim iRowCount As Short
		Dim pQFDwn As IQueryFilter
		Dim pFBpolygonFS As IFeatureSelection
		Dim vNext As Object
		Dim iProgCount As Integer 'Feature counter
		Dim bFinish As Boolean
		Dim vVal As Integer
		Dim pOutputFC As IFeatureClass

		Dim pQF As IQueryFilter
		pQF = New QueryFilterClass

		Dim pSelOutlet As ISelectionSet
		pOutletFS = pOutletFL
		pSelOutlet = pOutletFS.SelectionSet

		'Search all outlet
		pSelOutlet.Search(Nothing, False, pOutputFeatCur)

		'Get most downstream Arcs number
		vOutFeat = pOutputFeatCur.NextFeature

		' Holds one stream segment per selected outlet: the segment found within dDistance of the
		' outlet point.
		ReDim vValues(pSelOutlet.Count - 1)
		iArc = 0
		' gxerl marks the stage reached and is passed to ErrHandler to show where a failure
		' happened.
		gxerl = "1"
		While Not vOutFeat Is Nothing
			pPnt = vOutFeat.Shape
			pRowBuf = ExtractFeatureFromOnePointBuff(pStreamFL, pPnt, dDistance)
			' Field 0 of the matched stream row serves as the segment id for the rest of the walk.
			vValues(iArc) = pRowBuf.Value(0)
			iArc = iArc + 1
			vOutFeat = pOutputFeatCur.NextFeature
		End While
		vOutletValues = vValues

		'Get Arc name
		pFeatSel = pStreamFL
		' Field 0 is taken as the unique id field and is used to build the where clauses.
		sUIDField = pStreamFL.FeatureClass.Fields.Field(0).Name

		'Select all features
		pFeatSel.Clear()
		pSelSet = pFeatSel.SelectionSet()
		pStmFC = pStreamFL.FeatureClass

		pOutputTable = pStreamFL
		' iRowCount and the loop indices are Short, so a table with more than 32767 rows overflows
		' and goes to the error handler.
		iRowCount = pOutputTable.RowCount(Nothing)
		' Holds every segment upstream of one pass. It is sized to the stream row count because
		' one pass cannot return more segments than the table holds.
		ReDim vValuesTo(iRowCount)
		Dim bFin As Boolean
		bFin = False
		gxerl = "2"
		' Each pass replaces the list of segments with all segments directly upstream of them,
		' giving a breadth-first walk. The walk stops only on a pass where no segment in the list
		' has any upstream match; k counts the ones without a match.
		While bFin = False
			k = 0
			j = 0
			iLim = UBound(vValues) - LBound(vValues)

			For iArc = 0 To iLim 'Locate all features in the array
				pQF.WhereClause = sUIDField & "=" & Trim(Str(vValues(iArc)))
				pStmFeatCur = pStmFC.Search(pQF, False)
				pRowBuf = pStmFeatCur.NextFeature()
				If System.Runtime.InteropServices.Marshal.IsComObject(pStmFeatCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pStmFeatCur)
				pStmFeatCur = Nothing

				' The field just before TO_NODE is read as the other node of the segment, so this
				' depends on the field order of the stream table. Reordering the fields changes
				' which segments get followed upstream.
				lFieldIndexFrom = pRowBuf.Fields.FindField("TO_NODE")

				iFromNODE = pRowBuf.Value(lFieldIndexFrom)
				iToNODE = pRowBuf.Value(lFieldIndexFrom - 1)

				' Selection sets hold object IDs, so this works only while the field 0 values are
				' object IDs.
				pSelSet.Add(vValues(iArc))

				pQF.WhereClause = "TO_NODE=" & Str(iToNODE)
				vValuesTmp = Table_GetFieldValues(pStreamFL, pQF, sUIDField)

				If IsArray(vValuesTmp) Then
					iNewLim = UBound(vValuesTmp) - LBound(vValuesTmp)
					For i = 0 To iNewLim
						vValuesTo(j + i) = vValuesTmp(i)
					Next
					j = j + iNewLim + 1
				Else
					k = k + 1
					If k = iLim + 1 Then bFin = True
				End If
			Next
			If bFin = False Then
				vValues = Nothing
				vValues = vValuesTo
				' The pass buffer is recreated empty before the next pass, so ids from this pass
				' cannot leak into the next frontier.
				ReDim vValuesTo(iRowCount) 'Resize array
				vValues = ResizeArray(vValues)
			End If
		End While

		gxerl = "3"
		Dim KK As Short
		If bGetOutlet = False Then
			' Drops the segments that carry the outlets, so the result holds only what lies
			' upstream of them.
			If bRemoveMostDownstream = True Then
				For KK = 0 To pSelOutlet.Count - 1
					pSelSet.RemoveList(1, vOutletValues(KK))
				Next
			End If

			ExtractUpstreamFromOutlet = pSelSet
		Else
			Dim pQFOutlet As IQueryFilter
			pQFOutlet = New QueryFilterClass
			Dim pFeat As IFeature
			Dim pPOSCur As IFeatureCursor

			Dim pPOS As IFeatureSelection
			pPOS = pOutletFL
			Dim pputFeatSet As ISelectionSet
			pputFeatSet = pPOS.SelectionSet

			' Outlets whose PointID equals the ArcID of a selected segment are added to the outlet
			' layer's own selection. The outlets selected before the call stay selected.
			pSelSet.Search(Nothing, False, pStmFeatCur)
			vStmFeat = pStmFeatCur.NextFeature()

			nIndex = vStmFeat.Fields.FindField("ArcID")
			While Not vStmFeat Is Nothing
				vVal = 0
				pQFOutlet.WhereClause = "PointID=" & Str(vStmFeat.Value(nIndex))
				' A recycling cursor is used because only the first matching outlet of each
				' segment is read.
				pOutputFeatCur = pOutletFL.Search(pQFOutlet, True)
				pOutputFeat = pOutputFeatCur.NextFeature()
				If Not pOutputFeat Is Nothing Then
					pFeat = pOutputFeat
					pputFeatSet.Add(pFeat.Value(0))
				End If
				If Not pOutputFeatCur Is Nothing Then
					' The cursor is released on every loop pass, so no per-segment cursors stay
					' open until the loop ends.
					If System.Runtime.InteropServices.Marshal.IsComObject(pOutputFeatCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pOutputFeatCur)
					pOutputFeatCur = Nothing
					System.GC.Collect()
				End If
				vStmFeat = pStmFeatCur.NextFeature()
			End While
			ExtractUpstreamFromOutlet = pputFeatSet

			pPOS = Nothing
			pputFeatSet = Nothing
			pPOSCur = Nothing
			pFeat = Nothing
			pQFOutlet = Nothing
		End If
		gxerl = "4"
		pQF = Nothing
		pStandTable = Nothing
		pStandTableColl = Nothing
		pRowBuf = Nothing
		pSelSet = Nothing
		pFBpolygonFS = Nothing
		pOutputFC = Nothing
		pOutletFS = Nothing
		pStmFC = Nothing
		pFeatSel = Nothing
		pStmFeatCur = Nothing
		pOutputTable = Nothing
		pQFDwn = Nothing
		pOutletInStream = Nothing
		pOutletFeatCur = Nothing
		vOutletValues = Nothing
		Exit Function
ErrHandler:
		ErrHandler(Err.Number, Err.Description, "mAnalysis: dbVal " & vVal & ": PointID = " & If(vStmFeat Is Nothing, "", vStmFeat.Value(nIndex)), "ExtractUpstreamFromOutlet", gxerl)
	End Function

	Public Function ExtractUpstreamFromOutlet2(ByRef pPnt As IPoint, ByRef pStreamFL As IFeatureLayer, ByRef dDistance As Double) As ISelectionSet
		'Extract stream network from a given point of stream Feature Layer
		'Input: a point; a stream layer
		'Output: Selection set of stream network

		On Error GoTo ErrHandler

		Dim pQFDwn As IQueryFilter
		pQFDwn = New QueryFilterClass

		Dim pOutletFeat As IFeature
		Dim pOutputFeatCur As IFeatureCursor
		Dim vValues 'Array of downstream Arcs
		Dim vValuesTmp 'Temporary array of arcs
		Dim vValuesTo() 'Array of from node
		Dim lUpStreamCount As Integer 'Number of upstream Arcs to current Arc
		Dim lNewArcID As Integer 'UpStream Arc ID
		Dim i As Short
		Dim j As Short
		Dim iLim As Short
		Dim iNewLim As Short
		Dim iRowCount As Short
		Dim iToNODE As Short
		Dim iFromNODE As Short
		Dim lFieldIndexFrom As Integer
		Dim sUIDField As String 'Name of UniqueIDfield
		Dim pFeatSel As IFeatureSelection 'Feature selection
		Dim pFLDwn As IFeatureLayer 'Downstream feature layer
		Dim pFBDwn As IFeatureBuffer 'Feature buffer
		Dim pFbar As frmCalcProgress2
		Dim pSelSet As ISelectionSet 'Selection set
		Dim pRowBuf As IRow
		Dim pStreamInputFL As IFeatureLayer
		Dim pOutletInStream As IRow
		Dim pOutputFeat As IFeature
		Dim pOutputFC As IFeatureClass
		Dim pStreamFC As IFeatureClass
		Dim pOutputTable As ITable
		Dim pType As Type
		Dim pFBpolygonLayer As IFeatureLayer
		Dim vNext As Object
		Dim iProgCount As Integer 'Feature counter
		Dim bFinish As Boolean
		Dim vVal As Object
		Dim m As Short
		ReDim vValues(0)

		pStreamFC = pStreamFL.FeatureClass
		pOutletFeat = GetLineFeatureNearPoint(pStreamFC, pPnt, dDistance)
		' When no line lies within dDistance of the point, the user is told and the function
		' returns without walking the network.
		If pOutletFeat Is Nothing Then
			MsgBox("No stream on the point", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ArcSWAT")
			GoTo Handler
		Else
			vValues(0) = pOutletFeat.Value(0)
		End If

		'Select all features
		pFeatSel = pStreamFL
		pFeatSel.Clear()
		pSelSet = pFeatSel.SelectionSet()

		'Array for output Arc ID
		Dim vOutputValues
		pOutputFC = pStreamFL.FeatureClass
		pOutputTable = pStreamFL
		iRowCount = pOutputTable.RowCount(Nothing)
		ReDim vOutputValues(iRowCount)
		bFinish = False
		While bFinish = False
			k = 0
			j = 0
			i = 0
			iLim = UBound(vValues) - LBound(vValues)
			For j = 0 To iLim 'Locate all features in the array
				' Unlike ExtractUpstreamFromOutlet, this walk matches on ObjectID rather than
				' field 0. It follows TO_NODE equal to the current segment's from node.
				pQFDwn.WhereClause = "ObjectID=" & Trim(Str(vValues(j)))
				pOutputFeatCur = pOutputFC.Search(pQFDwn, False)
				pRowBuf = pOutputFeatCur.NextFeature()
				If System.Runtime.InteropServices.Marshal.IsComObject(pOutputFeatCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pOutputFeatCur)
				lFieldIndexFrom = pRowBuf.Fields.FindField("TO_NODE")
				iToNODE = pRowBuf.Value(lFieldIndexFrom)
				iFromNODE = pRowBuf.Value(lFieldIndexFrom - 1)

				pSelSet.Add(vValues(j))

				pQFDwn.WhereClause = "TO_NODE=" & Str(iFromNODE)
				vValuesTmp = Table_GetFieldValues(pStreamFL, pQFDwn, "ObjectID")

				If IsArray(vValuesTmp) Then
					iNewLim = UBound(vValuesTmp) - LBound(vValuesTmp)
					For m = 0 To iNewLim
						vOutputValues(i + m) = vValuesTmp(m)
					Next
					i = i + iNewLim + 1
				Else
					k = k + 1
					If k = iLim + 1 Then bFinish = True
				End If
			Next

			If bFinish = False Then
				vValues = Nothing
				vValues = vOutputValues
				ReDim vOutputValues(iRowCount) 'Resize array
				vValues = ResizeArray(vValues)
			End If
		End While
		ExtractUpstreamFromOutlet2 = pSelSet
Handler:
		pQFDwn = Nothing
		pRowBuf = Nothing
		pSelSet = Nothing
		pOutputFC = Nothing
		pFeatSel = Nothing
		pOutputFeatCur = Nothing
		pOutputTable = Nothing
		vValues = Nothing
		vOutputValues = Nothing
		vValuesTmp = Nothing
		Exit Function
ErrHandler:
		MsgBox(Err.Description, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "CreateTable")
		GoTo Handler
	End Function

	''' <summary>
	''' Returns GRID_CODEs in breadth-first order. For example, outlet 5 with upstream segments 3
	''' and 4 gives 5, 3, 4, followed by the segments upstream of 3 and then those upstream of 4.
	''' </summary>
	Public Function UpstreamNumberingFromOutlet(ByRef pOutletFL As IFeatureLayer, ByRef pStreamFL As IFeatureLayer)
		'Order all upstream Arcs from most downstream stations

		On Error GoTo ErrHandler

		Dim pQFDwn As IQueryFilter
		pQFDwn = New QueryFilterClass

		Dim vOutletID
		Dim lFeatCount As Short
		Dim lOutputCount As Integer 'Index of next ordered Arc
		Dim pOutletFeat As IFeature
		Dim pOutputFeatCur As IFeatureCursor
		Dim pOutletFS As IFeatureSelection
		Dim pOrderFS As IFeatureSelection
		Dim pOrderTable As IFeatureClass
		Dim pTable As ITable
		Dim vValues() 'Array of downstream Arcs
		Dim vValuesTmp 'Temporary array of arcs
		Dim vValuesTo 'Array of from node
		Dim vOutputValues() 'Ordered Arc ID
		Dim lUpStreamCount As Integer 'Number of upstream Arcs to current Arc
		Dim lNewArcID As Integer 'UpStream Arc ID
		Dim j As Short
		Dim m As Short
		Dim iLim As Short
		Dim iToNODE As Short
		Dim iFromNODE As Short
		Dim vFldIdx As Integer
		Dim lFieldIndexFrom As Integer
		Dim sUIDField As String 'Name of UniqueIDfield
		Dim pFeatSel As IFeatureSelection 'Feature selection
		Dim pSelSet As ISelectionSet 'Selection set
		Dim pFbar As frmCalcProgress2
		Dim pRowBuf As IRow
		Dim vNextID As Object
		Dim iNewLim As Short
		Dim iRowCount As Short
		Dim iProgCount As Integer 'Feature counter
		Dim bFinish As Boolean
		Dim vVal
		Dim vNext

		vOutletID = Table_GetValueFromSelectedFeature(pOutletFL, "GRID_CODE")
		lFeatCount = UBound(vOutletID) - LBound(vOutletID) + 1

		vNextID = vOutletID
		'Select all features
		pOutletFS = pOutletFL
		pFeatSel = pStreamFL
		pFeatSel.Clear()
		pSelSet = pFeatSel.SelectionSet()

		'Get Arc name
		pOrderTable = pStreamFL.FeatureClass

		pTable = pStreamFL
		iRowCount = pTable.RowCount(Nothing)
		ReDim vValuesTo(iRowCount)
		' Sized to the row count plus one, so the order can hold every segment exactly once.
		ReDim vOutputValues(iRowCount)
		bFinish = False
		While bFinish = False
			k = 0
			j = 0
			iLim = UBound(vNextID) - LBound(vNextID)
			For m = 0 To iLim 'Locate all features in the array
				pQFDwn.WhereClause = "GRID_CODE=" & Str(vNextID(m))
				pOutputFeatCur = pOrderTable.Search(pQFDwn, False)
				pRowBuf = pOutputFeatCur.NextFeature()

				lFieldIndexFrom = pRowBuf.Fields.FindField("TO_NODE")
				iToNODE = pRowBuf.Value(lFieldIndexFrom)
				iFromNODE = pRowBuf.Value(lFieldIndexFrom - 1)

				vOutputValues(lOutputCount) = CInt(vNextID(m))

				pQFDwn.WhereClause = "TO_NODE=" & Str(iFromNODE)
				vNext = Table_GetFieldValues(pStreamFL, pQFDwn, "GRID_CODE")

				If IsArray(vNext) Then
					iNewLim = UBound(vNext) - LBound(vNext)
					For i = 0 To iNewLim
						vValuesTo(j + i) = vNext(i)
					Next
					j = j + iNewLim + 1
				Else
					k = k + 1
					If k = iLim + 1 Then bFinish = True
				End If
				' lOutputCount is never reset between passes, so each generation is appended after
				' the one before it.
				lOutputCount = lOutputCount + 1
			Next
			If bFinish = False Then
				vNextID = Nothing
				vNextID = vValuesTo
				ReDim vValuesTo(iRowCount) 'Resize array
				vNextID = ResizeArray(vNextID)
			End If
		End While
		' A copy is returned, so the caller never shares the working array.
		UpstreamNumberingFromOutlet = VB6.CopyArray(vOutputValues)
		Exit Function
ErrHandler:
		MsgBox(Err.Description, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "CreateTable")
	End Function

	''' <summary>
	''' Deletes every feature in the given selection set; nothing here compares ArcIDs with
	''' OutputNET.
	''' </summary>
	Public Sub DeleteUnnecessaryStream(ByRef pHEFL As IFeatureLayer, ByRef pHESelSet As ISelectionSet)
		'Delete Arcs whose ArcIDs != OutputNET value in HEFL
		Dim pFeat As IFeature
		Dim pOutputFeatCur As IFeatureCursor
		Dim pSelSet As ISelectionSet

		pSelSet = pHESelSet
		pSelSet.Search(Nothing, False, pOutputFeatCur)
		pFeat = pOutputFeatCur.NextFeature()
		While Not pFeat Is Nothing
			pFeat.Delete()
			pFeat = pOutputFeatCur.NextFeature()
		End While
	End Sub

#End Region

End Module
