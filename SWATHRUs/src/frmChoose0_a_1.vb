' Asks the user for one attribute field and uses it to turn the shared polygon feature class into
' the land use/soil grid. On load the combo box lists the alias names held in arrayFields. OK
' checks the chosen alias against the tables in inputArray, rasterises pPolygonFeatClass on that
' field, clips the result to the watershed boundary, saves it as a GRID and adds it to the map.
' The caller reads sSelected and bFlag2 after ShowDialog returns; Cancel sets bFlag2 to False and
' closes without writing sSelected.
Option Strict Off
Option Explicit On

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
Imports ESRI.ArcGIS.ArcMapUI

Public Class frmChoose0_a_1
    Private Sub cmdCancel_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ErrorHandler

        bFlag2 = False

        Me.Hide()
        Me.Close()

        Exit Sub

ErrorHandler:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' A failed check below leaves the dialog open with the cursor restored, so the user can pick
    ''' another field. The bFlag2 and sSelected values set here stay in place.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error GoTo ErrorHandler

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        bFlag2 = True

        ' The value comes from the combo text, so a typed value that is not in the list is checked
        ' the same way.
        sSelected = cmbFields.Text

        Dim pTable As ITable

        Dim i As Integer
        Dim Counter2 As Integer

        Dim RasterPBoundaryFC As IFeatureClass
        Dim outraster As IRaster
        Dim fieldRaster As IRaster

        'Get the input Feature class properties
        Dim mPWorkspaceF As IFeatureWorkspace

        Dim inFeatureClass_GeoDS As IGeoDataset
        Dim RasterPBoundary_GeoDS As IGeoDataset

        Dim mSDEStatusBar As ESRI.ArcGIS.esriSystem.IStatusBar
        mSDEStatusBar = m_pApp.StatusBar

        mSDEStatusBar.Message(0) = "Performing conversion..."

        Counter2 = 0
        ' Counts every field across all tables whose alias equals the choice, then compares the
        ' total with the table count. For example, with three tables of which only two have the
        ' field, the total is 2, not 3, and the conversion stops. Because totals are compared, two
        ' fields with the same alias in one table can make up for a table that lacks it.
        For i = 0 To inputArray.Count - 1

            pTable = inputArray.Element(i)
            Dim FieldCount As Integer
            Dim sTempField As String

            For FieldCount = 0 To pTable.Fields.FieldCount - 1
                sTempField = pTable.Fields.Field(FieldCount).AliasName
                If sTempField = sSelected Then
                    Counter2 = Counter2 + 1
                End If
            Next

        Next

        If Counter2 <> inputArray.Count Then
            MsgBox("The selected field doesn't exist in all of the tables", vbCritical, "ERROR")
            mSDEStatusBar.Message(0) = ""
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' The polygon feature class is rasterised on the chosen field before the watershed
        ' boundary is opened.
        fieldRaster = FeatureToGrid(pPolygonFeatClass, cmbFields.Text)
        mPWorkspaceF = CType(openAccessWorkspace(m_wsnOutGDB), IFeatureWorkspace)

        RasterPBoundaryFC = mPWorkspaceF.OpenFeatureClass(sWshdShpName)

        inFeatureClass_GeoDS = RasterPBoundaryFC
        RasterPBoundary_GeoDS = fieldRaster

        ' Without overlap between the new raster and the watershed boundary, nothing is saved.
        If Not bCheckOverlap(RasterPBoundary_GeoDS, inFeatureClass_GeoDS) Then
            mSDEStatusBar.Message(0) = ""
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If

        outraster = ClipRaster(fieldRaster, inFeatureClass_GeoDS)
        If outraster Is Nothing Then
            mSDEStatusBar.Message(0) = ""
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If

        '''''''''''''''''''''''''''''''''
        Dim path As String = sTablesLocation

        Dim wsDatasetFactory As IWorkspaceFactory = New RasterWorkspaceFactory
        Dim wsDataset As IRasterWorkspace
        wsDataset = CType(wsDatasetFactory.OpenFromFile(path, 0), IRasterWorkspace)

        Dim rbc As IRasterBandCollection
        rbc = outraster

        Dim sMessage As String

        sMessage = "This file is used for storing the primary Land Use/Land Soil grid"
        ' Any existing land grid is deleted so SaveAs can reuse sLandName in the tables folder.
        ' The saved dataset is then reopened by name to build the new map layer.
        DeleteExistentFile(sTablesLocation, sLandName, "IRasterDataset", sMessage)

        Dim rasterdataset As IRasterDataset
        rasterdataset = rbc.SaveAs(sLandName, wsDataset, "GRID")

        Dim rasterlayer As IRasterLayer
        rasterlayer = New RasterLayer

        Dim dataset As IDataset
        dataset = wsDataset.OpenRasterDataset(sLandName)
        rasterlayer.CreateFromDataset(dataset)

        Dim pMxDocument As IMxDocument
        pMxDocument = m_pApp.Document
        pMxDocument.AddLayer(rasterlayer)
        '''''''''''''''''''''''''''''''''''

        Me.Hide()
        Me.Close()

        ' The error path leaves the status text showing.
        mSDEStatusBar.Message(0) = ""

        ' The shared raster and arrays are released only after a successful save.
        pGeneralRaster = Nothing
        inputArray = Nothing
        arrayFields = Nothing
        System.Windows.Forms.Cursor.Current = Cursors.Default
        mSDEStatusBar = Nothing

        Exit Sub

' Errors show their message and restore the cursor, but the dialog stays open.
ErrorHandler:
        MsgBox(Err.Description)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        mSDEStatusBar = Nothing


    End Sub

    ''' <summary>
    ''' If arrayFields is Nothing, the loop raises an error that only shows a message box; an empty
    ''' array leaves the combo box empty.
    ''' </summary>
    Private Sub frmChoose0_a_1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        cmbFields.Items.Clear()

        Dim i As Integer
        Dim searchedFields As IField

        For i = 0 To arrayFields.Count - 1
            searchedFields = arrayFields.Element(i)
            cmbFields.Items.Add(searchedFields.AliasName)
        Next

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)

    End Sub

End Class
