Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile

Partial Friend Class frmLULS
    Inherits System.Windows.Forms.Form
    '----------------------------------------------------------
    '  This is the program used to set up the LU/SS/Slope
    '----------------------------------------------------------

    Private Sub cmdOpen4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen4.Click
        'This user interface is to select the soils data for the overlay process
        'and reset the soils portion of the form

        Dim chooseFrm As frmChoose0
        Dim _FileSystemObject As Scripting.FileSystemObject

        On Error GoTo Err_cmdOpen4_Click

1052:   pMemRelFact = Nothing
1053:   pRelClass = Nothing
1054:   pDispRC = Nothing

1056:   bFinishedOverlay = False

        'create some unique name the user won't recognize later in UI
1059:   sLandName = "LandSoils"
1067:   sLandSoilLyrName = "SwatSoilClass"
1068:   sTableLSJoinName = "SoilsArea"

        'Intermediate and output grids, and the Merged shp file go in the temp directory
1078:   sMergesLocation = Environ("TEMP") & "\"

        'Make sure that the grid name is unique
1081:   sMergedGridsName = "MerLSGrids"
1082:   sMergedGridsName = sGetUniqueName(sMergedGridsName, sMergesLocation)

1091:   sWshdShpName = "watershed"

        'The merged shp file takes the CovName of this intermediate file, not final output
1094:   sMergedShpName = "MerLSShp"
1095:   sMergedShpName = sGetUniqueName(sMergedShpName, sMergesLocation)

1111:   sCaseType = "landsoil"
        'Below variable is used in frmChoose0
1112:   bReclassLS = False
1113:   bTransFeatGrid = False

1117:   sLandName = sGetUniqueName(sLandName, sTablesLocation)
1119:   sTableLSJoinName = sGetUniqueName(sTableLSJoinName, sTablesLocation) & ".dbf"

        'these are the names visible in UI and in ArcMap
1121:   sLandSoilLyrName = sLandSoilLyrName & "(" & sLandName & ")"

        'clean-up any pre-existing uniqued layers
        Dim m_pMxDocument As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim i As Integer
        'initialize ArcMap vars
        m_pMxDocument = CType(m_pApp.Document, IMxDocument)
        ' Only layers in the active data frame are searched and removed.
        pMap = m_pMxDocument.FocusMap

        'CLEAN-UP PREVIOUS Soil overlay. if previously overlaid, this step removes those layers
        '  before starting the overlay process.
        pEnumLayer = pMap.Layers(Nothing, True)
        ' Reset is needed so that Next starts from the first layer.
        pEnumLayer.Reset()
        pLayer = pEnumLayer.Next
        ' This removes every layer whose name starts with "SwatSoil", which includes
        ' sLandSoilLyrName built above. Layers(Nothing, True) also walks into group layers, and
        ' only the focus map is searched.
        While Not pLayer Is Nothing
            ' remove items starting with "SwatSoil" from the display
            If Microsoft.VisualBasic.Left(pLayer.Name, 8) = "SwatSoil" Then pMap.DeleteLayer(pLayer)
            pLayer = pEnumLayer.Next
        End While

        '-------------------------------
        'Reset Variables
        'reset soil flex grid
1124:   FlexGridSoils.Clear()
1125:   FlexGridSoils.Rows = 1
1126:   FlexGridSoils.Cols = 2
1127:   optStatsgo.Checked = False
1128:   optSSURGO.Checked = False
1129:   optUserSoil.Checked = False

        'Disable Frame7
1132:   Frame7.Enabled = False
        'enable lookup Soil button
1133:   frame5.Enabled = True
1134:   cmdLookUpLS.Enabled = False
1135:   cmdReclassify2.Enabled = False

1156:   bFlag2 = False

        ' Get the Layer in the map, if it has this name
        Dim pMxDocument As IMxDocument
1164:   pMxDocument = CType(m_pApp.Document, IMxDocument)
1166:   pMap = pMxDocument.FocusMap

1168:   For i = 0 To pMxDocument.FocusMap.LayerCount - 1
1169:       If pMxDocument.FocusMap.Layer(i).Name = sLandName Then
1170:           pDispRC = pMxDocument.FocusMap.Layer(i)
1171:           pDispRC.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftOuterJoin)
                'deleting joined(displayed) reclass table
1173:           pMap.DeleteLayer(pMxDocument.FocusMap.Layer(i))
1174:           pMxDocument.ActiveView.Refresh()
1175:           pMxDocument.UpdateContents()
1176:           Exit For
            ElseIf pMxDocument.FocusMap.Layer(i).Name = sLandSoilLyrName Then
1182:           pDispRC = pMxDocument.FocusMap.Layer(i)
1183:           pDispRC.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftOuterJoin)
                'deleting joined(displayed) reclass table
1185:           pMap.DeleteLayer(pMxDocument.FocusMap.Layer(i))
1186:           pMxDocument.ActiveView.Refresh()
1187:           pMxDocument.UpdateContents()
1188:           Exit For
            End If
1196:   Next

        '-----------------------------------------------------------------------------
        ' Defining base grid extent
        '-----------------------------------------------------------------------------

1209:   SetEnvironmentToDEM()

        ' Show is not modal, so this handler ends before the user picks a soils source. The choice
        ' is handled in frmChoose0.
        chooseFrm = New frmChoose0
1212:
1213:   chooseFrm.Text = "Select Soils Data"
1214:   chooseFrm.optView.Text = "Select Soils layer(s) from the map"
1215:   chooseFrm.optDisk.Text = "Load Soils dataset(s) from disk"
        _FileSystemObject = New Scripting.FileSystemObjectClass
        ' The STATSGO option is offered only when the US soils database file is present under the
        ' application path.
        If _FileSystemObject.FileExists(strSWATAppPath & "\Databases\SWAT_US_Soils.mdb") Then
            chooseFrm.optStatsgo.Visible = True
        End If
1219:   chooseFrm.Show()
        ' Exit Sub stops the normal path from falling into the error handler.
        Exit Sub

' Any error in this handler only shows its description. Steps that already ran, such as layer
' deletion and grid reset, are not undone.
Err_cmdOpen4_Click:
1222:   MsgBox(Err.Description)
    End Sub
    Private Sub cmdReclassify2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReclassify2.Click
        'write the soils of the chosen soil option into the soils lookup table and redisplay the soil grid
        On Error GoTo err_reclassify2

        Dim j As Integer
        Dim maxfield As Integer
        Dim strRasterName As String
        Dim sSoil As String
        maxfield = FlexGridSoils.Rows

        For j = 1 To maxfield - 1
            If FlexGridSoils.get_TextMatrix(j, 2) = "" Then
                MsgBox("The grid value " & FlexGridSoils.get_TextMatrix(j, 0) & " has not been defined." & vbCr & "Please define this Grid Value", MsgBoxStyle.Critical, "Undefined Value")
                Exit Sub
            End If
        Next
        'the soils must be in the soils database of the chosen option (CheckSoilCodes names a missing one)
        If Not CheckSoilCodes(sSoilOption, maxfield - 1) Then Exit Sub
        'disable frame5
        frame5.Enabled = False
        '---------------------------------------------------------
        'Reset Control Variables for new passes
        ResetMasterProgress_NewReclass()

        Dim m_MxDocument As IMxDocument
        Dim pRasLayer As IRasterLayer
        m_MxDocument = m_pApp.Document

        'get the soil grid name from its full path
        strRasterName = Mid(lblSoilsGrid.Text, InStrRev(lblSoilsGrid.Text, "\") + 1)

        'remove any previous join from the soil layer
        For j = 0 To m_MxDocument.FocusMap.LayerCount - 1
            If m_MxDocument.FocusMap.Layer(j).Name = strRasterName Or m_MxDocument.FocusMap.Layer(j).Name = sLandSoilLyrName Then
                pRasLayer = m_MxDocument.FocusMap.Layer(j)
                pDispRC = pRasLayer
                pDispRC.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftOuterJoin)
                pDispRC = Nothing
            End If
        Next
        ChangeToUVRenderer(pRasLayer)

        Dim pRCTab As ITable
        Dim pInFeatWSF As IWorkspaceFactory
        Dim pInFeatWS As IFeatureWorkspace
        Dim ReclassRow As IRow
        '-------------------------------------------------------------
        'write the soils into the Soil field of the soils lookup table
        pInFeatWSF = New ShapefileWorkspaceFactory
        pInFeatWS = pInFeatWSF.OpenFromFile(sTablesLocation, 0)
        pRCTab = pInFeatWS.OpenTable(sTableLSJoinName)
        For j = 0 To pRCTab.RowCount(Nothing) - 1
            ReclassRow = pRCTab.GetRow(j)
            sSoil = FlexGridSoils.get_TextMatrix(j + 1, 2)
            'the STATSGO choices of two codes name the soil by both
            If FlexGridSoils.Cols > 3 Then sSoil = sSoil & "-" & FlexGridSoils.get_TextMatrix(j + 1, 3)
            ReclassRow.Value(8) = sSoil
            ReclassRow.Store()
        Next

        ' join the Table to the soil layer
        Dim pDisplayTable As IDisplayTable
        Dim pJoinFactory As IMemoryRelationshipClassFactory
        Dim pRelationshipClass As IRelationshipClass
        Dim pDisplayRelClass As IDisplayRelationshipClass
        pDisplayTable = pRasLayer
        pJoinFactory = New MemoryRelationshipClassFactory
        pRelationshipClass = pJoinFactory.Open("LayertoLay", pRCTab, "ObjectID", pDisplayTable.DisplayTable, "Rowid", "forward", "backward", esriRelCardinality.esriRelCardinalityOneToMany)
        pDisplayRelClass = pRasLayer
        pDisplayRelClass.DisplayRelationshipClass(pRelationshipClass, esriJoinType.esriLeftInnerJoin)
        m_MxDocument.UpdateContents()

        'Update the soil layer renderer
        ChangeRenderToUVRenderer(strRasterName, "Soil", "Classes", sLandSoilLyrName)
        m_MxDocument.UpdateContents()
        m_MxDocument.ActiveView.Refresh()
        bReclassLS = True

        MsgBox("Soil reclassify completed!", MsgBoxStyle.Information, "ArcSWAT")
        If (bReclassLU And bReclassLS And bReclassSlope) Then
            cmdOverlay.Enabled = True
        End If
        Exit Sub

err_reclassify2:
        MsgBox(Err.Description & " in cmdReclassify2", MsgBoxStyle.Exclamation, "ArcSWAT")
    End Sub
    Private Sub cmdReclassify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReclassify.Click
        'write the user's land use classes into the lookup table and redisplay the land use grid
        On Error GoTo err_reclassify

        'disable Frame2
2691:   frmLuSoils.Frame2.Enabled = False

        Dim i As Integer
        Dim j As Integer
        ' Rows counts the header row, so the data rows are 1 to maxfield - 1.
        Dim maxfield As Integer
        Dim strRasterName As String
2693:   maxfield = FlexGridLU.Rows

2696:   For j = 1 To maxfield - 1
2697:       If FlexGridLU.get_TextMatrix(j, 2) = "" Then
2698:           MsgBox("The grid value " & FlexGridLU.get_TextMatrix(j, 0) & " has not been defined." & vbCr & "Please define this Grid Value", MsgBoxStyle.Critical, "Undefined Value")
                ' Validation stops at the first undefined row, before anything is written to the
                ' lookup table.
                Exit Sub
            Else
2701:           If FlexGridLU.get_TextMatrix(j, 2) = "NOCL" Then
2702:               MsgBox("""NOCL"" in row#" & j & " represents ""Not Classified"". Please replace this land use class.", MsgBoxStyle.Information, "SWAT Land Use")
                    ' "NOCL" counts as unclassified and is rejected the same way as an empty
                    ' class.
                    Exit Sub
                End If
            End If
2706:   Next
        '---------------------------------------------------------
        'Reset Control Variables for new passes
        ResetMasterProgress_NewReclass()

        Dim m_MxDocument As IMxDocument
        Dim pMap As IMap
        ' If both the raster name and sLandUseLyrName match layers, pRasLayer keeps the last one
        ' found, because the loop has no Exit For.
        Dim pRasLayer As IRasterLayer

        m_MxDocument = m_pApp.Document
        pMap = m_MxDocument.FocusMap

        ' zz and f cut off the text after the last backslash, e.g. "C:\data\landuse" gives
        ' "landuse". If there is no backslash, strRasterName stays empty.
        Dim f As Integer
        Dim zz As Integer
        Dim RasterTypeName As String
        'get the land use grid name from its full path
2711:   RasterTypeName = frmLuSoils.lblLUGrid.Text
2713:   zz = Len(RasterTypeName)
2716:   For f = zz To 1 Step -1
            'find vbBackSlash
2717:       If Mid(RasterTypeName, f, 1) = "\" Then
2718:           strRasterName = VB.Right(RasterTypeName, zz - f)
2720:           Exit For
            End If
2722:   Next

        Dim plytbl As String
        Dim pPath57 As String
        Dim FieldOBJ() As String
        Dim FieldVal() As String
        Dim ReClassVal() As String

        Dim m_pMxDocument As IMxDocument
2728:   m_pMxDocument = CType(m_pApp.Document, IMxDocument)
2736:   pPath57 = sTablesLocation

2737:   plytbl = pPath57 & sTableLUJoinName    'soil and LU
        ReDim FieldOBJ(maxfield - 1)
        ReDim FieldVal(maxfield - 1)
        ReDim ReClassVal(maxfield - 1)

        'remove any previous join from the land use layer
2766:   For i = 0 To m_MxDocument.FocusMap.LayerCount - 1
2767:       If m_MxDocument.FocusMap.Layer(i).Name = strRasterName Then
2768:           pDispRC = m_MxDocument.FocusMap.Layer(i)
2769:           pRasLayer = m_MxDocument.FocusMap.Layer(i)
2770:           pDispRC.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftOuterJoin)
2773:           m_MxDocument.ActiveView.Refresh()
2774:           m_MxDocument.UpdateContents()
2777:           pDispRC = Nothing
2778:           pRelClass = Nothing
2779:           pMemRelFact = Nothing
2780:           pJoinCVAT = Nothing
2782:       ElseIf m_MxDocument.FocusMap.Layer(i).Name = sLandUseLyrName Then
2783:           pDispRC = m_MxDocument.FocusMap.Layer(i)
2784:           pRasLayer = m_MxDocument.FocusMap.Layer(i)
2785:           pDispRC.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftOuterJoin)
2788:           m_MxDocument.ActiveView.Refresh()
2789:           m_MxDocument.UpdateContents()
2791:           pDispRC = Nothing
2792:           pRelClass = Nothing
2793:           pMemRelFact = Nothing
2794:           pJoinCVAT = Nothing
2797:       End If
2798:   Next
2799:   m_pMxDocument.UpdateContents()
2800:   m_pMxDocument.ActiveView.Refresh()

2804:   ChangeToUVRenderer(pRasLayer)

        Dim pRCTab As ITable
        Dim pInFeatWSF As IWorkspaceFactory
        Dim pInFeatWS As IFeatureWorkspace
        Dim pInFeatWork As IWorkspace
        Dim ReclassRow As IRow
        '-------------------------------------------------------------
        'write the user's classes into the lookup table
2817:
2819:
2822:
2823:
2837:
2839:
2840:   pInFeatWSF = New ShapefileWorkspaceFactory
        ' The shapefile workspace opens the folder sTablesLocation, and its .dbf tables are then
        ' opened by name through OpenTable.
        pInFeatWork = pInFeatWSF.OpenFromFile(sTablesLocation, 0)
        pInFeatWS = CType(pInFeatWork, IFeatureWorkspace)
        pRCTab = pInFeatWS.OpenTable(sTableLUJoinName)
        ' The loop runs over the table's row count, not the grid's, so the table must have no more
        ' records than the grid has data rows.
        For j = 0 To pRCTab.RowCount(Nothing) - 1
            ReclassRow = pRCTab.GetRow(j)
            ' GetRow(j) fetches by object ID, so the record with ID j takes column 2 of grid row
            ' j+1, because grid row 0 is the header. Field index 3 is written by position, not by
            ' name.
            ReclassRow.Value(3) = FlexGridLU.get_TextMatrix(j + 1, 2)
            ReclassRow.Store()
        Next
2841:   m_pMxDocument.UpdateContents()
2842:   m_pMxDocument.ActiveView.Refresh()

        ' join the Table to the land use layer, not really just another attribute displayed.
        Dim pTable As ITable
        ' The join links the lookup table's ObjectID to the raster table's Rowid as one-to-many.
        ' With an inner join, raster rows that have no lookup record are dropped from the joined
        ' view.
        Dim pDisplayTable As IDisplayTable
        Dim pJoinLayer As IRasterLayer
        Dim pJoinFactory As IMemoryRelationshipClassFactory
        Dim pRelationshipClass As IRelationshipClass
        Dim pDisplayRelClass As IDisplayRelationshipClass

2852:
2853:
2856:
2863:
2887:   pJoinFactory = New MemoryRelationshipClassFactory
        'Open the un-joined class
2896:   pJoinLayer = pRasLayer
2897:   pDisplayTable = pJoinLayer
        'get its table.
2899:   pTable = pDisplayTable.DisplayTable

        'Create a new and empty memory table factory
2901:   pJoinFactory = New MemoryRelationshipClassFactory

        'The next step is joining another table.
2904:   pRelationshipClass = pJoinFactory.Open("LayertoLay", pRCTab, "ObjectID", pTable, "Rowid", "forward", "backward", esriRelCardinality.esriRelCardinalityOneToMany)
2910:   pDisplayRelClass = pJoinLayer
2911:   pDisplayRelClass.DisplayRelationshipClass(pRelationshipClass, esriJoinType.esriLeftInnerJoin)

2969:   m_pMxDocument.UpdateContents()
2970:   m_pMxDocument.ActiveView.Refresh()

        'Update the land use layer renderer
2975:   ChangeRenderToUVRenderer(strRasterName, "LUSwat", "Classes", sLandUseLyrName)
2978:   m_pMxDocument.UpdateContents()
2979:   m_pMxDocument.ActiveView.Refresh()
2982:   bReclassLU = True

        MsgBox("Land use reclassify completed!", MsgBoxStyle.Information, "ArcSWAT")
2984:   If (bReclassLU And bReclassLS And bReclassSlope) Then
2985:       cmdOverlay.Enabled = True
2986:   End If

        ' Exit Sub stops the normal path from reaching err_reclassify.
        Exit Sub

' Erl gives the numeric label of the last labelled statement reached, so the message shows which
' step failed.
err_reclassify:
3322:   MsgBox(Err.Description & " in cmdReclassify " & Err.Erl, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Sub
End Class
