' Builds a stream raster for burning into a DEM from one or more line tables, chosen by the
' caller's burn-in option. For Reach File V3 and NHD inputs the tables are first split into
' flowing-water reaches and other reaches, and both sets are exported as shapefiles under
' sOutShapePath. The other options use the given tables as they are. The flowing-water tables are
' merged when there is more than one, checked to be polylines, wrapped in a layer and converted to
' a grid over the envelope pMask using settings from the DEM. Failures show a message box or go to
' the shared error handler, and the function then returns Nothing.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Editor
Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataManagementTools

Partial Module mSWFlow
	
	''' <summary>
	''' Returns the rasterized reaches. It returns Nothing when no flowing-water table is found,
	''' when an export or merge fails, when the merged table is not a polyline, when no layer is
	''' produced, or when an error is raised.
	''' </summary>
	Public Function createBurnInStream(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef eSelectedOption As mSWGlobal.mxeBurnIn, ByRef pArFTab0 As IArray, ByRef sOutShapePath As String, ByRef sOutGridPath As String, ByRef sOutFileName As String, ByRef pDEMR As IRaster, ByRef pMask As IEnvelope) As IGeoDataset
		'U get the mask of the watershed from  watchtab Envelope property and
		'return a flowingwaterstreamsgrid
		On Error GoTo ErrHandler
		
		Dim iPos As Short
		Dim pFTab1 As ITable
		Dim pMFTab As ITable
		Dim pMFTabN As ITable
		Dim pFeat As IFeature
		Dim pVALityLayer As IFeatureLayer
		Dim pFeatLayer As IFeatureLayer
		Dim iFlaglayer As Integer
		Dim pFtab As ITable
		Dim pDesataset As IDataset
		Dim pName As IDatasetName
		Dim pDEMDs As IGeoDataset
		Dim pDEMF As IFeature
		Dim pRasterAnalysisEnvironment As IRasterAnalysisEnvironment
		Dim pFldName As String
		Dim pNtoMFDs As ITable
		Dim pConvOP As IConversionOp
		Dim pRHelp As IRasterConvertHelper
		Dim pRow As IRow
		Dim pCur As ICursor
		Dim pFieldCOMID As Integer
		Dim pFieldLevel As Integer
		Dim pDsCOMIDValue As Object
		Dim pDsNextCOMIDValue As Object
		Dim pQF As IQueryFilter
		Dim pFSel As IFeatureSelection
		Dim pFsset As ISelectionSet
		Dim pFSDs As IGeoDataset
		Dim pWork As Object
		Dim pHMDs As IGeoDataset
		Dim pHMDsN As IGeoDataset
		Dim pHMF As IFeature
		Dim pHMFN As IFeature
		Dim pDsCOMIDValue1 As Object
		Dim pDsCOMIDValue2 As Object
		Dim aRecData(5) As Object
		Dim aRecDSN As Object
		Dim aRecUPS As Object
		Dim aRecUPSN As Object
		Dim pDsDirectValue As Object
		Dim pNum As String
		Dim pCOMid As String
		Dim vbKey As Object
		Dim lFld As Short
		Dim pPFGF As IGeoFeatureLayer
		Dim pTab As ITable
		Dim pFC As IFeatureClass
		Dim iType As Short
		Dim iFlag As Integer
		Dim pLayer As IGeoFeatureLayer
		Dim pFields As IFields
		Dim pF As IField
		Dim pMesg As String
		Dim pWhichCatalog As String
		Dim bValue As Boolean
		Dim pPath As String
		Dim iResult, iResultN As mAGUtil.mxeProgIDType
		Dim pQFilter As IQueryFilter
		Dim pUID As UID
		Dim lfl As Short
		Dim pTFieldName As Object
		Dim pFieldNewComIDName As Object
		Dim pWaterPath As String
		Dim pFTab0 As Object
		Dim pRaster As IRaster
		Dim pDsNextValue As String
		Dim pUpsNextValue As String
		
		'UPGRADE_WARNING: Dictionary has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		Dim pDic As Scripting.IDictionary
		
		Dim pArFTab As IArray
		Dim pArFDs As IArray
		Dim pArFTabN As IArray
		Dim pQD As IQueryFilter
		Dim pArFileFTabN As IArray
		Dim pFTabN As ITable
		Dim pFDsN As IDataset
		Dim pFDsNN As IDataset
		Dim pDataN As IDataset
		
		' Fresh arrays are created here, but the DSN and RFV1 branches, and the Else branch,
		' replace pArFTab with the caller's own array object.
		pArFTab = New ESRI.ArcGIS.esriSystem.Array
		pArFDs = New ESRI.ArcGIS.esriSystem.Array
		pArFTabN = New ESRI.ArcGIS.esriSystem.Array
		pArFileFTabN = New ESRI.ArcGIS.esriSystem.Array
		pQD = New QueryFilter
		
		Select Case eSelectedOption
			Case mSWGlobal.mxeBurnIn.mxeBurnIn_DSN, mSWGlobal.mxeBurnIn.mxeBurnIn_RFV1
				pArFTab = pArFTab0
				pArFTabN.RemoveAll()
				pFTab0 = pArFTab0.Element(0)
				
			Case mSWGlobal.mxeBurnIn.mxeBurnIn_RFV3
				
				pArFTab.RemoveAll()
				pArFTabN.RemoveAll()
				pWaterPath = "Reach File, V3"
				' The loop stops at the first table that lacks ReachType. If no table lacks it,
				' iFlaglayer keeps the last table's field index and iFlag becomes 1, so selection
				' uses ReachType. With an empty array iFlaglayer stays 0, which also gives iFlag
				' 1.
				For iPos = 0 To pArFTab0.Count - 1
					pFTab1 = pArFTab0.Element(iPos)
					iFlaglayer = pFTab1.Fields.FindField("ReachType")
					If iFlaglayer = - 1 Then
						pNtoMFDs = pFTab1
						Exit For
					End If
				Next 
				
				If iFlaglayer <> - 1 Then
					iFlag = 1
				Else
					If iFlaglayer = - 1 Then
						' This repeats the same test with Primary. iFlag becomes 2 only when every
						' table has a Primary field; otherwise the check below ends the function.
						For iPos = 0 To pArFTab0.Count - 1
							pFTab1 = pArFTab0.Element(iPos)
							iFlaglayer = pFTab1.Fields.FindField("Primary")
							If iFlaglayer = - 1 Then
								pNtoMFDs = pFTab1
								pWaterPath = pWaterPath & "Pacific Northwest"
								
								Exit For
							End If
						Next 
						If iFlaglayer <> - 1 Then
							iFlag = 2
						End If
					End If
				End If
				
				If iFlaglayer = - 1 Then
					MsgBox("Reach File V3 with fields not as usual", MsgBoxStyle.Critical)
					Exit Function
				End If
				
				' Each table is filtered twice with the same clause, once with False and once with
				' True as the last argument. The results go to Rf3<n>.shp and Rf3Not<n>.shp, n being
				' the table's position. Only the first set feeds the burn-in grid.
				For iPos = 0 To pArFTab0.Count - 1
					pTab = pArFTab0.Element(iPos)
					' The where clauses pick the reaches exported as Rf3 files. They are shapefile
					' field syntax, so they depend on the field names found above.
					If iFlag = 1 Then
						pQD.WhereClause = "Reachtype='F' or Reachtype='R' " & "or ReachType='S' or Reachtype='T' or ReachType='X'or ReachType='Z'"
					ElseIf iFlag = 2 Then 
						pQD.WhereClause = "Primary = 412 or Primary = 413 or Primary = 414 or Primary = 420"
					End If
					pFsset = mAGUtil.sel_UpdateFeatureSelection(pApp, pTab, pQD, False)
					If pFsset.Count <> 0 Then
						' Each table gets its own export name, and any earlier file of that name is deleted
						' first or the export would collide with it.
						Call mAGUtil.ws_deletefile(pApp, sOutShapePath, "Rf3" & CStr(iPos) & ".shp")
						pMFTab = mAGUtil.fc_exportds(pApp, pTab, sOutShapePath, "Rf3" & CStr(iPos) & ".shp", pFsset, mAGUtil.mxeProgIDType.mxeProgIDTypeShape, True)
						pArFTab.Add(pMFTab)
					End If
					pFsset = mAGUtil.sel_UpdateFeatureSelection(pApp, pTab, pQD, True)
					If pFsset.Count <> 0 Then
						Call mAGUtil.ws_deletefile(pApp, sOutShapePath, "Rf3Not" & CStr(iPos) & ".shp")
						pMFTabN = mAGUtil.fc_exportds(pApp, pTab, sOutShapePath, "Rf3Not" & CStr(iPos) & ".shp", pFsset, mAGUtil.mxeProgIDType.mxeProgIDTypeShape, True)
						pArFTabN.Add(pMFTabN)
					End If
					pFsset = mAGUtil.sel_UpdateFeatureSelection(pApp, pTab, Nothing, False)
				Next 
				
				
			Case mSWGlobal.mxeBurnIn.mxeBurnIn_NHD
				pArFTab.RemoveAll()
				pArFTabN.RemoveAll()
				
				'UPGRADE_WARNING: New has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36F-6DDAEA372e21"'
				pDic = New Scripting.Dictionary
				
				' The dictionary is created once, outside this loop, so it collects Com_ID keys
				' from every table. A Com_ID that is already present, from this table or an
				' earlier one, makes Add raise an error, which ends the function through
				' ErrHandler.
				For iPos = 0 To pArFTab0.Count - 1
					pFTab1 = pArFTab0.Element(iPos)
					pDesataset = pFTab1
					pName = pDesataset.FullName
					' A Nothing filter puts every row in the ID set, so the whole table is copied
					' as rflow under sOutShapePath. That copy is read below for Direction and the
					' Com_Id_1 and Com_Id_2 links.
					pFsset = pFTab1.Select(Nothing, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, pWork)
					'UPGRADE_WARNING: Couldn't resolve default property of object pName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					pNum = "rflow"
					pCOMid = sOutShapePath
					pFTabN = mAGUtil.fc_exportds(pApp, pFTab1, pCOMid, pNum, pFsset, mAGUtil.mxeProgIDType.mxeProgIDTypeShape, True)
					If pFTabN Is Nothing Then
						MsgBox("Incorrect file name or directory")
						Exit Function
					End If
					' Com_ID is the dictionary key and Level decides selection below, so both
					' fields are required.
					pFieldCOMID = pFTab1.FindField("Com_ID")
					pFieldLevel = pFTab1.FindField("Level")
					If pFieldCOMID = - 1 Or pFieldLevel = - 1 Then
						MsgBox("NHD shape file with fields not as usual", MsgBoxStyle.Critical)
						Exit Function
					End If
					pCur = pFTab1.Search(Nothing, False)
					pRow = pCur.NextRow
					Do While Not (pRow Is Nothing)
						pDsCOMIDValue = pRow.Value(pFieldCOMID)
						pDsNextCOMIDValue = pRow.Value(pFieldLevel)
						' Each entry holds Com_ID and Level, then four slots that start as the
						' string "Null". Slots 2 and 3 take Com_Id_2 and Rel_Com_Id from a link
						' row where this reach is Com_Id_1. Slots 4 and 5 take Com_Id_2 and
						' Rel_Com_Id from a row where it is Com_Id_2.
						aRecData(0) = pDsCOMIDValue
						aRecData(1) = pDsNextCOMIDValue
						aRecData(2) = "Null"
						aRecData(3) = "Null"
						aRecData(4) = "Null"
						aRecData(5) = "Null"
						pDic.Add(pDsCOMIDValue, aRecData)
						pRow = pCur.NextRow
					Loop 
					
					If System.Runtime.InteropServices.Marshal.IsComObject(pCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCur)
					pCur = pFTabN.Search(Nothing, False)
					pRow = pCur.NextRow
					Do While Not (pRow Is Nothing)
						' Rows change the dictionary only when a direction field exists. A row
						' with Direction 714, or a row without the field, just advances the
						' cursor.
						If pRow.Fields.FindField("direction") <> - 1 Then
							pDsDirectValue = pRow.Value(pRow.Fields.FindField("Direction"))
							If pDsDirectValue = 714 Then
								pRow = pCur.NextRow
							Else
								pDsCOMIDValue1 = pRow.Value(pFTabN.Fields.FindField("Com_Id_1"))
								pDsCOMIDValue2 = pRow.Value(pFTabN.Fields.FindField("Com_Id_2"))
								' A later matching row overwrites slots filled by an earlier one,
								' so the last link read wins.
								If pDic.Exists(pDsCOMIDValue1) Then
									
									aRecDSN = pDic.Item(pDsCOMIDValue1)
									pFieldNewComIDName = pRow.Value(pFTabN.Fields.FindField("Rel_Com_Id"))
									aRecDSN(2) = pDsCOMIDValue2
									aRecDSN(3) = pFieldNewComIDName
									pDic.Item(pDsCOMIDValue1) = aRecDSN
									
								End If
								
								If pDic.Exists(pDsCOMIDValue2) Then
									
									aRecUPS = pDic.Item(pDsCOMIDValue2)
									pFieldNewComIDName = pRow.Value(pFTabN.Fields.FindField("Rel_Com_Id"))
									aRecUPS(4) = pDsCOMIDValue2
									aRecUPS(5) = pFieldNewComIDName
									pDic.Item(pDsCOMIDValue2) = aRecUPS
									
								End If
								
								pRow = pCur.NextRow
							End If
						Else
							pRow = pCur.NextRow
						End If
						
					Loop 
					
					If System.Runtime.InteropServices.Marshal.IsComObject(pCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCur)
					If (pFTab1 Is Nothing) Then
						MsgBox("pTmpFtab is nothing")
					End If
					
					' The selection is cleared so that only the queries below build it, each match
					' being added with esriSelectionResultAdd.
					pFSel = mAGUtil.cvs_ds2fl(pFTab1)
					pFSel.Clear()
					If pDic.Count > 0 Then
						For	Each vbKey In pDic.Keys
							aRecUPSN = pDic.Item(vbKey)
							pDsNextValue = aRecUPSN(3)
							pUpsNextValue = aRecUPSN(5)
							pDsNextCOMIDValue = aRecUPSN(1)
							' A reach is kept when it lacks either link or when its Level is above
							' 0. For example, a reach with Level 0 and slots 3 and 5 both filled
							' is skipped, while one with Level 0 and slot 5 still "Null" is
							' selected. Keys left from earlier tables are queried against this
							' table too.
							If pDsNextValue = "Null" Or pUpsNextValue = "Null" Or pDsNextCOMIDValue > 0 Then
								pQD.WhereClause = "Com_ID=" & aRecUPSN(0)
								pFSel.SelectFeatures(pQD, esriSelectionResultEnum.esriSelectionResultAdd, True)
							End If
						Next 
					End If
					
					pFsset = pFSel.SelectionSet
					If pFsset.Count <> 0 Then
						' Each table gets its own nhd file name, and any older file of that name
						' is removed first, as in the Rf3 exports.
						Call mAGUtil.ws_deletefile(pApp, sOutShapePath, "nhd" & CStr(iPos) & ".shp")
						pFtab = mAGUtil.fc_exportds(pApp, pFTab1, sOutShapePath, "nhd" & CStr(iPos) & ".shp", pFsset, mAGUtil.mxeProgIDType.mxeProgIDTypeShape, True)
						pArFTab.Add(pFtab)
					End If
					' XOR with all features inverts the selection, so nhdNot receives the reaches
					' that were not exported to nhd.
					pFSel.SelectFeatures(Nothing, esriSelectionResultEnum.esriSelectionResultXOR, False)
					pFsset = pFSel.SelectionSet
					
					If pFsset.Count <> 0 Then
						Call mAGUtil.ws_deletefile(pApp, sOutShapePath, "nhdNot" & CStr(iPos) & ".shp")
						pFtab = mAGUtil.fc_exportds(pApp, pFTab1, sOutShapePath, "nhdNot" & CStr(iPos) & ".shp", pFsset, mAGUtil.mxeProgIDType.mxeProgIDTypeShape, True)
						pArFTabN.Add(pFtab)
					End If
					pFSel.Clear()
				Next 
				
			' Other options pass the caller's tables through. pArFTabN stays empty, so the second
			' merge below is skipped.
			Case Else
				pArFTab = pArFTab0
		End Select
		
		' Only pArFTab feeds the raster. An empty array here means the branch above exported
		' nothing.
		If pArFTab.Count = 0 Then
			MsgBox("Not found flowing water reaches Selected Reaches")
			Exit Function
		Else
			If pArFTab.Count = 1 Then
				pMFTab = pArFTab.Element(0)
			Else
				' The merge output name is fixed, so an earlier MergedTab is deleted before the
				' merge writes a new one.
				Call mAGUtil.ws_deletefile(pApp, sOutShapePath, "MergedTab")
				pMFTab = mAGUtil.geoproc_merge(pArFTab, sOutShapePath, "MergedTab")
				If pMFTab Is Nothing Then
					MsgBox("Not possible to Merge the selected shapes")
					Exit Function
				End If
			End If
		End If
		
		' The geometry type is read from the Shape field, so a point or polygon source stops here
		' before conversion.
		If pMFTab.Fields.Field(pMFTab.FindField("Shape")).GeometryDef.GeometryType <> esriGeometryType.esriGeometryPolyline Then
			MsgBox("This feature class is not a line")
			Exit Function
		End If
		
		' The other reaches are merged and checked the same way but are not converted to a grid. A
		' failure here still ends the whole function.
		If pArFTabN.Count >= 1 Then
			If pArFTabN.Count = 1 Then
				pMFTabN = pArFTabN.Element(0)
			Else
				Call mAGUtil.ws_deletefile(pApp, sOutShapePath, "MergedTabN")
				pMFTabN = mAGUtil.geoproc_merge(pArFTabN, sOutShapePath, "MergedTabN")
				If pMFTabN Is Nothing Then
					MsgBox("Not possible to merge the selected shapes")
					Exit Function
				End If
			End If
			If pMFTabN.Fields.Field(pMFTabN.FindField("Shape")).GeometryDef.GeometryType <> esriGeometryType.esriGeometryPolyline Then
				MsgBox("This feature class is not a line")
				Exit Function
			End If
		End If
		
		
		
		pFSDs = pMFTab
		' A source that is already a feature layer is used directly. Otherwise a layer is built
		' over the table so that its FeatureClass can be passed to the converter.
		If TypeOf pFSDs Is IFeatureLayer Then
			pFeatLayer = pMFTab
		Else
			pFeatLayer = mAGUtil.lyr_create(pApp, pMFTab, "Digitized streams", False, True)
		End If
		
		pRHelp = New RasterConvertHelperClass
		
		If (Not pFeatLayer Is Nothing) Then
			' pRasterAnalysisEnvironment is still Nothing before this call, so SetExtent below
			' depends on setRAOperator assigning it from the DEM.
			pConvOP = setRAOperator(mAGUtil.mxeSAOp.mxeSAOpCVS, pRasterAnalysisEnvironment, pDEMR, Nothing)
			' Setting the extent to the caller's pMask keeps the output grid to that envelope
			' instead of the full extent of the streams.
			pRasterAnalysisEnvironment.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pMask, System.Reflection.Missing.Value)
			pApp.StatusBar.Message(0) = "converting stream featurelayer to raster dataset..."
			' The result is written in GRID format using the analysis environment set above.
			pRaster = pRHelp.ToRaster1(pFeatLayer.FeatureClass, "GRID", pRasterAnalysisEnvironment)
		End If
		
		' When no layer was produced, pRaster is still Nothing, and so is the result.
		createBurnInStream = pRaster
		Exit Function
		
ErrHandler: 
		' The error is reported with the module and procedure names, and the function returns
		' Nothing.
		mErrorHandler.ErrHandler(Err.Number, Err.Description, "mSWFlow", "createBurnInStream", gxerl)
		Exit Function
		
	End Function
End Module
