' Manages an ArcMap edit session for placing and removing outlet, inlet, point-source and
' reservoir points. The init property takes the editor, casts it to the interfaces the class
' needs, calls SetupEvents and derives a geographic coordinate system from the source DEM. After
' that, the editor's create, selection and stop events drive the work. The global gxe_btnIDClicked
' picks the branch in each handler, m_iEditType gates attribute filling, and m_pEditLayer is the
' layer the handlers select, count and re-render. The stop handler hands control back to the main
' or mask form.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display


<ComClass(SWEditor.ClassId, SWEditor.InterfaceId, SWEditor.EventsId), ProgId("SWAT_WD.SWEditor")> _
Partial Public Class SWEditor
    ' This is the class that is registered with ArcGIS.

    Private Const COMMAND_CAPTION As String = "Editor"

    ' Respond to changes in the editor.
    Private m_editEvents As IEditEvents_Event
    ' Knows how to behave as a editing object.
    Private EditTool As Editor
    ''' <summary>
    ''' The delegates are kept in fields so that Class_Terminate_Renamed can pass the same instances
    ''' to RemoveHandler for the create, selection and stop events.
    ''' </summary>
    Private dOnContextMenuE As IDocumentEvents_OnContextMenuEventHandler
    Private dOnCreateFeatureE As IEditEvents_OnCreateFeatureEventHandler
    Private dOnSelectionChangedE As IEditEvents_OnSelectionChangedEventHandler
    Private dOnStopEditingE As IEditEvents_OnStopEditingEventHandler
    Private m_pEditLayers As IEditLayers
    Private m_pEditSketch As IEditSketch
    Private m_pApp As IApplication
    ''' <summary>
    ''' Set in init from the source DEM layer, and used to project a copy of each new point so Long_
    ''' and lat hold geographic coordinates.
    ''' </summary>
    Private m_pGCS As IGeographicCoordinateSystem
    ''' <summary>
    ''' Supplied through EditLayer. The reservoir branch of OnCreateFeature replaces it with the
    ''' MonitoringPoint layer, and later handlers select, count and re-render whatever it then
    ''' holds.
    ''' </summary>
    Private m_pEditLayer As IFeatureLayer
    Private m_pEditor As IEditor
    Private m_IsReservoir As Boolean
    ''' <summary>
    ''' Compared against mxEDITTYPE. Only eADD_mxEDITTYPE makes OnCreateFeature fill in the new
    ''' feature's attributes.
    ''' </summary>
    Private m_iEditType As Short
    Private m_bAddorDelete As Boolean
    Private m_pMvGeomFeed As IMoveGeometryFeedback
    Private m_pPtStart As IPoint
    Private m_pEnumElem As IEnumElement

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "D0942286-FEA3-4513-B401-9D5BD7969E2D"
    Public Const InterfaceId As String = "5EA12F41-E259-427D-920A-46FD0B0A5ED2"
    Public Const EventsId As String = "755ED7DC-C5C2-4EF8-BF9F-0A92D20CC796"
#End Region


    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Registers the class in the ArcMap commands category when the assembly is registered for COM,
    ''' and Unreg removes it.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

    Public WriteOnly Property EditLayer() As IFeatureLayer
        Set(ByVal newValue As IFeatureLayer)
            m_pEditLayer = newValue
        End Set
    End Property

    Public Property EditType() As Short
        Get
            EditType = m_iEditType
        End Get
        Set(ByVal newValue As Short)
            m_iEditType = newValue
        End Set
    End Property

    Public WriteOnly Property IsReservoir() As Boolean
        Set(ByVal newValue As Boolean)
            m_IsReservoir = newValue
        End Set
    End Property

    ''' <summary>
    ''' Takes the application as an argument and the editor as the value. The one editor object is
    ''' cast to the sketch, layers, Editor and event interfaces. This must run before any edit event
    ''' can reach this class. frmMainForm.SourceDemRasterLayer must already be set, because the
    ''' coordinate system is read from it.
    ''' </summary>
    Public WriteOnly Property init(ByVal app As IApplication) As IEditor
        Set(ByVal Value As IEditor)
            m_pApp = app
            m_pEditor = Value
            m_pEditSketch = CType(Value, IEditSketch)
            m_pEditLayers = CType(Value, IEditLayers)
            EditTool = CType(Value, Editor)

            ' The event interface is assigned before SetupEvents runs, which is where handlers are
            ' attached to m_editEvents.
            m_editEvents = CType(Value, IEditEvents_Event)
            SetupEvents()
            m_pGCS = sr_gcs(CType(frmMainForm.SourceDemRasterLayer, ILayer))
        End Set
    End Property

    Public WriteOnly Property App() As IApplication
        Set(ByVal newValue As IApplication)
            m_pApp = newValue
        End Set
    End Property

    ''' <summary>
    ''' Detaches the three edit-event handlers with the stored delegates, so m_editEvents must still
    ''' be set, which means init has run.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        m_pEditLayers = Nothing
        m_pEditSketch = Nothing
        m_pApp = Nothing
        m_pGCS = Nothing
        m_pEditLayer = Nothing
        RemoveHandler m_editEvents.OnCreateFeature, dOnCreateFeatureE
        dOnCreateFeatureE = Nothing
        RemoveHandler m_editEvents.OnSelectionChanged, dOnSelectionChangedE
        dOnSelectionChangedE = Nothing
        RemoveHandler m_editEvents.OnStopEditing, dOnStopEditingE
        dOnStopEditingE = Nothing
        m_editEvents = Nothing
        m_pEditor = Nothing
    End Sub

    ''' <summary>
    ''' Builds a shortcut menu holding the add-vertex command and the add-vertex tool, shows it, and
    ''' returns True to report the context-menu event as handled.
    ''' </summary>
    Private Function DocEvents_OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean
        Dim barsDoc As ICommandBars
        Dim cbarContext As ICommandBar
        Dim uidAddVertexCommand As UID
        Dim uidAddVertexMenu As UID
        Dim uidCutPartCommand As UID

        barsDoc = m_pApp.Document.CommandBars
        ' A new shortcut bar is created on every call.
        cbarContext = barsDoc.Create("EditVertex_ContextMenu", esriCmdBarType.esriCmdBarTypeShortcutMenu)

        uidAddVertexCommand = New UID
        uidAddVertexMenu = New UID
        uidCutPartCommand = New UID

        ' ESRI Add  Vertex
        uidAddVertexCommand.Value = "{FBF8C3FB-0480-11D2-8D21-080009EE4E51}:1"
        'ESRI Add Vertex Tool
        uidAddVertexMenu.Value = "{59D2AFD1-9EA2-11D1-9165-0080C718DF97}"
        cbarContext.Add(uidAddVertexCommand)
        cbarContext.Add(uidAddVertexMenu)
        cbarContext.Popup(0, 0)

        uidAddVertexCommand = Nothing
        uidAddVertexMenu = Nothing
        uidCutPartCommand = Nothing
        cbarContext = Nothing

        DocEvents_OnContextMenu = True
    End Function

    ''' <summary>
    ''' Completes a newly created point feature. It checks the point's placement against subbasins
    ''' or streams, writes coordinate, ID and type attributes, and for reservoirs enforces one per
    ''' subbasin and snaps the point onto the subbasin outlet. Finally it re-renders the edit layer
    ''' by Type.
    ''' </summary>
    Private Sub EditTool_OnCreateFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject)
        Dim pPnt, pPnt1, pPnt2, pSubPnt As IPoint
        Dim pMxDoc As IMxDocument
        Dim pActiveView As IActiveView
        Dim pFeat, pFeatLayerFeat, pFeatSubDAT, pSubFeat, pStreamFeat As IFeature
        Dim pTargetGeo, pTargetGeo2 As IFeature
        Dim pFeatureLayer, pSubLayer, pStreamLayer As IFeatureLayer
        Dim pSelLayer As IFeatureSelection
        Dim pSelFSet As ISelectionSet
        Dim pQueryFilter As IQueryFilter
        Dim pFcur, pFLayerCursor As IFeatureCursor

        Dim strID As String
        Dim lngGridCodeFld, lngHydroIDFld, lngSubIDFld, lngPointIDFld, lngTypeFld, lngOutletIDFld, lngTargetHydroIDFld As Integer

        Dim pOLEDBCmd As OleDb.OleDbCommand
        Dim pConn As OleDb.OleDbConnection
        Dim pAdp As OleDb.OleDbDataAdapter
        Dim pDtaTbl As System.Data.DataTable

        pMxDoc = CType(m_pApp.Document, IMxDocument)
        pActiveView = pMxDoc.ActivatedView

        ' A reservoir must fall inside a subbasin polygon. If the point lies outside every
        ' subbasin, the new feature is deleted before any attributes are set.
        If gxe_btnIDClicked = mxeBTN.mxeBTN_AddResrv Then
            pSubLayer = frmMainForm.Subbasins
            pSubFeat = CType(obj, IFeature)
            pSubPnt = pSubFeat.ShapeCopy
            pSubFeat = ExtractFeatureFromOnePoint(pSubLayer, pSubPnt)
            If pSubFeat Is Nothing Then
                obj.Delete()
                Exit Sub
            End If
        End If

        ' Xpr and Ypr get map coordinates, and PointID copies field 0 of the new row.
        If m_iEditType = mxEDITTYPE.eADD_mxEDITTYPE Then
            If TypeOf obj Is IFeature Then
                pFeat = CType(obj, IFeature)
                pPnt = New PointClass
                pPnt = pFeat.ShapeCopy
                obj.Value(obj.Fields.FindField("Xpr")) = pPnt.X
                obj.Value(obj.Fields.FindField("Ypr")) = pPnt.Y
                obj.Value(obj.Fields.FindField("PointID")) = obj.Value(0)
                ' A separate shape copy is projected so that the stored geometry keeps its map
                ' coordinates while Long_ and lat get geographic ones.
                pPnt1 = pFeat.ShapeCopy
                pPnt1.Project(m_pGCS)
                obj.Value(obj.Fields.FindField("Long_")) = pPnt1.X
                obj.Value(obj.Fields.FindField("lat")) = pPnt1.Y

                ' Outlets, inlets and point sources must lie on a HydroEdge stream, searched with
                ' the buffer value 5. Otherwise the point is deleted with a message.
                If gxe_btnIDClicked = mxeBTN.mxeBTN_addPoint Then
                    pStreamLayer = frmMainForm.HydroEdge
                    pStreamFeat = ExtractFeatureFromOnePointBuff(pStreamLayer, pPnt, 5)
                    If pStreamFeat Is Nothing Then
                        MsgBox("A point should be on a stream... " & vbCrLf & "the point will be removed..", MsgBoxStyle.Exclamation, "ArcSWAT")
                        obj.Delete()
                        obj = Nothing
                        Exit Sub
                    Else
                        ' The checked option sets the Type code: T for an outlet, W for a
                        ' watershed inlet, P for a point source. If none is checked, the point is
                        ' deleted.
                        If frmMainForm.optOutlet.Checked Then
                            obj.Value(obj.Fields.FindField("Type")) = "T"
                            strID = "Outlet Point"
                        ElseIf frmMainForm.optInlet.Checked Then
                            obj.Value(obj.Fields.FindField("Type")) = "W"
                            strID = "Watershed Inlet"
                        ElseIf frmMainForm.optPntSource.Checked Then
                            obj.Value(obj.Fields.FindField("Type")) = "P"
                            strID = "Point Source Inlet"
                        Else
                            obj.Delete()
                            Exit Sub
                        End If
                        obj.Store()
                        pFeat = Nothing
                        pPnt = Nothing
                        pPnt1 = Nothing
                    End If
                ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_AddResrv Then
                    ' Relies on pSubLayer from the subbasin check at the top. The subbasin's
                    ' GRIDCODE selects its outlet by GRID_CODE. Str gives positive numbers a
                    ' leading space, so GRIDCODE 7 gives the clause "GRID_CODE= 7".
                    pQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
                    pTargetGeo = ExtractFeatureFromOnePoint(pSubLayer, pPnt)
                    lngGridCodeFld = pTargetGeo.Fields.FindField("GRIDCODE")
                    pQueryFilter.WhereClause = "GRID_CODE=" & Str(pTargetGeo.Value(lngGridCodeFld))
                    m_pEditLayer = frmMainForm.MonitoringPoint
                    pFeatureLayer = CType(frmMainForm.Outlet, IFeatureLayer)
                    pFcur = pFeatureLayer.Search(pQueryFilter, False)
                    pFeatLayerFeat = pFcur.NextFeature
                    ' With no outlet for the subbasin, the handler returns early. The point keeps
                    ' only its coordinate attributes, and the renderer update at the end is
                    ' skipped.
                    If pFeatLayerFeat Is Nothing Then
                        Exit Sub
                    End If

                    lngTypeFld = pFeatLayerFeat.Fields.FindField("Type")
                    lngPointIDFld = pFeatLayerFeat.Fields.FindField("Grid_Code")
                    lngHydroIDFld = pFeatLayerFeat.Fields.FindField("HydroID")
                    lngSubIDFld = pFeatLayerFeat.Fields.FindField("Subbasin")
                    lngOutletIDFld = pFeatLayerFeat.Fields.FindField("OutletID")

                    ' Only outlet types L, T and O provide a snap target. For any other type pPnt2
                    ' stays Nothing and the reservoir stays where it was clicked.
                    If pFeatLayerFeat.Value(lngTypeFld) = "L" Or pFeatLayerFeat.Value(lngTypeFld) = "T" Or _
                    pFeatLayerFeat.Value(lngTypeFld) = "O" Then
                        pPnt2 = pFeatLayerFeat.ShapeCopy
                    End If

                    ' Opens a Jet OLE DB connection whose data source is the application window's
                    ' caption text.
                    pConn = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_pApp.Caption)
                    pConn.Open()

                    ' Loads the existing reservoirs (Type 'R') from MonitoringPoint so the new one
                    ' can be checked against them.
                    pOLEDBCmd = New OleDb.OleDbCommand("SELECT * FROM MonitoringPoint WHERE Type = 'R';", pConn)
                    pOLEDBCmd.CommandTimeout = 30

                    pAdp = New OleDb.OleDbDataAdapter
                    pAdp.SelectCommand = pOLEDBCmd

                    pDtaTbl = New DataTable

                    If pDtaTbl Is Nothing Then
                        pDtaTbl.Clear()
                    End If

                    pAdp.Fill(pDtaTbl)

                    If Not (pDtaTbl Is Nothing) Then
                        ' If an existing reservoir has the same GRID_CODE as this subbasin, the
                        ' new point is deleted and the handler returns, which keeps at most one
                        ' reservoir per subbasin.
                        For i = 0 To pDtaTbl.Rows.Count - 1
                            If pDtaTbl.Rows(i)("GRID_CODE") = pTargetGeo.Value(lngGridCodeFld) Then
                                obj.Delete()
                                MsgBox("A reservoir aleardy exists for this subbasin. Choose a different subbasin.", 64, "ArcSWAT")
                                pActiveView.Refresh()
                                pQueryFilter = Nothing
                                pFeat = Nothing
                                pFLayerCursor = Nothing
                                pSelLayer = Nothing
                                pSelFSet = Nothing
                                pFcur = Nothing
                                pFeatLayerFeat = Nothing
                                pPnt2 = Nothing
                                pTargetGeo2 = Nothing
                                pFeatureLayer = Nothing
                                pTargetGeo = Nothing
                                pSubLayer = Nothing
                                pSubFeat = Nothing
                                pSubPnt = Nothing
                                pPnt = Nothing
                                pPnt1 = Nothing
                                obj = Nothing
                                pConn.Close()
                                pAdp = Nothing
                                pDtaTbl = Nothing
                                Exit Sub
                            End If
                        Next
                    End If
                    pConn.Close()
                    pAdp = Nothing
                    pDtaTbl = Nothing

                    ' Runs the outlet query again to read the outlet's HydroID for the reservoir
                    ' record.
                    pTargetGeo2 = pFeatureLayer.Search(pQueryFilter, False).NextFeature
                    lngTargetHydroIDFld = pTargetGeo2.Fields.FindField("HydroID")

                    pFeatSubDAT = obj
                    ' When an outlet location was found, shifts the new reservoir so that it sits
                    ' exactly on the subbasin's outlet point.
                    If Not pPnt2 Is Nothing Then MoveFeatures(pFeatSubDAT, pPnt2) 'move the monitoring point 
                    ' Fields 3, 10, 11, 12 and 13 are written by position, so this depends on the
                    ' MonitoringPoint column order. Field 10 gets "R", field 12 gets 400000 plus
                    ' field 0 (25 gives 400025), field 13 gets the outlet HydroID, and fields 3
                    ' and 11 get the subbasin GRIDCODE.
                    pFeatSubDAT.Value(pFeatSubDAT.Fields.FindField("POINTID")) = pFeatSubDAT.Value(0)
                    pFeatSubDAT.Value(10) = "R"
                    pFeatSubDAT.Value(12) = 400000 + pFeatSubDAT.Value(0)
                    pFeatSubDAT.Value(13) = pTargetGeo2.Value(lngTargetHydroIDFld)
                    pFeatSubDAT.Value(3) = pTargetGeo.Value(lngGridCodeFld)
                    pFeatSubDAT.Value(11) = pTargetGeo.Value(lngGridCodeFld)
                    pFeatSubDAT.Store()

                    pActiveView.Refresh()

                    'Free up variables.
                    pQueryFilter = Nothing
                    pFeat = Nothing
                    pFLayerCursor = Nothing
                    pSelLayer = Nothing
                    pSelFSet = Nothing
                    pFcur = Nothing
                    pFeatLayerFeat = Nothing
                    lngTypeFld = 0
                    lngPointIDFld = 0
                    lngHydroIDFld = 0
                    lngSubIDFld = 0
                    lngOutletIDFld = 0
                    pPnt2 = Nothing
                    pTargetGeo2 = Nothing
                    pFeatureLayer = Nothing
                    pTargetGeo = Nothing
                    pSubLayer = Nothing
                    pSubFeat = Nothing
                    pSubPnt = Nothing
                    pPnt = Nothing
                    pPnt1 = Nothing
                    obj = Nothing

                    System.GC.Collect()

                End If

            End If
        End If

        System.GC.Collect()
        obj = Nothing

        ' Runs after every create that did not return early, including non-add edit types. It
        ' records that a point was added, then applies a unique-value renderer on Type and the
        ' MonitoringPoint layer file to m_pEditLayer.
        persistvar(gxdic, mxePST.ePST_eventPointAdded, True)
        Rend_CreateAndApplyUVRenderer(m_pApp, m_pEditLayer, "Type")
        Rend_ApplyLyrFile(m_pApp, m_pEditLayer, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
        pMxDoc.UpdateContents()
    End Sub

    ''' <summary>
    ''' Deletes selected points of the edit layer, but only while the remove-outlet or
    ''' remove-reservoir button is active. For any other button it returns at once.
    ''' </summary>
    Private Sub EditTool_OnSelectionChanged()

        Dim pMxDoc As IMxDocument
        Dim pActiveView As IActiveView
        Dim pMap As IMap
        Dim pFeatSel As IFeatureSelection
        Dim pFeatLayer As IFeatureLayer
        Dim pFeatCur As IFeatureCursor
        Dim pEnumIDs As ESRI.ArcGIS.esriSystem.ISet
        Dim pFeat As IFeature
        Dim pFeatEdit As IFeatureEdit
        Dim pQueryFilter As IQueryFilter
        Dim pSelFSet As ISelectionSet
        Dim strFtr As String
        Dim pCurDataset As ESRI.ArcGIS.Geodatabase.ICursor
        Dim lngFeatureCode As Integer

        pQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass

        If gxe_btnIDClicked = mxeBTN.mxeBTN_removeIOutlet Or gxe_btnIDClicked = mxeBTN.mxeBTN_remResrv Then
            pMxDoc = CType(m_pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            pActiveView = pMxDoc.ActiveView
            pActiveView.Refresh()

            ' Limits the selection to the edit layer before its selection set is read.
            sel_QueryGetOnlyOneFeatureLayerSelected(m_pApp, m_pEditLayer.Name)
            pEnumIDs = New ESRI.ArcGIS.esriSystem.[Set]

            pFeatLayer = m_pEditLayer
            pFeatSel = CType(pFeatLayer, IFeatureSelection)
            If pFeatSel.SelectionSet.Count > 0 Then

                ' Reservoir removal keeps only Type 'R'. Outlet removal keeps everything except
                ' 'R' when the first stream-definition option is checked, otherwise only point
                ' sources 'P'.
                If gxe_btnIDClicked = mxeBTN.mxeBTN_remResrv Then
                    pQueryFilter.WhereClause = "Type = 'R'"
                Else
                    If frmMainForm.optStreamDef(0).Checked = True Then
                        pQueryFilter.WhereClause = "Type <> 'R'"
                    Else
                        pQueryFilter.WhereClause = "Type = 'P'"
                    End If
                End If
                pSelFSet = pFeatSel.SelectionSet.Select(pQueryFilter, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, Nothing)

                If pSelFSet.Count > 0 Then
                    ' Delete the selection. 
                    If gxe_btnIDClicked = mxeBTN.mxeBTN_remResrv Then
                        ' Cancelling jumps to UndoEdit, which clears the selection and stops
                        ' editing without deleting anything.
                        If MsgBox("Delete (" & pSelFSet.Count & ") reservoir(s)?", MsgBoxStyle.OkCancel, "ArcSWAT") = MsgBoxResult.Cancel Then
                            GoTo UndoEdit
                        End If
                    Else
                        If MsgBox("Delete (" & pSelFSet.Count & ") outlet(s)/inlet(s)?", MsgBoxStyle.OkCancel, "ArcSWAT") = MsgBoxResult.Cancel Then
                            GoTo UndoEdit
                        End If
                    End If
                    pSelFSet.Search(Nothing, False, pCurDataset)
                    pFeatCur = CType(pCurDataset, IFeatureCursor)
                    pFeat = pFeatCur.NextFeature
                    ' Walks the filtered selection and deletes features one at a time. If a
                    ' feature has no Type field, the handler jumps to Error_Renamed_Jobs and ends
                    ' there, skipping the selection clear and redraw.
                    Do Until pFeat Is Nothing
                        If gxe_btnIDClicked = mxeBTN.mxeBTN_remResrv Then
                            lngFeatureCode = pFeat.Fields.FindField("Type")
                            If lngFeatureCode = -1 Then GoTo Error_Renamed_Jobs
                            If pFeat.Value(pFeat.Fields.FindField("Type")) = "R" Then
                                pFeat.Delete()
                            End If
                        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_removeIOutlet Then
                            lngFeatureCode = pFeat.Fields.FindField("Type")
                            If lngFeatureCode = -1 Then GoTo Error_Renamed_Jobs
                            strFtr = pFeat.Value(pFeat.Fields.FindField("Type"))

                            If strFtr = "W" Or strFtr = "I" Then
                                strFtr = "Inlet"
                            ElseIf strFtr = "L" Or strFtr = "T" Or strFtr = "O" Then
                                strFtr = "outlet"
                            ElseIf strFtr = "P" Or strFtr = "D" Then
                                strFtr = "Monitoring point"
                            Else
                                Exit Do
                            End If
                            pFeat.Delete()
                        End If
                        pFeat = pFeatCur.NextFeature
                    Loop
                    ' After deleting, the selection is cleared, the layer file is reapplied, and
                    ' editing is stopped so the deletions end the session.
                    pFeatSel.Clear()
                    Rend_ApplyLyrFile(m_pApp, m_pEditLayer, "Type", strAppPath & "LayerFiles\MonitoringPoint.lyr")
                    Editor_StopEditing(pMap, True, False)
                    pActiveView.Refresh()
                Else
                    If gxe_btnIDClicked = mxeBTN.mxeBTN_remResrv Then
                        MsgBox("You did not select any reservoirs.", MsgBoxStyle.Exclamation, "ArcSWAT")
                    Else
                        MsgBox("You did not select any outlets, inlets or point sources.", MsgBoxStyle.Exclamation, "ArcSWAT")
                    End If
                    pFeatSel.Clear()
                    pActiveView.Refresh()
                End If
            End If
            pEnumIDs = Nothing
            pMxDoc.UpdateContents()

            pFeatEdit = Nothing
            pFeatLayer = Nothing
            pSelFSet = Nothing
            pFeat = Nothing
            pMap = Nothing
            pFeatCur = Nothing
            pMxDoc = Nothing
        Else : Exit Sub
        End If
        Exit Sub

' Reached only from a cancelled confirmation. It tidies up the same way as the normal path, but
' nothing has been deleted.
UndoEdit:
        pFeatSel.Clear()
        Editor_StopEditing(pMap, True, False)
        pActiveView.Refresh()

        pEnumIDs = Nothing
        pMxDoc.UpdateContents()

        pFeatEdit = Nothing
        pFeatLayer = Nothing
        pSelFSet = Nothing
        pFeat = Nothing
        pMap = Nothing
        pFeatCur = Nothing
        pMxDoc = Nothing
        Exit Sub

Error_Renamed_Jobs:
    End Sub


    ''' <summary>
    ''' Runs when the edit session ends. It deactivates the current tool and returns control to the
    ''' main or mask form. When saving after adding reservoirs, it removes duplicate reservoirs per
    ''' subbasin and refreshes the outlet count.
    ''' </summary>
    Private Sub EditTool_OnStopEditing(ByVal Save As Boolean)

        Dim k, i, j, l As Integer
        Dim pFeatSel As IFeatureSelection
        Dim pTable As ITable
        Dim pCursor As ICursor
        Dim pDataStats As IDataStatistics
        Dim pRow As IRow
        Dim pEnumerator As System.Collections.IEnumerator
        Dim pQueryFilter As IQueryFilter
        Dim lngArray() As Integer

        pFeatSel = m_pEditLayer
        ' For the reservoir and outlet buttons, the outlet count label and persisted count are
        ' updated from the edit layer's row count, then control falls through to the Save handling
        ' below.
        If gxe_btnIDClicked = mxeBTN.mxeBTN_removeIOutlet Or gxe_btnIDClicked = mxeBTN.mxeBTN_remResrv Or gxe_btnIDClicked = mxeBTN.mxeBTN_AddResrv Then
            DeactivateTool()
            pTable = CType(m_pEditLayer.FeatureClass, ITable)
            frmMainForm.lblOutlets.Text = "Number of Outlets: " & pTable.RowCount(Nothing)
            frmMainForm.lblSubs.Text = "Number of Subbasins: "
            persistvar(gxdic, mxePST.ePST_ntmNumOutlets, pTable.RowCount(Nothing))
            frmMainForm.Show()
            frmMainForm.Editor = Nothing
            frmMainForm.cmdSelect.Enabled = True

        ElseIf gxe_btnIDClicked = mxeBTN.mxeBTN_editVertex Or gxe_btnIDClicked = mxeBTN.mxeBTN_delinMask Then

            DeactivateTool()
            frmMask.DefInstance.Editor = Nothing
            frmMask.DefInstance.Show()
            Exit Sub
        End If

        ' On save, edits are committed through Editor_CheckStopEdits before the reservoir clean-up
        ' reads the table.
        If Save Then
            DeactivateTool()
            Editor_CheckStopEdits(m_pEditLayer, True)
            pFeatSel.Clear()

            If gxe_btnIDClicked = mxeBTN.mxeBTN_AddResrv Then
                pQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
                pQueryFilter.WhereClause = "Type = 'R'"

                pTable = m_pEditLayer.FeatureClass
                pCursor = pTable.Search(pQueryFilter, False)
                pDataStats = New ESRI.ArcGIS.Geodatabase.DataStatisticsClass
                pDataStats.Field = "Subbasin"
                pDataStats.Cursor = pCursor
                ' Holds the distinct Subbasin values of reservoirs, with room for 1001 entries at
                ' indexes 0 to 1000.
                ReDim lngArray(1000)
                pEnumerator = pDataStats.UniqueValues
                ' The enumerator must be advanced before Current is read. The loop stops when
                ' Current becomes Nothing, leaving i equal to the number of distinct subbasins.
                pEnumerator.MoveNext()
                Dim obj As Object
                obj = pEnumerator.Current
                i = 0
                Do While obj IsNot Nothing
                    lngArray(i) = CInt(obj)
                    pEnumerator.MoveNext()
                    obj = pEnumerator.Current
                    i = i + 1
                Loop

                'delete all but last record in the table
                For k = 0 To i - 1
                    ' For each subbasin holding more than one reservoir, the first l minus 1 rows
                    ' in cursor order are deleted and the last is kept. With three reservoirs in
                    ' subbasin 4, l is 3, j runs 0 to 1, and two rows are deleted.
                    pQueryFilter.WhereClause = "Type = 'R' and Subbasin = " & lngArray(k)
                    l = pTable.RowCount(pQueryFilter)
                    If l > 1 Then
                        pCursor = pTable.Search(pQueryFilter, False)
                        For j = 0 To l - 2
                            pRow = pCursor.NextRow
                            pRow.Delete()
                        Next
                    End If
                Next
            End If

            ' The count is taken again after the clean-up so the label reflects the deleted
            ' duplicates.
            pTable = CType(m_pEditLayer.FeatureClass, ITable)
            frmMainForm.lblOutlets.Text = "Number of Outlets: " & pTable.RowCount(Nothing)
            frmMainForm.lblSubs.Text = "Number of Subbasins: "
            persistvar(gxdic, mxePST.ePST_ntmNumOutlets, pTable.RowCount(Nothing))
            frmMainForm.Editor = Nothing
            frmMainForm.Show()
        Else
            DeactivateTool()
            Editor_CheckStopEdits(m_pEditLayer, False)
            frmMainForm.Show()
        End If

        pTable = Nothing
        Exit Sub

    End Sub
 
    ''' <summary>
    ''' Clearing CurrentTool drops the active ArcMap tool so that further clicks stop creating or
    ''' selecting features.
    ''' </summary>
    Private Sub DeactivateTool()
        m_pApp.CurrentTool = Nothing
    End Sub

    ''' <summary>
    ''' Moves a feature so that its point lands on the target. The offset is target minus current
    ''' position, so a source at (100,200) and a target at (130,180) give Move(30,-20). The moved
    ''' copy is assigned back as Shape and stored.
    ''' </summary>
    Private Sub MoveFeatures(ByRef pSrceF As IFeature, ByRef pTargetPnt As IPoint)
        Dim pTrgtPnt As IPoint
        Dim pGeo As IGeometry
        Dim pTransf As ITransform2D
        Dim dblX As Double
        Dim dblY As Double

        pTrgtPnt = CType(pSrceF.ShapeCopy, IPoint)

        dblX = pTargetPnt.X - pTrgtPnt.X
        dblY = pTargetPnt.Y - pTrgtPnt.Y
        pTransf = CType(pSrceF.ShapeCopy, ITransform2D)
        pTransf.Move(dblX, dblY)

        pGeo = CType(pTransf, IGeometry)
        pSrceF.Shape = pGeo
        pSrceF.Store()
        pTransf = Nothing
        pTrgtPnt = Nothing
        pGeo = Nothing
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Values compared against EditType. Only the add value is tested in OnCreateFeature.
    ''' </summary>
    Public Enum mxEDITTYPE
        eEditVertex_mxEDITTYPE = 0
        eADD_mxEDITTYPE = 1
        eDELETE_mxEDITTYPE = 2
    End Enum
End Class
