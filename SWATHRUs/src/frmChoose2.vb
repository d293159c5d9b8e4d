' Fills the third column of the land-use grid on frmLuSoils with land-cover names, looked up from
' the numeric codes in its first column. The names come from one of four tables in the SWAT
' personal geodatabase, or from a dBASE, comma-separated text or personal geodatabase table the
' user picks. Every name is then checked against the crop and urban tables over OLE DB. If two
' codes share a name, the land-use raster in the focus map is reclassified so each name keeps one
' code, saved as a new GRID, added to the map and joined to an area table. Then
' frmLuSoils.cmdOK5_Click runs and the grid is filled again by the same lookup. The work relies on
' module-level state set elsewhere, such as m_wsnSwatGDB, sLandName, sTablesLocation, sCaseType
' and m_pApp.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports OleDb


''' <summary>
''' Modal chooser for the land-use lookup source; all work is done in the OK handler, and Cancel
''' only closes the form.
''' </summary>
Public Class frmChoose2

    ''' <summary>
    ''' Owner window handle handed to HandleError when the OK handler fails.
    ''' </summary>
    Private m_ParentHWND As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs in three stages: look up names for each grid code, validate them against the crop and
    ''' urban tables, then merge duplicate names by remapping the raster and repeating the lookup.
    ''' The user's choice of source and the opened table are kept in pSWTable, pStTable, pSWType and
    ''' strFile, so the second lookup reads from the same source as the first.
    ''' </summary>
    Private Sub cmdOK4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK4.Click

        Dim i As Integer
        Dim pFilePath As String
        Dim pFileName As String
        Dim pGxDialog As IGxDialog
        Dim pGxObject As IGxObject
        Dim pEnumGxObject As IEnumGxObject
        Dim pGxObjectFilterColl As IGxObjectFilterCollection
        Dim pGxObjectFilterTbl As IGxObjectFilter
        Dim pGxObjectFilterTxt As IGxObjectFilter
        Dim pGxObjectFilterDB As IGxObjectFilter
        Dim pSWType As String
        Dim pCursor As ICursor
        Dim pRow As IRow
        Dim strFields(50) As String
        Dim aryLULU As DataRow()
        Dim aryULU As DataRow()
        Dim pGeoDs As IGeoDataset
        Dim pRasterLayer As IRasterLayer
        Dim bConnect As Boolean
        Dim daCropExist As OleDbDataAdapter
        Dim dtCropUse As DataTable
        Dim dtUrbUse As DataTable
        Dim strCropName As String
        Dim usexist As Boolean
        Dim intUse As Integer
        Dim myCommand As OleDbCommand
        Dim lRow As Integer
        Dim j As Integer
        Dim x As Integer
        Dim lUCode As Integer
        Dim pFeatWorkspaceLU As IFeatureWorkspace
        Dim pWorkspaceFactoryLU As IWorkspaceFactory
        Dim pFeatWorkspaceUse As IFeatureWorkspace
        Dim pWorkspaceFactoryUse As IWorkspaceFactory
        Dim pFeatWorkspaceUr As IFeatureWorkspace
        Dim pWorkspaceFactoryUr As IWorkspaceFactory
        Dim strLType As String
        Dim strLine As String
        Dim strCode As String
        Dim sUsedName As String
        Dim file1 As System.IO.StreamReader
        Dim lXID As Integer
        Dim lUBand As Integer
        Dim pRaster As IRaster
        Dim pRasterBandCol As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pTable As ITable
        Dim pJoinTable As ITable
        Dim pWorkspaceFac As IWorkspaceFactory
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim i2 As Integer
        Dim pNumberRemap As INumberRemap
        Dim pRaster2 As IRaster
        Dim pRasterBandCol2 As IRasterBandCollection
        Dim pRasterDescriptor As IRasterDescriptor
        Dim pRasterDataset As IRasterDataset
        Dim pReclassOp As IReclassOp
        Dim pRdWorkspace As IRasterWorkspace
        Dim TrGrid As SortedList
        Dim pWorkspace As IWorkspace
        Dim pWorkspaceFact As IWorkspaceFactory
        Dim strFile As String
        Dim file As System.IO.StreamReader


        ' Any runtime error, including a non-numeric code cell or a malformed text line, jumps to
        ' Err_Renamed and is logged as fatal.
        On Error GoTo Err_Renamed
        ' pStTable is shared state: the dBASE branch stores its table here and the second lookup
        ' pass reads it again.
        pStTable = New StandaloneTable
        pGxDialog = New GxDialog
        pGxObjectFilterTbl = New GxFilterTables
        pGxObjectFilterTxt = New GxFilterTextFiles
        pGxObjectFilterDB = New GxFilterPGDBTables

        ' Each built-in option opens a fixed table by name in the project geodatabase; only the
        ' table name differs between the four branches.
        If optUSGS.Checked = True Then
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            'open Access table (Populate lookup table)
            pWorkspaceFac = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
            ' m_wsnSwatGDB is the path of the Access personal geodatabase; the same path is used
            ' later for the Jet OLE DB connection.
            pFeatureWorkspace = pWorkspaceFac.OpenFromFile(m_wsnSwatGDB, 0)
            ' Stored in pSWTable so the lookup after the remap can reuse it without reopening.
            pSWTable = pFeatureWorkspace.OpenTable("usgs")

            ' Grid row 0 is the header, so data rows run from 1 to Rows - 1; lRow also bounds the
            ' duplicate check later.
            lRow = frmLuSoils.FlexGridLU.Rows - 1
            For i = 1 To lRow
                ' The column-0 text is converted to Integer; a cell that cannot convert raises an
                ' error and ends in the handler.
                lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                ' j is passed to GetRow as an object ID, so the table's IDs are expected to run
                ' from 1 to RowCount. Field 1 holds the code and field 2 the name; every row is
                ' scanned, so a later match overwrites an earlier one.
                For j = 1 To pSWTable.RowCount(Nothing)
                    If pSWTable.GetRow(j).value(1) = lUCode Then
                        frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pSWTable.GetRow(j).value(2)
                    End If
                Next
            Next
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        ElseIf optNLCD.Checked = True Then

            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            'open GDB (Populate lookup table)
            pWorkspaceFactoryLU = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
            pFeatWorkspaceLU = pWorkspaceFactoryLU.OpenFromFile(m_wsnSwatGDB, 0)
            ' Same lookup as the USGS branch, against the nlcd_lu table.
            pSWTable = pFeatWorkspaceLU.OpenTable("nlcd_lu")

            lRow = frmLuSoils.FlexGridLU.Rows - 1
            For i = 1 To lRow
                lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                For j = 1 To pSWTable.RowCount(Nothing)
                    If pSWTable.GetRow(j).value(1) = lUCode Then
                        frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pSWTable.GetRow(j).value(2)
                    End If
                Next
            Next
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        ElseIf optNLCD2001.Checked = True Then

            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            'open Access table (Populate lookup table)
            pWorkspaceFactoryUse = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
            pFeatWorkspaceUse = pWorkspaceFactoryUse.OpenFromFile(m_wsnSwatGDB, 0)
            ' Same lookup, against the nlcd2001_lu table.
            pSWTable = pFeatWorkspaceUse.OpenTable("nlcd2001_lu")

            lRow = frmLuSoils.FlexGridLU.Rows - 1
            For i = 1 To lRow
                lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                For j = 1 To pSWTable.RowCount(Nothing)
                    If pSWTable.GetRow(j).value(1) = lUCode Then
                        frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pSWTable.GetRow(j).value(2)
                    End If
                Next
            Next
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default


        ElseIf optCDL.Checked = True Then

            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            'open Access table (Populate lookup table)
            pWorkspaceFactoryUr = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
            pFeatWorkspaceUr = pWorkspaceFactoryUr.OpenFromFile(m_wsnSwatGDB, 0)
            ' Same lookup, against the CDL_lu table.
            pSWTable = pFeatWorkspaceUr.OpenTable("CDL_lu")

            lRow = frmLuSoils.FlexGridLU.Rows - 1
            For i = 1 To lRow
                lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                For j = 1 To pSWTable.RowCount(Nothing)
                    If pSWTable.GetRow(j).value(1) = lUCode Then
                        frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pSWTable.GetRow(j).value(2)
                    End If
                Next
            Next
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Else
            ' The GxDialog object also exposes the filter collection, so this cast configures the
            ' dialog's own filters.
            pGxObjectFilterColl = pGxDialog
            pGxObjectFilterColl.RemoveAllFilters()

            pGxObjectFilterColl.AddFilter(pGxObjectFilterTxt, False)
            pGxObjectFilterColl.AddFilter(pGxObjectFilterDB, False)
            ' The table filter is added with True, making it the default filter shown in the
            ' dialog.
            pGxObjectFilterColl.AddFilter(pGxObjectFilterTbl, True)
            pGxDialog.Title = "Select the table (*.dbf , *.txt or PGDB tables)"
            pGxDialog.ButtonCaption = "Select"
            pGxDialog.AllowMultiSelect = False
            pGxDialog.RememberLocation = True


            ' Shows the browse dialog; the selected objects come back in pEnumGxObject.
            bConnect = pGxDialog.DoModalOpen(0, pEnumGxObject)
            pFilePath = pGxDialog.FinalLocation.FullName
            pEnumGxObject.Reset()
            ' pFileName receives the name of the active filter, not a file name.
            pFileName = pGxDialog.ObjectFilter.Name

            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            ' x counts the selected objects; with multi-select off the loop handles one object.
            x = 0
            Do
                pGxObject = pEnumGxObject.Next
                If pGxObject Is Nothing Then
                    Exit Do
                End If
                x = x + 1
                pSWType = pGxObject.Category
                ' The catalog category string decides how the chosen table is read; any other
                ' category leaves the grid unchanged.
                Select Case pSWType
                    Case "dBASE Table"
                        pStTable.Table = pGxObject.InternalObjectName.Open()
                        lRow = frmLuSoils.FlexGridLU.Rows - 1
                        For i = 1 To lRow
                            lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                            ' dBASE rows are fetched by index from 0, with the code in field 1 and
                            ' the name in field 2.
                            For j = 0 To (pStTable.Table.RowCount(Nothing) - 1)
                                If pStTable.Table.GetRow(j).value(1) = lUCode Then
                                    ' A numeric name stops the whole handler at once, leaving the
                                    ' grid partly filled and the form open so the user can fix the
                                    ' table.
                                    If IsNumeric(pStTable.Table.GetRow(j).value(2)) = True Then
                                        MsgBox("Your land use codes must begin with an alphabetic character (A-Z). Please correct you land use lookup table.", MsgBoxStyle.Information, "ArcSWAT")
                                        Exit Sub
                                    End If
                                    frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pStTable.Table.GetRow(j).value(2)
                                End If
                            Next
                        Next

                    Case "Text File"
                        pStTable.Table = pGxObject.InternalObjectName.Open()
                        lRow = frmLuSoils.FlexGridLU.Rows - 1
                        ' strFile is kept so the second lookup pass can reread the same text file.
                        strFile = pGxObject.FullName

                        For i = 1 To lRow
                            lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                            ' The file is reopened for every grid row, and the first ReadLine
                            ' skips the header line.
                            file1 = New System.IO.StreamReader(strFile)
                            strLine = file1.ReadLine

                            Do
                                strLine = file1.ReadLine
                                If strLine Is Nothing Then Exit Do
                                ' Splits on the first comma; for the line "42, FRST", strCode
                                ' becomes "42" and sUsedName "FRST". A line with no comma makes
                                ' InStr return 0, so Left gets a length of -1, raises an error and
                                ' goes to the handler.
                                strCode = Microsoft.VisualBasic.Left(strLine, _
                                   InStr(strLine, ",") - 1)
                                strCode = Trim(strCode)
                                sUsedName = Mid(strLine, _
                                            InStr(strLine, ",") + 1)
                                sUsedName = Trim(sUsedName)
                                ' With Option Strict Off, the string is compared to the Integer as
                                ' a number, so "042" matches code 42.
                                If strCode = lUCode Then
                                    If IsNumeric(sUsedName) Then
                                        MsgBox("Your land use codes must begin with an alphabetic character (A-Z). Please correct you land use lookup table.", MsgBoxStyle.Information, "ArcSWAT")
                                        Exit Sub
                                    End If
                                    frmLuSoils.FlexGridLU.TextMatrix(i, 2) = sUsedName
                                    ' Unlike the built-in tables, the text branch keeps the first
                                    ' matching line for a code.
                                    Exit Do
                                End If
                            Loop While strLine IsNot Nothing
                            file1.Close()
                        Next
                    Case "Personal Geodatabase Table"
                        pSWTable = pGxObject.InternalObjectName.Open()
                        lRow = frmLuSoils.FlexGridLU.Rows - 1
                        For i = 1 To lRow
                            ' A fresh cursor per grid row restarts the scan at the first record.
                            ' The code is read from the second-to-last field and the name from the
                            ' last, so the table's layout must end with those two fields.
                            pCursor = pSWTable.Search(Nothing, False)
                            pRow = pCursor.NextRow
                            lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                            For j = 1 To pSWTable.RowCount(Nothing)
                                If pRow.Value(pSWTable.Fields.FieldCount - 2) = lUCode Then
                                    If IsNumeric(pRow.Value(pSWTable.Fields.FieldCount - 1)) Then
                                        MsgBox("Your land use codes must begin with an alphabetic character (A-Z). Please correct you land use lookup table.", MsgBoxStyle.Information, "ArcSWAT")
                                        Exit Sub
                                    End If
                                    frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pRow.Value(pSWTable.Fields.FieldCount - 1)
                                    ' The first matching record wins and the scan for this grid
                                    ' row stops.
                                    Exit For
                                End If
                                pRow = pCursor.NextRow
                            Next
                        Next
                End Select
            Loop

            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        End If

        pCursor = Nothing
        ' Opens the same .mdb through the Jet OLE DB provider; cnSwatInput is module-level and is
        ' closed on both the error exit and the normal path below.
        cnSwatInput = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnSwatGDB)
        cnSwatInput.Open()
        myCommand = New OleDbCommand("SELECT CPNM FROM crop;", cnSwatInput)
        myCommand.CommandTimeout = 30
        daCropExist = New OleDbDataAdapter
        daCropExist.SelectCommand = myCommand
        dtCropUse = New DataTable
        ' All crop names are loaded into memory so each grid name can be tested with
        ' DataTable.Select instead of one query per row.
        daCropExist.Fill(dtCropUse)

        myCommand = New OleDbCommand("SELECT URBNAME FROM urban;", cnSwatInput)
        myCommand.CommandTimeout = 30
        daCropExist = New OleDbDataAdapter
        daCropExist.SelectCommand = myCommand
        dtUrbUse = New DataTable
        daCropExist.Fill(dtUrbUse)

        'Check to see if there are duplicate codes if so run remap
        usexist = False
        ' lRow comes from whichever lookup branch ran, so only the rows just filled are validated.
        For i = 1 To lRow
            intUse = 0
            strCropName = frmLuSoils.FlexGridLU.TextMatrix(i, 2)
            ' Single quotes are doubled for the Select filter, so a name like O'Hare becomes
            ' 'O''Hare' and still matches.
            aryLULU = dtCropUse.Select("CPNM = '" & Replace(strCropName, "'", "''") & "'")
            aryULU = dtUrbUse.Select("URBNAME = '" & Replace(strCropName, "'", "''") & "'")
            'check if the name is in the crop or urban table, else exit sub
            If aryLULU.Length = 0 And aryULU.Length = 0 Then
                ' A name found in neither table aborts before any raster work, after closing the
                ' connection.
                MsgBox("The land cover: " & strCropName & " is not found in the crop or urban database. Please fix and try again.", MsgBoxStyle.Information, "ArcSWAT")
                cnSwatInput.Close()
                Exit Sub
            End If

            'Check the number of counts of the same landuse code
            For j = 1 To lRow
                ' The row counts itself, so intUse is at least 1 and a value of 2 or more means
                ' another row shares the name. For example, codes 41 and 42 both named FRST give
                ' intUse = 2 for each.
                If strCropName = frmLuSoils.FlexGridLU.TextMatrix(j, 2) Then
                    intUse = intUse + 1

                End If
            Next
            If intUse > 1 Then
                usexist = True
            End If

        Next
        cnSwatInput.Close()
        'Do the Remap to avoid duplicate codes
        'Run remap
        If usexist = True Then
            ' The remap takes the original raster codes as keys and the code each one should
            ' become as values.
            pNumberRemap = New ESRI.ArcGIS.GeoAnalyst.NumberRemapClass
            ' SortedList keyed by original code with an initial capacity of 500; Add raises an
            ' error on a repeated key, so each code may appear in the grid only once.
            TrGrid = New SortedList(500) 'Dictionary for grid values
            For i = 1 To lRow
                strLType = frmLuSoils.FlexGridLU.TextMatrix(i, 2)
                ' "X" marks rows already assigned; a row whose name is literally X is also skipped
                ' and gets no remap entry.
                If frmLuSoils.FlexGridLU.TextMatrix(i, 2) <> "X" Then
                    ' The first row with a given name maps its code to itself.
                    lXID = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                    lUBand = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                    TrGrid.Add(lXID, lUBand)
                    ' The name column is overwritten here, which is why the names must be looked
                    ' up again after the remap.
                    frmLuSoils.FlexGridLU.TextMatrix(i, 2) = "X"
                    ' Every other unmarked row with the same name maps to the first row's code.
                    ' For example, 41 FRST, 42 FRST and 43 AGRL give 41→41, 42→41 and 43→43.
                    For j = 1 To lRow
                        If strLType = frmLuSoils.FlexGridLU.TextMatrix(j, 2) And frmLuSoils.FlexGridLU.TextMatrix(j, 2) <> "X" Then
                            lXID = frmLuSoils.FlexGridLU.TextMatrix(j, 0)
                            lUBand = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                            TrGrid.Add(lXID, lUBand)
                            frmLuSoils.FlexGridLU.TextMatrix(j, 2) = "X"
                        End If
                    Next
                End If

            Next
            ' Entries are read back in ascending key order and passed to the remap as a double
            ' source value and an integer target.
            For i = 0 To TrGrid.Count - 1
                pNumberRemap.MapValue(CDbl(TrGrid.GetKey(i)), CInt(TrGrid.Item(TrGrid.GetKey(i))))
            Next
            pMxDoc = m_pApp.Document
            pMap = pMxDoc.FocusMap

            ' The layer is found by matching its name to sLandName; if none matches, pRasterLayer
            ' stays Nothing and the following calls fail into the handler.
            For i2 = 0 To pMxDoc.FocusMap.LayerCount - 1
                If pMxDoc.FocusMap.Layer(i2).Name = sLandName Then
                    pRasterLayer = pMxDoc.FocusMap.Layer(i2)
                    pGeoDs = pRasterLayer.Raster
                    Exit For
                End If
            Next
            pReclassOp = New RasterReclassOp
            pRasterDescriptor = New ESRI.ArcGIS.GeoAnalyst.RasterDescriptor
            ' The reclass reads the raster's "Value" field, which holds the land-use codes used as
            ' remap keys.
            pRasterDescriptor.Create(pGeoDs, Nothing, "Value")
            pRaster2 = pReclassOp.ReclassByRemap(pRasterDescriptor, pNumberRemap, False)
            ' The old layer is removed from the map before the reclassified raster is saved and
            ' added in its place.
            pMap.DeleteLayer(pRasterLayer)
            pWorkspaceFact = New ESRI.ArcGIS.DataSourcesRaster.RasterWorkspaceFactory
            pRdWorkspace = pWorkspaceFact.OpenFromFile(sTablesLocation, 0)
            pRasterBandCol2 = pRaster2

            ' Base names are reset, then made unique within sTablesLocation so existing outputs
            ' are not overwritten.
            sLandName = "LandUse"
            sLandUseLyrName = "SwatLandUseClass"
            sTableLUJoinName = "LUArea"
            sLandName = sGetUniqueName(sLandName, sTablesLocation)
            ' The .dbf extension is added after the uniqueness check, so only the base name is
            ' tested.
            sTableLUJoinName = sGetUniqueName(sTableLUJoinName, sTablesLocation) & ".dbf"
            sLandUseLyrName = sLandUseLyrName & "(" & sLandName & ")"
            frmLuSoils.lblLUGrid.Text = sTablesLocation & sLandName
            ' g_LUPath shares the new grid's full path with the rest of the program, matching the
            ' label shown on frmLuSoils.
            g_LUPath = frmLuSoils.lblLUGrid.Text
            ' Removes any raster dataset already using the name, so SaveAs does not collide with
            ' it.
            DeleteExistentFile(sTablesLocation, sLandName, "IRasterDataset", "")
            ' The reclassified raster is written as an ESRI GRID in sTablesLocation.
            pRasterDataset = pRasterBandCol2.SaveAs(sLandName, pRdWorkspace, "GRID")
            pRasterLayer = New RasterLayer
            pRasterLayer.CreateFromDataset(pRasterDataset)
            pMxDoc.AddLayer(pRasterLayer)

            ' The band-0 attribute table of the saved grid is what CreateOutPutFilesDbase
            ' receives.
            pRaster = pRasterDataset.CreateDefaultRaster()
            pRasterBandCol = pRaster
            pRasterBand = pRasterBandCol.Item(0)
            pTable = pRasterBand.AttributeTable
            CreateOutPutFilesDbase(sTablesLocation, pTable)

            pWorkspaceFac = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            pWorkspace = pWorkspaceFac.OpenFromFile(sTablesLocation, 0)
            pFeatureWorkspace = pWorkspace

            ' sCaseType picks the table to join; with any other value pJoinTable stays Nothing
            ' when JoinTables is called.
            Select Case sCaseType
                Case "landuse"
                    pJoinTable = pFeatureWorkspace.OpenTable(sTableLUJoinName)

                Case "landsoil"
                    pJoinTable = pFeatureWorkspace.OpenTable(sTableLSJoinName)
            End Select


            ' Joins the area table to the new raster layer on ObjectID.
            JoinTables(pRasterLayer, pJoinTable, "ObjectID")

            pMxDoc.UpdateContents()
            ' Calls frmLuSoils' OK handler directly, then reads FlexGridLU.Rows again because the
            ' grid may have a different row count.
            frmLuSoils.cmdOK5_Click(Nothing, Nothing)
            ' Second pass: the same source as the first pass fills the name column again. These
            ' branches do not repeat the numeric-name check.
            If optUSGS.Checked = True Then
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                lRow = frmLuSoils.FlexGridLU.Rows - 1
                For i = 1 To lRow
                    lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                    For j = 1 To pSWTable.RowCount(Nothing)
                        If pSWTable.GetRow(j).value(1) = lUCode Then
                            frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pSWTable.GetRow(j).value(2)
                        End If
                    Next
                Next
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            ElseIf optNLCD.Checked = True Then

                lRow = frmLuSoils.FlexGridLU.Rows - 1
                For i = 1 To lRow
                    lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                    For j = 1 To pSWTable.RowCount(Nothing)
                        If pSWTable.GetRow(j).value(1) = lUCode Then
                            frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pSWTable.GetRow(j).value(2)
                        End If
                    Next
                Next
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

            ElseIf optNLCD2001.Checked = True Then

                lRow = frmLuSoils.FlexGridLU.Rows - 1
                For i = 1 To lRow
                    lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                    For j = 1 To pSWTable.RowCount(Nothing)
                        If pSWTable.GetRow(j).value(1) = lUCode Then
                            frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pSWTable.GetRow(j).value(2)
                        End If
                    Next
                Next
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

            ElseIf optCDL.Checked = True Then

                lRow = frmLuSoils.FlexGridLU.Rows - 1
                For i = 1 To lRow
                    lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                    For j = 1 To pSWTable.RowCount(Nothing)
                        If pSWTable.GetRow(j).value(1) = lUCode Then
                            frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pSWTable.GetRow(j).value(2)
                        End If
                    Next
                Next


                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            Else

                pFileName = pGxDialog.ObjectFilter.Name
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                ' pSWType still holds the category of the object chosen in the first pass, so the
                ' same reader is used again.
                Select Case pSWType
                    Case "dBASE Table"
                        lRow = frmLuSoils.FlexGridLU.Rows - 1
                        For i = 1 To lRow
                            lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                            For j = 0 To (pStTable.Table.RowCount(Nothing) - 1)
                                If pStTable.Table.GetRow(j).value(1) = lUCode Then
                                    frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pStTable.Table.GetRow(j).value(2)
                                End If
                            Next
                        Next

                    Case "Text File"
                        lRow = frmLuSoils.FlexGridLU.Rows - 1
                        For i = 1 To lRow
                            lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                            ' Rereads the text file saved in strFile, again skipping the header
                            ' and taking the first match per code.
                            file = New System.IO.StreamReader(strFile)
                            strLine = file.ReadLine
                            Do
                                strLine = file.ReadLine
                                If strLine Is Nothing Then Exit Do
                                strCode = Microsoft.VisualBasic.Left(strLine, _
                                   InStr(strLine, ",") - 1)
                                strCode = Trim(strCode)
                                sUsedName = Mid(strLine, _
                                            InStr(strLine, ",") + 1)
                                sUsedName = Trim(sUsedName)
                                If strCode = lUCode Then
                                    frmLuSoils.FlexGridLU.TextMatrix(i, 2) = sUsedName
                                    Exit Do
                                End If

                            Loop While strLine IsNot Nothing
                            file.Close()
                        Next

                    Case "Personal Geodatabase Table"
                        lRow = frmLuSoils.FlexGridLU.Rows - 1
                        For i = 1 To lRow
                            ' Uses the same last-two-fields layout as the first pass.
                            pCursor = pSWTable.Search(Nothing, False)
                            pRow = pCursor.NextRow
                            lUCode = frmLuSoils.FlexGridLU.TextMatrix(i, 0)
                            For j = 1 To pSWTable.RowCount(Nothing)
                                If pRow.Value(pSWTable.Fields.FieldCount - 2) = lUCode Then
                                    frmLuSoils.FlexGridLU.TextMatrix(i, 2) = pRow.Value(pSWTable.Fields.FieldCount - 1)
                                    Exit For
                                End If
                                pRow = pCursor.NextRow
                            Next
                        Next
                End Select
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            End If
            pCursor = Nothing
        End If
        pGxDialog = Nothing
        ' Hides and closes the form only after the lookups, checks and any remap have finished.
        Me.Hide()
        Me.Close()
        Exit Sub

Err_Renamed:
        ' Reports the failing line via Erl together with a fixed file label, and logs it at FATAL
        ' level with this form's owner handle.
        HandleError(True, "frmChoose2LUSoilsfunctions.vb " & GetErrorLineNumberString(Erl()), Err.Number, _
                    Err.Source, Err.Description, _
                    LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)

    End Sub
    ''' <summary>
    ''' Closes without changing the grid or the map.
    ''' </summary>
    Private Sub cmdCancel4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel4.Click

        On Error GoTo Err_Renamed
        Me.Hide()
        Me.Close()
        Exit Sub

Err_Renamed:
        ' A failure while closing is only shown to the user, not logged.
        MsgBox(Err.Description)
    End Sub
    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
