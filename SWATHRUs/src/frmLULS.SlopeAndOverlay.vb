' Loads the project's folder and database paths and shows statistics for the slope grid, then lets
' the user split slope into classes and reclassify the slope raster into a new classed grid on the
' map. Load fills the shared path fields (m_wsnOutGDB, m_wsnGrid, sTablesLocation and others), and
' cmdReclassSlp_Click relies on them. The class grid holds one row per class, with the row index
' equal to the class number; cmdAdd_Click edits it and the reclassification reads it. The flags
' bReclassLU, bReclassLS and bReclassSlope together enable the overlay button. The mouse-enter
' handlers swap the text and section of a single shared help menu item.
Imports System.IO
Imports OleDb

#Region "ESRI Libraries"
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
#End Region

Partial Friend Class frmLULS
    Inherits System.Windows.Forms.Form

#Region "Local Variables"

#End Region

    ''' <summary>
    ''' Takes every working path from the project database named in the application caption, then
    ''' fills the statistics labels from band 0 of the "Slope" grid.
    ''' </summary>
    Private Sub frmLULS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pFso As Scripting.FileSystemObject
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim pProTable As ITable
        Dim sFileType As String
        Dim sFileCode As String
        Dim lPos As Long
        Dim pFWS As IFeatureWorkspace
        Dim sDefaultName As String
        Dim bExist As Boolean
        Dim sTemp As String
        Dim pRasBand As IRasterBand
        Dim pStatistics As IRasterStatistics
        Dim pRaster As IRaster2
        Dim pRasterDataset As IRasterDataset
        Dim pRasterBandCol As IRasterBandCollection

        m_HelpItem.Text = "Help"
        Me.ContextMenu1.MenuItems.Add(m_HelpItem)
        AddHandler m_HelpItem.Click, AddressOf m_HelpItem_Click

        pFso = CreateObject("Scripting.FileSystemObject")
        ' The application caption is read as the full path of the project's personal geodatabase
        ' file.
        m_wsnOutGDB = m_pApp.Caption

        ' When the file does not exist, the method stops before any path field or statistics label
        ' is set.
        If pFso.FileExists(m_wsnOutGDB) = False Then
            MsgBox("Project is not setup... " & vbCrLf & "Set up the project first...")
            Exit Sub
        End If
        m_wsnProject = FileDir(m_wsnOutGDB)
        sDefaultName = m_wsnOutGDB
        sFileType = FileName(sDefaultName, bExist)
        pFWS = openAccessWorkspace(m_wsnOutGDB)
        pProTable = pFWS.OpenTable("MasterProgress")

        ' A search with no filter returns all rows, but only the first row of MasterProgress is
        ' read.
        pCursor = pProTable.Search(Nothing, False)
        pRow = pCursor.NextRow

        sTemp = pRow.Value(pRow.Fields.FindField("RasterGDB"))
        ' RasterGDB is stored relative to the project folder and without the .mdb extension.
        ' SwatGDB is used exactly as stored.
        m_wsnRasGDB = m_wsnProject & "\" & sTemp
        sTemp = pRow.Value(pRow.Fields.FindField("SwatGDB"))

        m_wsnSwatGDB = sTemp
        ' The Grid, text and TxtInOut folders are built from the project folder, not from values
        ' stored in the table.
        m_wsnGrid = m_wsnProject & "\Watershed\Grid"
        m_wsnText = m_wsnProject & "\Watershed\text"
        m_wsnTextInOut = m_wsnProject & "\Scenarios\Default\TxtInOut"

        ' The trailing backslash matters because sGetUniqueName and DeleteExistentFile get this
        ' folder as their location.
        sTablesLocation = m_wsnGrid & "\"

        pCursor = Nothing
        pRow = Nothing
        pProTable = Nothing
        pFWS = Nothing

        'Load Min, Max, Mean and STDEV values
        pRasterDataset = ws_opendataset(m_wsnGrid, "Slope")
        ' Assigning the dataset to a band-collection variable queries that interface on the same
        ' COM object.
        pRasterBandCol = pRasterDataset
        pRasBand = pRasterBandCol.Item(0)
        pStatistics = pRasBand.Statistics

        lblMin.Text = Format(pStatistics.Minimum, "#0.00")
        lblMax.Text = Format(pStatistics.Maximum, "#0.00")
        lblMen.Text = Format(pStatistics.Mean, "#0.00")
        ' lblMed shows the standard deviation, not a median.
        lblMed.Text = Format(pStatistics.StandardDeviation, "#0.00")

    End Sub

    ''' <summary>
    ''' Single-class mode turns off the class editor, and cmdReclassSlp_Click then writes one
    ''' catch-all range instead of reading the grid.
    ''' </summary>
    Private Sub optSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSingle.Click
        If optSingle.Checked Then
            grpSlopeClass.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Multiple-class mode is the only mode in which cmdReclassSlp_Click reads the class grid rows.
    ''' </summary>
    Private Sub optMulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMulti.Click

        If optMulti.Checked Then
            grpSlopeClass.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the class grid with the same steps as cboClasses_SelectedValueChanged.
    ''' </summary>
    Private Sub cmdSlpClassOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim i As Integer
        Dim sAll As String

        'Add Items to the FlexGridSlope
        FlexGridSlope.Clear()
        ' Keeping only the header row makes AddItem append classes at rows 1 to N, so a row index
        ' equals its class number.
        FlexGridSlope.Rows = 1
        With FlexGridSlope
            .TextMatrix(0, 0) = "Class"
            .TextMatrix(0, 1) = " > Lower Limit"
            .TextMatrix(0, 2) = "<= Upper Limit"
            ' The selection spans header cells 0 to 2 so that the bold font and centred alignment
            ' apply to all three, and it is then collapsed to one cell.
            .Row = 0
            .Col = 0
            .RowSel = 0
            .ColSel = 2
            .CellFontBold = True
            .CellAlignment = 4
            .RowSel = 0
            .ColSel = 0
            .ColWidth(0) = 900
            .ColWidth(1) = 1400
            .ColWidth(2) = 1400

        End With


        cboClass.Items.Clear()
        cboClass.Text = ""
        txtUpLimit.Text = ""

        ' The combo text is converted to a number implicitly. For "3", rows 1, 2 and 3 are each
        ' added with lower limit 0 and upper limit 9999.
        For i = 1 To cboClasses.Text
            If i = Val(cboClasses.Text) Then
                sAll = Str(i) & vbTab & "0" & vbTab & "9999"
            Else
                sAll = Str(i) & vbTab & "0" & vbTab & "9999"
            End If
            FlexGridSlope.AddItem(sAll)
        Next i

        ' Only classes 1 to N-1 can be picked for editing, so the last class keeps 9999 as its
        ' upper limit. For 3 classes the list holds 1 and 2.
        For i = 1 To cboClasses.Text - 1
            cboClass.Items.Add(i)
        Next i

    End Sub

    ''' <summary>
    ''' Runs whenever the class count changes, so every earlier limit is lost and the grid is reset
    ''' to N default rows.
    ''' </summary>
    Private Sub cboClasses_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboClasses.SelectedValueChanged

        Dim i As Integer
        Dim sAll As String

        'Populate flex grid with default slope classes
        FlexGridSlope.Clear()
        FlexGridSlope.Rows = 1
        With FlexGridSlope
            .TextMatrix(0, 0) = "Class"
            .TextMatrix(0, 1) = " > Lower Limit"
            .TextMatrix(0, 2) = "<= Upper Limit"
            .Row = 0
            .Col = 0
            .RowSel = 0
            .ColSel = 2
            .CellFontBold = True
            .CellAlignment = 4
            .RowSel = 0
            .ColSel = 0
            .ColWidth(0) = 900
            .ColWidth(1) = 1400
            .ColWidth(2) = 1400
        End With


        cboClass.Items.Clear()
        cboClass.Text = ""
        txtUpLimit.Text = ""

        For i = 1 To cboClasses.Text
            If i = Val(cboClasses.Text) Then
                sAll = Str(i) & vbTab & "0" & vbTab & "9999"
            Else
                sAll = Str(i) & vbTab & "0" & vbTab & "9999"
            End If
            FlexGridSlope.AddItem(sAll)
        Next i

        For i = 1 To cboClasses.Text - 1
            cboClass.Items.Add(i)
        Next i

        cboClasses.Refresh()

    End Sub

    ''' <summary>
    ''' Sets the chosen class's upper limit and the next class's lower limit to the same value,
    ''' which keeps the ranges contiguous. Example with 3 classes: class 1 upper 5 makes row 1 "0 to
    ''' 5" and row 2 "5 to 9999".
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        If cboClass.Text = "" Or txtUpLimit.Text = "" Then
            MsgBox("You must select a current slope class and enter an upper limit value.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If
        If Val(cboClass.Text) > 1 Then
            ' Compares against the previous row's upper limit. Continuing the example, entering 3
            ' for class 2 fails because 3 < 5.
            If Val(txtUpLimit.Text) < Val(FlexGridSlope.TextMatrix(Val(cboClass.Text) - 1, 2)) Then
                MsgBox("The upper slope limit entered is less than the upper limit for the previous class ... please correct.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
        End If
        ' The next row is checked only when it is not the last class, since the last class keeps
        ' its 9999 upper limit. With 3 classes, class 1 is checked against row 2 and class 2 is
        ' not checked.
        If Val(cboClass.Text) < Val(cboClasses.Text) - 1 AndAlso Val(txtUpLimit.Text) > Val(FlexGridSlope.TextMatrix(Val(cboClass.Text) + 1, 2)) Then
            MsgBox("The upper slope limit entered is higher than the upper limit for the next class ... please correct.", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If
        ' The Else branch runs only when the typed class is the last one, which has no following
        ' row whose lower limit could be updated.
        If Val(cboClass.Text) < Val(cboClasses.Text) Then
            FlexGridSlope.TextMatrix(Val(cboClass.Text), 2) = txtUpLimit.Text
            FlexGridSlope.TextMatrix(Val(cboClass.Text) + 1, 1) = txtUpLimit.Text
        Else
            FlexGridSlope.TextMatrix(Val(cboClass.Text), 2) = txtUpLimit.Text
        End If

    End Sub

    ''' <summary>
    ''' Adding is possible only while an upper limit has been typed.
    ''' </summary>
    Private Sub txtUpLimit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUpLimit.TextChanged
        If txtUpLimit.Text <> "" Then
            cmdAdd.Enabled = True
        Else
            cmdAdd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Removes earlier LandSlope layers, builds the SlopeRemap table, reclassifies the slope grid
    ''' inside the ClipDem extent and mask, saves the result as a GRID, adds it to the map joined to
    ''' SlopeRemap, and marks slope as done.
    ''' </summary>
    Private Sub cmdReclassSlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReclassSlp.Click
        Dim i As Integer
        Dim pRasterOutDataSet As IRasterDataset
        Dim pDispRelClass As IDisplayRelationshipClass
        Dim pDispTable As IDisplayTable
        Dim pField As IField
        Dim pFields As IFields
        Dim pFieldEdit As IFieldEdit
        Dim pFieldsEdit As IFieldsEdit
        Dim pEnumLayer As IEnumLayer
        Dim pRasterAnalEnv As IRasterAnalysisEnvironment
        Dim pFeatWorkspace As IFeatureWorkspace
        Dim pLayer As ILayer
        Dim pMap As IMap
        Dim pRowBuffer As IRowBuffer
        Dim pRaster As IRaster
        Dim pMemRelFact As IMemoryRelationshipClassFactory
        Dim pRelationshipClass As IRelationshipClass
        Dim pMxDoc As IMxDocument

        pMxDoc = m_pApp.Document
        pMap = pMxDoc.FocusMap
        pEnumLayer = pMap.Layers(Nothing, True)
        pEnumLayer.Reset()
        pLayer = pEnumLayer.Next

        'Delete the LandSlope layer if exists
        Do While Not pLayer Is Nothing
            ' Matches on the "LandSlope" prefix, so layers named "LandSlope(...)" by earlier runs
            ' of this method are removed too.
            If Microsoft.VisualBasic.Left(pLayer.Name, 9) = "LandSlope" Then
                pMap.DeleteLayer(pLayer)
            End If
            pLayer = pEnumLayer.Next
        Loop

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ResetMasterProgress_NewReclass()

        pFields = New Fields
        pFieldsEdit = pFields
        ' The count must match the Field assignments below, at indexes 0 to 4. Row values use
        ' the same indexes, with OID at 0.
        pFieldsEdit.FieldCount = 5

        'OID field
        Dim fieldName As String = "OID"
        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 4
            .Precision = 0
            .Scale = 0
            .AliasName = fieldName
            .Name = fieldName
            .Type = esriFieldType.esriFieldTypeOID
        End With
        pFieldsEdit.Field(0) = pField

        'SlopeLo Field- Lower bound of the grid
        fieldName = "SlopeLo"
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            ' The numeric fields hold class bounds and class numbers. SlopeName is limited to 12
            ' characters, which the name-length check below enforces.
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = fieldName
            .Name = fieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(1) = pField

        'SlopeHi Field- Higher bound of the grid
        fieldName = "SlopeHi"
        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = fieldName
            .Name = fieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(2) = pField

        'SLOPECLASS Field
        fieldName = "SlopeClass"
        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = fieldName
            .Name = fieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(3) = pField

        'SlopeName Field
        fieldName = "SlopeName"
        pField = New ESRI.ArcGIS.Geodatabase.Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 12
            .AliasName = fieldName
            .Name = fieldName
            .Type = esriFieldType.esriFieldTypeString
        End With
        pFieldsEdit.Field(4) = pField

        'Create the database table in the project geodatabase
        Dim m_pWsFactory As IWorkspaceFactory = New AccessWorkspaceFactory
        pFeatWorkspace = m_pWsFactory.OpenFromFile(m_wsnOutGDB, 0)

        ' SlopeRemap is created in the project database opened from m_wsnOutGDB, not in the raster
        ' database.
        Dim pSlopeTab As ITable = CreatePGDBTable(pFeatWorkspace, "SlopeRemap", pFields)

        If optMulti.Checked Then
            Dim sName As String
            Dim pRowBufferValue As IRow
            ' Each grid row 1 to N becomes one remap row. Grid text for the lower and upper limits
            ' is stored in double fields.
            For i = 1 To CInt(Val(cboClasses.Text))
                pRowBufferValue = pSlopeTab.CreateRow
                pRowBufferValue.Value(1) = FlexGridSlope.TextMatrix(i, 1)
                pRowBufferValue.Value(2) = FlexGridSlope.TextMatrix(i, 2)
                ' The last class gets the value 999 instead of its number. For 3 classes the
                ' reclassed grid values are 1, 2 and 999.
                If i = Val(cboClasses.Text) Then
                    pRowBufferValue.Value(3) = 999
                Else
                    pRowBufferValue.Value(3) = FlexGridSlope.TextMatrix(i, 0)
                End If

                'Check SlopeName length
                sName = pRowBufferValue.Value(1) & "-" & pRowBufferValue.Value(2)
                If Len(sName) > 12 Then
                    MsgBox("You slope class name, '" & sName & "' is too long. Reduce the precision in your slope range bounds so that your slope class name is <= 12 characetrs.", MsgBoxStyle.Information, "ArcSWAT")
                    pSlopeTab = Nothing
                    Exit Sub
                End If

                pRowBufferValue.Value(4) = pRowBufferValue.Value(1) & "-" & pRowBufferValue.Value(2)
                pRowBufferValue.Store()
            Next
        Else
            ' Single-class mode writes one range from 0 to 999999999 with class 1, named "0-9999".
            Dim pRowBufferValue As IRow
            pRowBufferValue = pSlopeTab.CreateRow
            pRowBufferValue.Value(1) = 0
            pRowBufferValue.Value(2) = 999999999
            pRowBufferValue.Value(3) = 1
            pRowBufferValue.Value(4) = "0-9999"
            pRowBufferValue.Store()
        End If

        Dim pRasterReclObj As IReclassOp
        Dim pInRasDataset As IRasterDataset   'Input raster
        Dim pMaskRasDataset As IRasterDataset 'Input mask raster
        Dim pInmRsBandColl As IRasterBandCollection 'Input raster band collection (z values)
        Dim pOutmRsBandColl As IRasterBandCollection  'Output raster band collection (z values)
        Dim sRasname As String
        Dim sRasPath As String
        Dim pGeoDs As IGeoDataset
        Dim pRasWorkspace As IRasterWorkspace
        Dim pOutputDs As IRaster

        pRasterReclObj = New RasterReclassOp
        pInRasDataset = ws_opendataset(m_wsnGrid, "Slope")
        pMaskRasDataset = ws_opendataset(m_wsnGrid, "ClipDem")

        pRasterAnalEnv = pRasterReclObj

        pRaster = pMaskRasDataset.CreateDefaultRaster
        ' The extent and the mask both come from ClipDem, so only cells inside the clipped DEM are
        ' reclassified. The cell size follows the slope dataset.
        pRasterAnalEnv.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pMaskRasDataset, pMaskRasDataset)
        pRasterAnalEnv.Mask = pRaster
        pRasterAnalEnv.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pInRasDataset)

        ' Each slope value that falls in a SlopeLo to SlopeHi range is given that row's
        ' SlopeClass. Passing False means values outside every range are not kept as they are.
        pGeoDs = pRasterReclObj.Reclass(pInRasDataset, pSlopeTab, "SlopeLo", "SlopeHi", "SlopeClass", False)

        ' Restoring the environment stops the ClipDem extent and mask from staying on the
        ' operation object.
        pRasterAnalEnv.RestoreToPreviousDefaultEnvironment()

        '******Save output raster as a new dataset
        sRasname = "LandSlope"
        ' The returned name is used for the saved grid, for opening it again and for the layer
        ' name.
        sRasname = sGetUniqueName(sRasname, sTablesLocation)
        sRasPath = sTablesLocation
        Dim m_pWsRaFactory As IWorkspaceFactory = New RasterWorkspaceFactory
        pRasWorkspace = m_pWsRaFactory.OpenFromFile(sRasPath, 0)
        pOutputDs = pGeoDs
        pOutmRsBandColl = pOutputDs
        ' Clears any dataset that already has this name in the Grid folder before SaveAs writes
        ' it.
        DeleteExistentFile(sTablesLocation, sRasname, "IRasterDataset", "This file is used for the reclassed slope grid")

        '******Save output raster as a new dataset
        pRasterOutDataSet = pOutmRsBandColl.SaveAs(sRasname, pRasWorkspace, "GRID")
        Dim pRasterLayer As IRasterLayer
        Dim pDataset As IDataset

        pRasterLayer = New RasterLayer
        pDataset = pRasWorkspace.OpenRasterDataset(sRasname)
        pRasterLayer.CreateFromDataset(CType(pDataset, IRasterDataset))

        'Change the renderer and add the layer to the map
        sLandSlopeLyrName = "LandSlope" & "(" & sRasname & ")"
        pRasterLayer.Name = sLandSlopeLyrName
        pMxDoc = m_pApp.Document
        pMxDoc.AddLayer(pRasterLayer)

        ChangeToUVRenderer(pRasterLayer)

        pMemRelFact = New MemoryRelationshipClassFactory

        'Join the 'SlopeRemap' table to the layer's attribute table
        pDispTable = pRasterLayer
        Dim pTable As ITable
        pTable = pDispTable.DisplayTable

        pMemRelFact = New MemoryRelationshipClassFactory
        ' Joins SlopeRemap.SlopeClass to the raster table's Value field. Reclass wrote SlopeClass
        ' as each cell value, so a cell of 999 finds the remap row with class 999 and its
        ' SlopeName.
        pRelationshipClass = pMemRelFact.Open("LayertoLay", pSlopeTab, "SlopeClass", pTable, "Value", "forward", "backward", esriRelCardinality.esriRelCardinalityOneToMany)

        pDispRelClass = pRasterLayer
        ' A left outer join keeps every raster value row, even one that has no matching remap row.
        pDispRelClass.DisplayRelationshipClass(pRelationshipClass, esriJoinType.esriLeftOuterJoin)

        'Change the renderer to unique values
        ChangeRenderToUVRenderer("SlopeRemap", "SlopeRemap.SlopeName", "Slope(%)", sLandSlopeLyrName)

        pMxDoc.UpdateContents()
        pMxDoc.ActiveView.Refresh()
        pSlopeTab = Nothing

        System.Windows.Forms.Cursor.Current = Cursors.Default

        MsgBox("Slope reclassify completed!", MsgBoxStyle.Information, "ArcSWAT")

        ' The overlay button is enabled only when land use, soils and slope have all been
        ' reclassified. Choosing a new soil option sets bReclassLS back to False.
        bReclassSlope = True
        If bReclassLU = True And bReclassLS = True And bReclassSlope = True Then
            cmdOverlay.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Uses the Jet OLE DB provider to link the crop table from the database in m_wsnSwatGDB into
    ''' the project database, then shows the missing land use dialog modally.
    ''' </summary>
    Private Sub cmdMissingLu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMissingLu.Click

        cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
        cnSwatInput.Open()

        'create link tables for database inputs
        CreateLinkedAccessTable(cnSwatInput, m_wsnSwatGDB, "crop", "crop")

        cnSwatInput.Close()

        frmSelMissingLuForm = New frmSelMissingLu
        frmSelMissingLuForm.ShowDialog()
    End Sub


    ''' <summary>
    ''' The result is kept in bFinishedOverlay, and the completion message appears only when the
    ''' overlay returns True.
    ''' </summary>
    Private Sub cmdOverlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOverlay.Click

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        bFinishedOverlay = OverlayLandUseSoilsSlope(chkReport.Checked, chkFullHru.Checked)
        System.Windows.Forms.Cursor.Current = Cursors.Default

        If bFinishedOverlay = True Then
            MsgBox("Overlay of land use, soils and slope completed!", MsgBoxStyle.Information, "ArcSWAT")
        End If

    End Sub

#Region "CLOSE FORM"

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' The slope tab is selected before closing, the same step the Closing handler takes.
        SSTabl1.SelectTab("TabSlope")
        Me.Close()
    End Sub

#End Region

    'HELP SUBROUTINES


    Private Sub m_HelpItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'when right mouse click and help is selected

        If helpwin Is Nothing Then
            'if we never opened Help, then call Help form and show
            helpwin = New frmHelpMain
        ElseIf helpwin.noclose = False Then
            'if we previously opened Help, but it is closing, then re-call Help form and show
            helpwin = New frmHelpMain
        End If

        ' A new help window is made when none exists or when noclose is False, which the Closing
        ' handler sets before closing it. The help document then always opens at page 1.
        helpwin.BringToFront()

        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)

    End Sub

    Private Sub TabLandUse_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabLandUse.MouseEnter

        ' Each mouse-enter handler clears the menu and adds the one shared m_HelpItem back with
        ' new text and a new section key, so the menu holds a single help item.
        ContextMenu1.MenuItems.Clear() 'delete all menu items

        'Assign text and tag to the menu item
        m_strHelpItem = "Get Help: Land Use"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_06_01_02"

        Me.ContextMenu1.MenuItems.Add(m_HelpItem)

    End Sub

    Private Sub TabSoilData_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabSoilData.MouseEnter

        ContextMenu1.MenuItems.Clear() 'delete all menu items

        'Assign text and tag to the menu item
        m_strHelpItem = "Get Help: Soil Data"
        m_HelpItem.Text = m_strHelpItem
        ' The section key for the soil tab.
        m_HelpItemLoc = "SECTION_06_01_03"

        Me.ContextMenu1.MenuItems.Add(m_HelpItem)

    End Sub

    Private Sub TabSlope_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabSlope.MouseEnter

        ContextMenu1.MenuItems.Clear() 'delete all menu items

        'Assign text and tag to the menu item
        m_strHelpItem = "Get Help: Slope"
        m_HelpItem.Text = m_strHelpItem
        ' The section key for the slope tab.
        m_HelpItemLoc = "SECTION_06_01_04"

        Me.ContextMenu1.MenuItems.Add(m_HelpItem)

    End Sub

    Private Sub frmLULS_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter

        ContextMenu1.MenuItems.Clear() 'delete all menu items

        'Assign text and tag to the menu item
        m_strHelpItem = "Get Help: General Land Use / Soils Help"
        m_HelpItem.Text = m_strHelpItem
        ' The general key is used whenever the pointer enters the form outside a tab page.
        m_HelpItemLoc = "SECTION_06_01_05"

        Me.ContextMenu1.MenuItems.Add(m_HelpItem)

    End Sub

    Private Sub frmLULS_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        SSTabl1.SelectTab("TabSlope")

        If Not helpwin Is Nothing Then
            ' Setting noclose to False before Close makes the next help request create a fresh
            ' window instead of reusing this one.
            helpwin.noclose = False
            helpwin.Close()
        End If

    End Sub

    'Add column to soil flex grid
    Public Sub cboSTATSGO_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSTATSGO.TextChanged

        ' Every option needs the spatial join in pJoinCVAT2 and returns without a message when it
        ' is missing. Setting Cols to 2 drops columns added by an earlier choice before the new
        ' field columns are added.
        Try

            If cboSTATSGO.Text = "Stmuid" Then

                'Call function if there is a spatial join in place
                If pJoinCVAT2 Is Nothing Then Exit Sub


                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                FlexGridSoils.Cols = 2

                LUGridShp.AddColToFlexGrid("Stmuid", pJoinCVAT2)

                cmdLookUpLS.Enabled = True
                cmdReclassify2.Enabled = True
                ' Changing the soil key means soils must be reclassified again before the overlay
                ' button can be enabled.
                bReclassLS = False
                ' sSoilOption records the chosen key in lower case, joining combined fields with
                ' "+".
                sSoilOption = "stmuid"

                System.Windows.Forms.Cursor.Current = Cursors.Default

            ElseIf cboSTATSGO.Text = "S5id" Then

                'Call function if there is a spatial join in place
                If pJoinCVAT2 Is Nothing Then Exit Sub

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                FlexGridSoils.Cols = 2

                LUGridShp.AddColToFlexGrid("S5id", pJoinCVAT2)

                cmdLookUpLS.Enabled = True
                cmdReclassify2.Enabled = True
                bReclassLS = False
                sSoilOption = "s5id"

                System.Windows.Forms.Cursor.Current = Cursors.Default

            ElseIf cboSTATSGO.Text = "Stmuid+Seq" Then

                'Call function if there is a spatial join in place
                If pJoinCVAT2 Is Nothing Then Exit Sub

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                FlexGridSoils.Cols = 2

                LUGridShp.AddColToFlexGrid("Stmuid", pJoinCVAT2)
                ' The combined options add two columns, the map unit id and then the sequence or
                ' name field.
                LUGridShp.AddColToFlexGrid("Seqn", pJoinCVAT2)

                cmdLookUpLS.Enabled = True
                cmdReclassify2.Enabled = True
                bReclassLS = False
                sSoilOption = "stmuid+seqn"

                System.Windows.Forms.Cursor.Current = Cursors.Default

            ElseIf cboSTATSGO.Text = "Stmuid+Name" Then

                'Call function if there is a spatial join in place
                If pJoinCVAT2 Is Nothing Then Exit Sub

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                FlexGridSoils.Cols = 2

                LUGridShp.AddColToFlexGrid("Stmuid", pJoinCVAT2)
                LUGridShp.AddColToFlexGrid("Name", pJoinCVAT2)

                cmdLookUpLS.Enabled = True
                cmdReclassify2.Enabled = True
                bReclassLS = False
                sSoilOption = "stmuid+name"

                System.Windows.Forms.Cursor.Current = Cursors.Default

            End If

        Catch ex As Exception
            ' Any error from the join or the grid update is shown as a message instead of being
            ' raised.
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub
End Class
