' Lets the user pick either raster layers or feature layers from the current ArcMap map and turns
' them into the primary land use/soil grid. The two option buttons choose which list box is shown
' and fill it with layer names. A selection change enables the open button, and that button's
' handler branches on which list box is visible. Raster layers are looked up in the map, merged
' when there are several, clipped to the watershed boundary, saved as a GRID and added to the map.
' Feature layers are passed to shared helpers, merged when there are several, and then handed to
' frmChoose0_a_1, which asks for a field and finishes the conversion. State passes through
' module-level variables such as inputArray, arrayFields, AttTablesArray, pGeneralRaster,
' sSelected and bFlag2; the click resets some of them and clears them again after a full run.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.IO
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Public Class frmChoose0_a
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs only after a selection change has enabled the button. Each early Exit Sub leaves the
    ''' form open so the user can change the selection; only a run that reaches the end hides and
    ''' closes the form and releases the shared raster and arrays.
    ''' </summary>
    Private Sub cmdOpen3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen3.Click
        Dim bResult As Boolean
        On Error GoTo ErrorHandler

        bFlag2 = True

        ' Declarations
        Dim j, jj, i, k, Counter_0 As Integer
        Dim myTable As ITable

        Dim sTitle As String

        ' The name arrays are filled from index 1 and slot 0 is never written, so at most 50
        ' selected layers fit; a 51st selection raises an index error that goes to ErrorHandler.
        Dim sTempDir(50) As String
        Dim sView(50) As String

        ' Both arrays are created fresh on every click, so tables from an earlier attempt are not
        ' carried into the field check or the attribute table list.
        inputArray = New ESRI.ArcGIS.esriSystem.ArrayClass
        AttTablesArray = New ESRI.ArcGIS.esriSystem.ArrayClass

        j = 0
        k = 0

        Dim testString(50) As String
        ' In case we choose grids from the Map (ComboBox1):

        If ListBox1.Visible = True Then
            Dim iNumLayers, lyr_index As Integer
            Dim pLayer As ILayer
            Dim pMap As IMap
            Dim pMxDoc As IMxDocument
            Dim pRLayer As IRasterLayer
            Dim sString As String

            For i = 0 To ListBox1.SelectedItems.Count - 1

                ' j counts selected names and k counts matching map layers. Only the first layer
                ' with that name is used, so duplicate layer names do not make k run ahead of j.
                j = j + 1
                sView(j) = ListBox1.SelectedItems.Item(i)

                pMxDoc = m_pApp.Document
                pMap = pMxDoc.FocusMap
                iNumLayers = pMap.LayerCount

                If iNumLayers > 0 Then

                    '  Loop through all the layers in the map
                    For lyr_index = 0 To iNumLayers - 1

                        pLayer = pMap.Layer(lyr_index)
                        ' Find the layer selected
                        If pLayer.Name = sView(j) Then

                            k = k + 1

                            pRLayer = pLayer
                            ' pGeneralRaster is overwritten on each match, so after the loop it
                            ' holds the raster of the last matched layer, and the clip below uses
                            ' that raster.
                            pGeneralRaster = pRLayer.Raster

                            ' A failed CheckVAT ends the whole click at once, leaving the form
                            ' open and the remaining selections unprocessed.
                            bResult = CheckVAT(pRLayer)
                            If bResult = False Then Exit Sub

                            If sCaseType = "landsoil" Then
                                ' In the land/soil case the raster layer itself is stored as its
                                ' attribute table, which gives one AttTablesArray entry per
                                ' matched layer.
                                myTable = pRLayer
                                AttTablesArray.Add(myTable)
                            End If

                            sString = pRLayer.FilePath
                            ' Entries are written at k, not j, so paths and file names are packed
                            ' from index 1 over matched layers only. For example, if the first of
                            ' two selected names has no layer in the map, j ends at 2 but only
                            ' index 1 is filled, with the second layer's path and StrFileName.
                            testString(k) = strWorkspacePath(sString)
                            sView(k) = StrFileName

                            Exit For

                        End If

                    Next
                End If

            Next

            arrayFields = CheckAndAddFieldsToArray(inputArray)

            ' The merge needs more than one selection, a passing CheckVAT on the last match, a
            ' positive shared Counter and at least one field. If no selected name matched a map
            ' layer, bResult keeps its default False, so nothing is merged or clipped, yet the
            ' form still closes.
            If j > 1 And bResult = True And Counter > 0 And arrayFields.Count > 0 Then
                sTitle = "This file is used for storing the result of merging grids"
                ' Any earlier merged grid is removed first so the merge can write under the same
                ' name.
                DeleteExistentFile(sMergesLocation, sMergedGridsName, "IRasterDataset", sTitle)
                MergeGridsFromView(testString, sView, j)
            End If

            If bResult = True And Counter > 0 And arrayFields.Count > 0 Then

157:
                ' The boundary comes from the watershed feature class in the output geodatabase.
                Dim m_wsoutGDB As IWorkspace = openAccessWorkspace(m_wsnOutGDB)

                Dim mWorkspace As IFeatureWorkspace
159:
                mWorkspace = m_wsoutGDB

                Dim m_ShapeFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
164:
                m_ShapeFC = mWorkspace.OpenFeatureClass(sWshdShpName)

                Dim inFeatureClass_GeoDS, RasterPBoundary_GeoDS As IGeoDataset
170:
                inFeatureClass_GeoDS = m_ShapeFC
174:
                RasterPBoundary_GeoDS = pGeneralRaster

176:
                ' No overlap between the raster and the watershed boundary ends the click before
                ' anything is clipped or written.
                If Not bCheckOverlap(RasterPBoundary_GeoDS, inFeatureClass_GeoDS) Then Exit Sub

180:
                Dim outraster As IRaster = ClipRaster(pGeneralRaster, inFeatureClass_GeoDS)
181:
                ' A Nothing result from the clip ends the click before anything is written.
                If outraster Is Nothing Then Exit Sub
186:
199:
                Dim path As String = sTablesLocation

203:
                Dim wsDatasetFactory As IWorkspaceFactory = New RasterWorkspaceFactory
                Dim wsDataset As IRasterWorkspace
204:
                ' The output GRID goes to the tables folder, which is opened as a raster
                ' workspace.
                wsDataset = CType(wsDatasetFactory.OpenFromFile(path, 0), IRasterWorkspace)

                Dim rbc As IRasterBandCollection
207:
                rbc = outraster

210:
                sTitle = "This file is used for storing the primary Land Use/Land Soil grid"
212:
                ' The old land grid is deleted before SaveAs writes the clipped raster under
                ' sLandName.
                DeleteExistentFile(sTablesLocation, sLandName, "IRasterDataset", sTitle)

                Dim rasterdataset As IRasterDataset
216:
                rasterdataset = rbc.SaveAs(sLandName, wsDataset, "GRID")

                Dim rasterlayer As IRasterLayer
229:
                rasterlayer = New RasterLayer

                Dim dataset As IDataset
230:
                ' The saved dataset is reopened by name instead of reusing the SaveAs result, then
                ' wrapped in a new raster layer that is added to the map document.
                dataset = wsDataset.OpenRasterDataset(sLandName)
231:
                rasterlayer.CreateFromDataset(dataset)

                Dim pMxDocument As IMxDocument
238:
                pMxDocument = m_pApp.Document
239:
                pMxDocument.AddLayer(rasterlayer)

241:
            End If

250:
        ElseIf ListBox2.Visible = True Then

            ' This branch only records the selected names. Shpview receives the names and the
            ' count j; no other code here adds anything to inputArray.
            For i = 0 To ListBox2.SelectedItems.Count - 1
                j = j + 1
                sView(j) = ListBox2.SelectedItems.Item(i)
            Next i

251:
252:
253:
254:
256:
257:
260:
            Shpview(sView, (j))

262:
            arrayFields = CheckAndAddFieldsToArray(inputArray)

265:
            If sCaseType = "landsoil" Then
266:
                ' AttTablesArray becomes a reference to the same array object as inputArray, not a
                ' copy.
                AttTablesArray = inputArray
267:
            End If

274:
            ' With no fields or a zero Counter the click ends and the form stays open.
            If arrayFields.Count > 0 And Counter > 0 Then
275:
                If j > 1 Then
278:
                    sTitle = "This file is used for store the result of merging shapefiles"
280:
                    DeleteExistentFile(sMergesLocation, sMergedShpName, "IFeatureLayer", sTitle)

                    'Merge shapefiles
282:
                    ' A single selection skips the merge and goes straight to the field dialog.
                    MergeShp(inputArray)
284:
                Else
286:
                End If

                'Open a new form containing the list of fields
                frmChoose0a1Form = New frmChoose0_a_1
288:
                ' ShowDialog blocks until frmChoose0_a_1 closes. That dialog writes sSelected from
                ' its combo box and does the rasterising, clipping and saving for this branch. An
                ' empty sSelected keeps this form open.
                frmChoose0a1Form.ShowDialog()
                If sSelected = "" Then
                    Exit Sub
                End If
291:
            Else
                Exit Sub
            End If

298:
        End If

300:
        Me.Hide()
301:
        Me.Close()

310:
        ' The shared state is cleared only after a full run; paths that exit earlier keep it.
        pGeneralRaster = Nothing
311:
        inputArray = Nothing
312:
        arrayFields = Nothing

        Exit Sub

ErrorHandler:
        ' Any runtime error ends the click here and is logged at FATAL level with the line number
        ' taken from Erl.
        HandleError(True, "cmdOpen3LUSoilsfunctions.vb " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, 0, 0, 0, 0)
    End Sub

    Private Sub ListBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedValueChanged
        On Error GoTo ErrorHandler

341:
        cmdOpen3.Enabled = True

        Exit Sub

ErrorHandler:
        HandleError(True, "ListBox1_Change LUSoilsfunctions.vb " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, 0, 0, 0, 0)
    End Sub

    Private Sub ListBox2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedValueChanged
        On Error GoTo ErrorHandler

        cmdOpen3.Enabled = True

        Exit Sub

ErrorHandler:
        HandleError(True, "ListBox2_Change LUSoilsfunctions.vb " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Shows the raster list, hides the feature list and disables the open button until a selection
    ''' change enables it again. Whichever list box is visible decides the branch that
    ''' cmdOpen3_Click takes.
    ''' </summary>
    Private Sub optGrid0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGrid0.Click
        On Error GoTo ErrorHandler

385:
        cmdOpen3.Enabled = False

386:
        ListBox1.Visible = True
387:
        ListBox2.Visible = False

        Dim sDataType1 As String

390:
        sDataType1 = "IRasterLayer"

392:
        AddItemFromView(ListBox1, sDataType1)

        Exit Sub
ErrorHandler:
397:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Mirrors optGrid0_Click for the feature list and passes the IFeatureLayer type name to
    ''' AddItemFromView.
    ''' </summary>
    Private Sub optShp0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optShp0.Click
        On Error GoTo ErrorHandler
        '***********************************************************
405:
        cmdOpen3.Enabled = False
        '***********************************************************
406:
        ListBox2.Visible = True
407:
        ListBox1.Visible = False

        Dim sDataType2 As String

411:
        sDataType2 = "IFeatureLayer"

413:
        AddItemFromView(ListBox2, sDataType2)

        Exit Sub
ErrorHandler:
420:
        MsgBox(Err.Description)

    End Sub

End Class
