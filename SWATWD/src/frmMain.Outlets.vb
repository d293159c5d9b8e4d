' Event handlers of the main form that add, remove, select and import outlet, inlet and
' point-source features in the point layer held in m_pMPFL. Each button records its action in
' gxe_btnIDClicked, then either hands control to an ArcMap tool or starts an edit session on
' m_pMPFL and attaches a SWEditor set to add or delete points. The table import first checks the
' Type of every row, and only then adds points that fall inside the mask or DEM. It passes them to
' DistributeOutletsToStream2 and then deletes nearby points that share an ARCID in m_pHEFL. Shared
' state lives in form-level fields such as m_pMPFL, m_pHEFL, m_pEditor, m_pCEditor and
' m_dblCellsize, and a helper adds a point source at the first vertex of each stream line.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports System.IO
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Editor
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Minimizes the form and activates the select tool, with the action tagged as redefine in
    ''' gxe_btnIDClicked; any SWEditor left from an earlier add or remove is dropped first so it no
    ''' longer handles edits.
    ''' </summary>
    Private Sub cmdRedefine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRedefine.Click

        On Error GoTo ErrHandler

        gxe_btnIDClicked = mxeBTN.mxeBTN_redefine
        frmMainForm.WindowState = System.Windows.Forms.FormWindowState.Minimized
        If m_pCEditor IsNot Nothing Then m_pCEditor = Nothing
        ActivateTool("SWAT_WD.Select_Renamed")
        Exit Sub

ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Redefine")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Imports points from a dBASE table into m_pMPFL in several passes: pick the file, choose the
    ''' coordinate fields, check every Type, add the points inside the study area, distribute them
    ''' to streams, then delete near duplicates until a full pass deletes nothing.
    ''' </summary>
    Private Sub cmdOpenTable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenTable.Click
        Dim pFClass As IFeatureClass

        On Error GoTo ErrHandler
        gxe_btnIDClicked = mxeBTN.mxeBTN_openTable
        Dim bInDst As Boolean
        Dim bProjected As Boolean
        Dim cIO As Boolean
        Dim TXTI As Integer
        Dim TXTJ As Integer
        Dim PTypeI As Integer
        Dim pPCSPnt As IPoint
        Dim pProjPnt As IPoint
        Dim NewFeat As Boolean
        Dim OutletsAddedCt As Integer
        Dim strDepprojection As String
        Dim strItemPath As String
        Dim pDeltGeoDS As IGeoDataset
        Dim pGxObjectFilter As IGxObjectFilter
        Dim pGxDialog As IGxDialog
        Dim pEnumGx As IEnumGxObject
        Dim pGxObject As IGxObject
        Dim pTable As ITable
        Dim Latfield As Integer
        Dim Longfield As Integer
        Dim NewPt As IPoint
        Dim NewPtPCS As IPoint
        Dim pGCSSpRef As ISpatialReference
        Dim pPCSSpRef As ISpatialReference
        Dim pPCSPnts As IPointCollection
        Dim pGCSPnts As IPointCollection
        Dim pPnts As IPointCollection
        Dim X As Double
        Dim Y As Double
        Dim pProjectedCoordinateSystem As IProjectedCoordinateSystem
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim pCursor As ICursor
        Dim pQueryFilter As IQueryFilter
        Dim pType As IFeatureCursor
        Dim pNewFeat As IFeature
        Dim pSpatialFilter As ISpatialFilter
        Dim pTopoOp As ITopologicalOperator
        Dim pGeo As IGeometry
        Dim pClone As IClone
        Dim pID As Integer
        Dim pOID As Integer
        Dim pCurrentFeature As IFeature
        Dim pFeature2Check As IFeature
        Dim pFeatureCollection As IFeatureCursor
        Dim pCheckCursor As IFeatureCursor
        Dim pQF As IQueryFilter
        Dim blnChecking As Boolean
        Dim pTableX As ITable = m_pMPFL.FeatureClass
        Dim strTableDir As String
        Dim strTableName As String
        Dim dblXCoord As Double
        Dim dblYCoord As Double
        Dim dblX1 As Double
        Dim dblY1 As Double
        Dim pColl As IPointCollection
        Dim pHru As IFeatureLayer
        Dim pWatFeatClass As IFeatureClass
        Dim pQueryFilt As IQueryFilter
        ' Point count before the import, taken before any point is added, so the snapped count in
        ' the final message can be derived from it.
        Dim orgOutletCnt As Integer = pTableX.RowCount(Nothing)
        Dim addOutlet As Boolean
        Dim msg As String

        'Initial setup for processing table points
        pGxDialog = New GxDialog
        ' Limits the browse dialog to dBASE tables; a cancelled dialog leaves pEnumGx or its first
        ' object empty and the handler ends before anything changes.
        pGxObjectFilter = New GxFilterdBASEFiles
        pGxDialog.ObjectFilter = pGxObjectFilter
        pGxDialog.DoModalOpen(frmMainForm.Handle.ToInt32(), pEnumGx)
        If Not pEnumGx Is Nothing Then pGxObject = pEnumGx.Next
        If pGxObject Is Nothing Then Exit Sub
        strTableDir = pGxObject.Parent.FullName
        strTableName = pGxObject.Name
        txtAddByTable.Text = strTableDir & "\" & strTableName

        ' gxerl marks progress and is passed to ErrHandler at the end, so a failure report shows
        ' which stage was running.
        gxerl = "1"
        pTable = ws_opendataset(strTableDir, strTableName)
        If pTable Is Nothing Then Exit Sub

        pCursor = pTable.Search(Nothing, False)

        PTypeI = pTable.Fields.FindField("Type")
        If PTypeI = -1 Then 'Not found return -1
            MsgBox("Type field does not exist.", MsgBoxStyle.Exclamation, "ArcSWAT")
            'Not Found == Exit
            Exit Sub
        End If

        ' Projected Xpr/Ypr fields win when both exist; otherwise Lat and Long (or Long_) are
        ' used, with TXTI pointed at longitude so X always holds the east-west value. For example,
        ' a table with Xpr, Ypr, Lat and Long is read as projected, and one with only Lat and
        ' Long_ is read as geographic.
        TXTI = pTable.Fields.FindField("Xpr")
        TXTJ = pTable.Fields.FindField("Ypr")

        Latfield = pTable.Fields.FindField("Lat")
        Longfield = pTable.Fields.FindField("Long")
        If Longfield = -1 Then Longfield = pTable.Fields.FindField("Long_")

        If Not (TXTI = -1) And Not (TXTJ = -1) Then
            bProjected = True
            'It is projected
        ElseIf Not (Latfield = -1) And Not (Longfield = -1) Then
            TXTI = Longfield
            TXTJ = Latfield
            bProjected = False
            'Lat and Long
        Else
            MsgBox("The import table does not have valid fields.", MsgBoxStyle.Exclamation, "ArcSWAT")
            'Not Found == Exit
            Exit Sub
        End If

        gxerl = "5"
        bInDst = True
        gxerl = "6"
        pPCSPnt = New PointClass
        pHru = m_pMPFL
        gxerl = "6-1"
        pFClass = pHru.FeatureClass
        pDeltGeoDS = pHru
        ' The layer's spatial reference is taken as a projected system, and its
        ' GeographicCoordinateSystem is later used to interpret latitude and longitude values.
        pProjectedCoordinateSystem = pDeltGeoDS.SpatialReference
        gxerl = "7"

        pCursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow
        ' When neither the inlet nor the outlet option is checked, this pass accepts every row.
        Do Until pRow Is Nothing
            ' Inlet mode accepts only D or I, and outlet mode accepts only O. A row with any other
            ' type ends the import before any point is added.
            If optInlet.Checked = True Then
                If pRow.Value(PTypeI) <> "D" And pRow.Value(PTypeI) <> "I" Then
                    MsgBox("The recorded number does not contain a valid type." & Chr(13) & "None of the imported points will be added.", MsgBoxStyle.Exclamation, "ArcSWAT")
                    Exit Sub
                End If
            ElseIf optOutlet.Checked = True Then
                If pRow.Value(PTypeI) <> "O" Then
                    MsgBox("The record number does not contain a valid type." & Chr(13) & "None of the imported points will be added.", MsgBoxStyle.Exclamation, "ArcSWAT")
                    Exit Sub
                End If
            End If
            pRow = pCursor.NextRow
        Loop

        ' loop through each point in point file
        pCursor = pTable.Search(Nothing, False)
        pRow = pCursor.NextRow
        gxPrg = setupProgressor(m_pApp, 14)
        gxPauseTime = 0.01
        gxStep = 1
        Cursor.Current = Cursors.WaitCursor
        gxPrg.Message = "Loading table outlets ..."
        gxPrg.StepValue = 1
        gxPrg.MinRange = 0
        ' The progressor steps once per table row, including rows later skipped as outside the
        ' study area.
        gxPrg.MaxRange = pTable.RowCount(Nothing)

        Do Until pRow Is Nothing
            addOutlet = True
            gxPrg.Step()
            X = CDbl(pRow.Value(TXTI))
            Y = CDbl(pRow.Value(TXTJ))
            ' Geographic rows reuse one point object: it is tagged with the geographic system and
            ' projected in place, so X and Y become map coordinates while dblX1 and dblY1 keep the
            ' raw values. For example, Long -97.5 and Lat 30.2 go to feat_AddPoint as -97.5 and
            ' 30.2, next to the projected X and Y.
            If bProjected = False Then
                dblX1 = X
                dblY1 = Y
                pPCSPnt.X = dblX1
                pPCSPnt.Y = dblY1
                pPCSPnt.SpatialReference = pProjectedCoordinateSystem.GeographicCoordinateSystem
                pPCSPnt.Project(pProjectedCoordinateSystem)
                X = pPCSPnt.X
                Y = pPCSPnt.Y
            Else
                ' A table of Xpr/Ypr alone passes the field check above: its Lat/Long stay 0.
                If Latfield <> -1 And Longfield <> -1 Then
                    dblX1 = CDbl(pRow.Value(Longfield))
                    dblY1 = CDbl(pRow.Value(Latfield))
                End If
                ' Projected rows get a fresh point with no spatial reference, holding the table's
                ' Xpr and Ypr directly.
                pPCSPnt = New PointClass
                pPCSPnt.X = X
                pPCSPnt.Y = Y
            End If

            gxerl = "9"
            ' The mask raster takes precedence over the DEM when testing whether the point lies
            ' inside the study area; a point outside is skipped without a message and is not
            ' counted anywhere.
            If Not m_maskrl Is Nothing Then
                cIO = CheckTablePoint(pPCSPnt, m_maskrl)
            Else
                cIO = CheckTablePoint(pPCSPnt, m_tdemrl)
            End If
            If cIO = False Then
                addOutlet = False
            End If
            If addOutlet Then
                ' The stored shape uses projected X and Y, while the raw longitude and latitude
                ' and the row's Type go to feat_AddPoint for the attribute fields.
                NewPt = New PointClass
                'geo
                NewPt.PutCoords(X, Y)
                'pcs
                feat_AddPoint(pFClass, NewPt, dblX1, dblY1, pRow.Value(PTypeI))
            End If
            pRow = pCursor.NextRow
        Loop

        pQueryFilt = New QueryFilterClass
        ' Runs over the points of m_pMPFL with a distance of 100 cells; with 30-unit cells that is
        ' 3000 map units.
        DistributeOutletsToStream2(m_pApp, m_pHEFL, m_pMPFL, pWatFeatClass, pQueryFilt, 100 * m_dblCellsize)

        ' check for duplicate outlet locations
        gxPrg.Hide()
        gxPrg.Message = "Checking point overlap ..."

        ' POINTID is used below to keep the current point out of its own neighbour search.
        pID = m_pMPFL.FeatureClass.Fields.FindField("POINTID")

        blnChecking = True
        OutletsAddedCt = 0
        Do While blnChecking
            blnChecking = False
            pQF = New QueryFilter
            pQF.WhereClause = "TYPE='O' or TYPE='D'or TYPE='I'"
            pFeatureCollection = m_pMPFL.Search(pQF, False)
            pCurrentFeature = pFeatureCollection.NextFeature
            Dim Arcid As Integer
            Do Until pCurrentFeature Is Nothing
                pTopoOp = pCurrentFeature.Shape
                ' Neighbours are points within 1.5 cells; with 30-unit cells, any other point
                ' closer than 45 units is checked.
                pGeo = pTopoOp.Buffer(m_dblCellsize * 1.5)
                gxerl = CStr(98)
                pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
                With pSpatialFilter
                    .Geometry = pGeo
                    .GeometryField = "SHAPE"
                    .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelIntersects
                    .WhereClause = "POINTID <> " & pCurrentFeature.Value(pID)
                End With
                pCheckCursor = m_pMPFL.Search(pSpatialFilter, False)
                pFeature2Check = pCheckCursor.NextFeature()
                gxerl = CStr(99)
                pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
                pTopoOp = pCurrentFeature.Shape
                ' A 0.02-cell buffer finds the feature of m_pHEFL lying under the point, and the
                ' first feature returned supplies its ARCID; if no feature touches the point,
                ' pNewFeat is Nothing and control goes to ErrHandler.
                pGeo = pTopoOp.Buffer(m_dblCellsize * 0.02)
                With pSpatialFilter
                    .Geometry = pGeo
                    .GeometryField = "SHAPE"
                    .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelIntersects
                End With
                pType = m_pHEFL.Search(pSpatialFilter, False)
                pNewFeat = pType.NextFeature
                Arcid = pNewFeat.Value(pNewFeat.Fields.FindField("ARCID"))
                gxerl = CStr(100)
                ' Each neighbour's ARCID is found the same way and compared with the current
                ' point's ARCID.
                Do Until pFeature2Check Is Nothing
                    pSpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilter
                    pTopoOp = pFeature2Check.Shape
                    pGeo = pTopoOp.Buffer(m_dblCellsize * 0.02)
                    With pSpatialFilter
                        .Geometry = pGeo
                        .GeometryField = "SHAPE"
                        .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelIntersects
                    End With
                    pType = m_pHEFL.Search(pSpatialFilter, False)
                    pNewFeat = pType.NextFeature
                    Dim Arcid2 As Integer
                    Arcid2 = pNewFeat.Value(pNewFeat.Fields.FindField("ARCID"))
                    gxerl = CStr(101)
                    ' A neighbour on the same ARCID is deleted and the current point is kept. For
                    ' example, two points 20 units apart on arc 7 with 30-unit cells leave one
                    ' point behind. Two points on different arcs at a confluence are both kept.
                    If Arcid = Arcid2 Then
                        gxerl = CStr(102)
                        pFeature2Check.Delete()
                        gxerl = CStr(103)
                        OutletsAddedCt = OutletsAddedCt + 1
                        blnChecking = True
                    End If
                    gxerl = CStr(104)
                    pFeature2Check = pCheckCursor.NextFeature()
                Loop
                gxerl = CStr(105)
                ' After a deletion the open cursors no longer match the table, so the inner loop
                ' stops here and the outer loop starts a new search.
                If blnChecking Then
                    pCheckCursor = Nothing
                    GC.Collect()
                    gxerl = CStr(106)
                    Exit Do
                End If
                pCheckCursor = Nothing
                pCurrentFeature = pFeatureCollection.NextFeature
                gxerl = CStr(107)
                GC.Collect()
            Loop
        Loop

        ' message to user
        persistvar(gxdic, mxePST.ePST_eventPointAdded, True)
        Rend_CreateAndApplyUVRenderer(m_pApp, pHru, "Type")
        Rend_ApplyLyrFile(m_pApp, m_pMPFL, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
        m_pMxDoc.UpdateContents()
        If optOutlet.Checked Then
            MsgBox("Outlets added to current set.", MsgBoxStyle.Information, "ArcSWAT")
            ' Snapped count is g_valSnapCnt minus the count taken before the import; for example
            ' 12 minus 5 original points reports 7. The original figure is the table's row count,
            ' including rows skipped as outside the study area.
            MsgBox("Original # of table outlets: " & CStr(pTable.RowCount(Nothing)) & ". Table outlets snapped: " & CStr(g_valSnapCnt - orgOutletCnt) & ". Duplicate outlets deleted: " & CStr(OutletsAddedCt) & ".", MsgBoxStyle.Information, "ArcSWAT")
        Else
            MsgBox("Inlets and point sources added to current set.", MsgBoxStyle.Information, "ArcSWAT")
            MsgBox("Original # of table outlets: " & CStr(pTable.RowCount(Nothing)) & ". Table outlets snapped: " & CStr(g_valSnapCnt - orgOutletCnt) & ". Duplicate outlets deleted: " & CStr(OutletsAddedCt) & ".", MsgBoxStyle.Information, "ArcSWAT")
        End If

        ' This count covers every point in the layer, both those present before the import and
        ' those added by it; the subbasin label is blanked because earlier subbasins no longer
        ' match.
        Me.lblOutlets.Text = "Number of Outlets: " & CStr(pTableX.RowCount(Nothing))
        Me.lblSubs.Text = "Number of Subbasins: "
        persistvar(gxdic, mxePST.ePST_ntmNumOutlets, pTableX.RowCount(Nothing))

        gxerl = "10"
        pProjPnt = Nothing
        pNewFeat = Nothing
        pFClass = Nothing
        pClone = Nothing
        pType = Nothing
        pPCSPnt = Nothing
        pProjectedCoordinateSystem = Nothing
        m_pEditor = Nothing
        Cursor.Current = Cursors.Default
        Exit Sub

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "WatershedDelineation", "Open table", gxerl)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Hides the form, clears the point selection and starts an edit session on m_pMPFL with the
    ''' standard edit tool. A SWEditor in delete mode is attached to that session, and selecting and
    ''' delineating stay disabled while it runs.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click

        Dim uid As UID
        Dim pFeatSel As IFeatureSelection

        On Error GoTo ErrHandler

        frmMainForm.Hide()
        gxe_btnIDClicked = mxeBTN.mxeBTN_removeIOutlet
        uid = New UID
        m_pEditor = Nothing

        cmdSelect.Enabled = False
        cmdDelineateWatershed.Enabled = False

        MsgBox("Select points with cursor ... right click to stop editing and save.", MsgBoxStyle.Information, "ArcSWAT")

        m_pMPFL.Selectable = True
        pFeatSel = m_pMPFL
        pFeatSel.Clear()

        m_pEditor = Editor_GetEditor(m_pApp)
        ' If the edit session cannot start, the handler ends here with the form hidden, the
        ' buttons disabled and no SWEditor attached.
        If Editor_StartEditing(m_pMPFL, esriGeometryType.esriGeometryPoint, m_pEditor, m_pApp) = False Then Exit Sub

        uid.Value = "esriEditor.EditTool"
        Editor_ExecuteTool(m_pApp, uid)

        pFeatSel.Clear()

        m_pCEditor = New SWEditor
        ' init is a property on SWEditor that takes the application and is assigned the active
        ' editor.
        m_pCEditor.init(m_pApp) = m_pEditor
        m_pCEditor.EditLayer = m_pMPFL
        m_pCEditor.App = m_pApp
        m_pCEditor.EditType = SWEditor.mxEDITTYPE.eDELETE_mxEDITTYPE

        pFeatSel = Nothing
        uid = Nothing

        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Remove points")
        frmMainForm.Show()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Hides the form and starts point editing on m_pMPFL, with snapping to the boundaries of
    ''' m_pHEFL within 100 cells and the point feature tool active. A SWEditor in add mode is
    ''' attached to that edit session.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click

        Dim pFLayer As IFeatureLayer
        Dim pHru As IFeatureLayer
        Dim pEditSketch As IEditSketch
        Dim uid As UID

        On Error GoTo ErrHandler

        frmMainForm.Hide()
        gxe_btnIDClicked = mxeBTN.mxeBTN_addPoint

        m_pEditor = Nothing
        uid = New UID

        cmdSelect.Enabled = False
        cmdDelineateWatershed.Enabled = False

        MsgBox("Left click to add a point ... right click to stop editing and save points.", MsgBoxStyle.Information, "ArcSWAT")

        pHru = m_pHEFL
        pFLayer = m_pMPFL

        m_pEditor = Editor_GetEditor(m_pApp)
        If Editor_StartEditing(pFLayer, esriGeometryType.esriGeometryPoint, m_pEditor, m_pApp) = False Then Exit Sub

        ' Snap tolerance is in map units, so 100 * m_dblCellsize with 30-unit cells lets a click
        ' snap from up to 3000 units away.
        Editor_SetSnapAgent(m_pApp, m_pEditor, pHru, esriGeometryHitPartType.esriGeometryPartBoundary, esriSnapToleranceUnits.esriSnapToleranceMapUnits, 100 * m_dblCellsize)

        pEditSketch = m_pEditor
        Editor_SetSketchLayer(m_pEditor, pFLayer)
        pEditSketch.GeometryType = esriGeometryType.esriGeometryPoint

        uid.Value = "esriEditor.PointFeatureTool"
        Editor_ExecuteTool(m_pApp, uid)

        m_pCEditor = New SWEditor
        m_pCEditor.init(m_pApp) = m_pEditor
        m_pCEditor.App = m_pApp
        m_pCEditor.EditLayer = pFLayer
        m_pCEditor.EditType = SWEditor.mxEDITTYPE.eADD_mxEDITTYPE

        ' The first stream-definition option re-enables redefine and select; otherwise only remove
        ' is re-enabled.
        If optStreamDef(0).Checked Then
            cmdRemove.Enabled = True
            cmdRedefine.Enabled = True
            cmdSelect.Enabled = True
        Else
            cmdRemove.Enabled = True
            cmdRedefine.Enabled = False
            cmdSelect.Enabled = False
        End If

        pFLayer = Nothing
        pHru = Nothing
        uid = Nothing
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Add points")
        frmMainForm.Show()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves and ends any open edit session, drops the SWEditor, and makes every other feature
    ''' layer unselectable so a box drag picks only points of m_pMPFL. The form is then minimized
    ''' and the select tool activated; the other layers stay unselectable after the selection ends.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
        Dim pEnumL As IEnumLayer
        Dim pL As ILayer
        Dim pFL As IFeatureLayer

        On Error GoTo ErrHandler
        MsgBox("Hold down the left mouse button and drag a box to select outlets.", MsgBoxStyle.Information, "ArcSWAT")

        If Not m_pEditor Is Nothing Then m_pEditor.StopEditing(True)
        m_pCEditor = Nothing

        pEnumL = m_pMap.Layers(Nothing, True)
        pEnumL.Reset()
        pL = pEnumL.Next
        Do While Not pL Is Nothing
            If TypeOf pL Is IFeatureLayer Then
                If Not pL.Name = m_pMPFL.Name Then
                    pFL = pL
                    pFL.Selectable = False
                End If
            End If
            pL = pEnumL.Next
        Loop

        m_pMPFL.Selectable = True

        frmMainForm.WindowState = System.Windows.Forms.FormWindowState.Minimized
        gxe_btnIDClicked = mxeBTN.mxeBTN_select
        ActivateTool("SWAT_WD.Select_Renamed")
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Select")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clears the map selection, redraws the view and disables delineation and undo; features
    ''' already in the point layer are not changed.
    ''' </summary>
    Private Sub CmdUndo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUndo.Click
        On Error GoTo ErrHandler
        gxe_btnIDClicked = mxeBTN.mxeBTN_undo

        m_pMap.ClearSelection()
        m_pMxDoc.ActiveView.Refresh()

        frmMainForm.cmdDelineateWatershed.Enabled = False
        frmMainForm.cmdUndo.Enabled = False

        Exit Sub
ErrHandler: MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Undo")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the personal geodatabase at m_wsnOutGDB, reads the named stream feature class, and
    ''' creates one point of type "P" in m_pMPFL at the first vertex of each stream line.
    ''' </summary>
    Private Sub AddPntSrcsToAllTest(ByVal strStream As String)
        Dim pFeatClass As IFeatureClass
        Dim pFeatWS As IFeatureWorkspace
        Dim pFeat As IFeature
        Dim pPnt As IPoint
        Dim pPtColl As IPointCollection
        Dim pPolyline As IPolyline
        Dim pStreamFCIn As IFeatureClass
        Dim pStreamCursor As IFeatureCursor
        Dim pStrmFeature As IFeature
        Dim pWorkspaceFactory As IWorkspaceFactory
        pWorkspaceFactory = New AccessWorkspaceFactoryClass
        pFeatWS = pWorkspaceFactory.OpenFromFile(m_wsnOutGDB, 0)

        Dim shpBasin As IFeatureClass = m_pWSDFL.FeatureClass
        pStreamFCIn = pFeatWS.OpenFeatureClass(strStream)
        pFeatClass = m_pMPFL.FeatureClass

        Try

            pStreamCursor = pStreamFCIn.Search(Nothing, False)
            pStrmFeature = pStreamCursor.NextFeature
            Do Until pStrmFeature Is Nothing
                pPolyline = pStrmFeature.Shape
                pPnt = New PointClass
                pPtColl = pPolyline
                pPnt = pPtColl.Point(0)
                Dim pZA As IZAware = pPnt
                Dim pPCSPnt As IPoint
                ' Z values are dropped so the vertex copied from the stream line can be stored as
                ' a plain two-dimensional point.
                If pZA.ZAware Then
                    pZA.DropZs()
                    pZA.ZAware = False
                End If

                pFeat = pFeatClass.CreateFeature()
                pFeat.Shape = pPnt
                ' ShapeCopy is projected to m_pGCS so the stored shape stays in map coordinates
                ' while latitude and longitude are read from the copy.
                pPCSPnt = pFeat.ShapeCopy
                pPCSPnt.Project(m_pGCS)

                ' Fields are written by position: 2 gets the object ID in field 0, 3 gets stream
                ' field 4, 4 and 5 get map X and Y, 6 and 7 get latitude and longitude, and 10 the
                ' type; a change in field order in either class shifts these values.
                pFeat.Value(2) = pFeat.Value(0)
                pFeat.Value(3) = pStrmFeature.Value(4) ' Bas_ID
                pFeat.Value(4) = pPnt.X
                pFeat.Value(5) = pPnt.Y
                pFeat.Value(6) = pPCSPnt.Y
                pFeat.Value(7) = pPCSPnt.X
                pFeat.Value(10) = "P"
                pFeat.Store()
                pStrmFeature = pStreamCursor.NextFeature
            Loop
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub
End Class
