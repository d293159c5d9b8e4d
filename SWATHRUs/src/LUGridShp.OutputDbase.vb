' Writes per-HRU area-percentage tables as dBASE tables in the folder sPathName, one output row
' per row of the histogram table pVat, whose columns 0, 1 and 2 are read as grid value, sequence
' value and pixel count. The module-level case type picks the layout: "landuse" writes the grid
' value, the area percentage and a fixed "No Data" LUSwat, while "landsoil" adds STMUID, MUID,
' sequence, S5ID, name and MUKEY values. In the "landsoil" case those values come from the tables
' in AttTablesArray, or, with a transfer grid and a four-field last table, from a relate built on
' the conversion layer. Each area percentage is computed from module-level dblAreaFactor,
' dDEMCellSize and dOverlapArea, and the shared status-bar progressor tracks the pVat rows. Any
' runtime error leaves through HandleError, and rows already stored stay in the output table.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem


Imports System.IO
Imports OleDb

Partial Module LUGridShp

    ''' <summary>
    ''' Takes the output folder and the histogram table, and reads module-level state: sCaseType,
    ''' sSelected, bTransFeatGrid, AttTablesArray, pConversionLayer, pMergeFClass and the area
    ''' inputs. In the single-table join path it also refills the module-level htGridStmuid and
    ''' htGridMuid. A case type other than "landuse" or "landsoil" creates no table at all.
    ''' </summary>
    Public Sub CreateOutPutFilesDbase(ByVal sPathName As String, ByVal pVat As ITable)

        ' Any runtime error below jumps to ErrHandler, for example a repeated key added to a
        ' Hashtable or CInt on a null cell. The sub then stops partway.
        On Error GoTo ErrHandler

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' This subroutine for the Layer Section of Selecting HRUs In the Ugrid
        '' *** Processing Dbase Output
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim pStatusBar As IStatusBar = m_pApp.StatusBar
        Dim pstepProg As IStepProgressor
        Dim pStatus As ITableHistogram
        Dim pRecord As IRow
        Dim m_pUHRURecordCursor As ICursor
        Dim pVatCount As Integer
        Dim pVatPos As Integer
        Dim iNewVatRowCount As Integer
        Dim i As Integer
        Dim j As Integer
        Dim x As Double
        Dim iCeiling As Integer
        Dim iLow As Integer
        Dim iHigh As Integer
        Dim iPrevHigh As Integer
        Dim pID As String
        ''''''''''''''''''
        Dim id As Integer
        Dim value As Integer
        Dim count As Integer
        Dim idLow As Integer
        Dim idHigh As Integer
        Dim valueLow As Integer
        Dim valueHigh As Integer
        Dim areaPer As Double
        Dim sTotalAreaHRU As Double
        Dim sCellCode As String
        Dim iCount As Integer
        Dim iCodeCount As Integer
        Dim bCodeExists As Boolean
        Dim iRaster As Integer
        Dim iOwner As Integer
        Dim iReal As Integer
        Dim iImag As Integer
        Dim sTotalCount As Integer
        Dim pIndex As Integer
        Dim pFileString As String
        Dim pReadString As String
        Dim iArea As Double
        Dim iAreaSum As Double
        Dim iAreaSave As Double
        Dim iAreaper As Double
        Dim iKey As Integer
        Dim sKey As String
        Dim pQuery As String
        Dim sLUSwatCode As String
        Dim iValueField As Integer
        Dim iFieldValue As Integer
        Dim pCursor As ICursor
        Dim bStatsGood As Boolean
        Dim pPixelCount As Integer
        ''''

        Dim m_sCaseType As String
        ' The tests below compare exactly against lowercase "landuse" and "landsoil", so any other
        ' spelling or capitalisation falls through both branches and nothing is written.
        m_sCaseType = sCaseType

        Dim sTableName As String
        Dim sTableNameLU As String

        Dim pField As IField
        Dim pFields As IFields
        Dim pFieldEdit As IFieldEdit
        Dim pFieldsEdit As IFieldsEdit
        Dim pFWorkspace As IFeatureWorkspace
        Dim pWorkspaceF As IWorkspaceFactory
        Dim pOutTable As ITable
        Dim pUHRUTableRows As IRow
        Dim sName As String

        'for setting fields (join fields) for muid and seq nunmber...
        Dim iDCount As Integer
        Dim pReadingRow As IRow
        Dim pGridValue As Integer
        Dim pArea As Double
        Dim sStmuid As String
        Dim sMUID As String
        Dim iSeqn As Integer
        Dim sSeqn As String
        'sseqn only used for setting fields, not changing seqn number...
        Dim iS5id As Integer
        Dim sS5id As String
        Dim sName2 As String
        Dim sLuSwat As String
        Dim sSoil As String
        Dim sMukey As String
        ' htName and htSoil are caches used only in the single-table join path, keyed by each
        ' attribute row's key-field value; htSoil holds MUKEY values.
        Dim htName As Hashtable
        Dim htSoil As Hashtable
        Dim bMuidFieldExists As Boolean

        'needs a new table and dim value for table count
        Dim iTableCount As Integer
        Dim pTable As ITable
        Dim pOutCursor As ICursor
        Dim pOutRow As IRow
        Dim bStmuidExists As Boolean
        Dim pFCursor As ICursor
        Dim iTableFieldCount As Integer
        Dim iTablePos As Integer
        Dim pFName As String
        Dim num1 As Integer
        Dim num2 As Integer
        Dim pFilter As IQueryFilter
        Dim pTRows As IRow
        Dim sFieldName As String
        Dim pRelTableClass As IDisplayTable
        Dim pRelClass As IRelationshipClass
        Dim pRelTable As ITable
        Dim pRelTab As ITable
        'added for streamgrid
        ''''''''''''''''''''''''''''''''''''''''
        Dim pConvLayer As IRasterLayer
        Dim pDisplayRelClass As IDisplayRelationshipClass
        Dim iFieldPosition As Integer 'used for creating hash table
        ' hst and htS5id are the matching caches for sequence numbers and S5ID values in the
        ' single-table join path.
        Dim hst As Hashtable
        Dim htS5id As Hashtable
        Dim iStmuidField As Integer
        Dim iMuidField As Integer
        Dim iSeqnField As Integer
        Dim iLakeField As Integer
        Dim iNameField As Integer
        Dim iSoilField As Integer

        ''''''''''''''''''''''''''''''''''''''''
        pVatCount = pVat.RowCount(Nothing)

        ' The progressor runs from 0 to the pVat row count, one step per histogram row; each loop
        ' sets Position explicitly, so the position follows the row index rather than accumulated
        ' steps.
        pstepProg = pStatusBar.ProgressBar
        pstepProg.MinRange = 0
        pstepProg.MaxRange = pVatCount
        pstepProg.StepValue = 1

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If m_sCaseType = "landuse" Then

            'creates new UHRU landuse .dbf table

            pFields = New Fields
            ' Three declared fields; the rows below write them at positions 1, 2 and 3 in
            ' declaration order (ObjectID, Areaper, LUSwat), one past their slots here.
            pFieldsEdit = pFields
            pFieldsEdit.FieldCount = 3

            sName = "ObjectID"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 4
                .Precision = 0
                .Scale = 0
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeInteger
            End With
            pFieldsEdit.Field(0) = pField

            sName = "Areaper"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 8
                .Precision = 7
                .Scale = 3
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeSingle
            End With
            ' Areaper is a Single field, so the Double areaPer is narrowed when stored.
            pFieldsEdit.Field(1) = pField


            sName = "LUSwat"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 8
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(2) = pField

            'create landuse uhru landuse table
            pWorkspaceF = New ShapefileWorkspaceFactory
            ' The folder is opened as a shapefile workspace, so CreateTable writes a standalone
            ' dBASE table into it.
            pFWorkspace = pWorkspaceF.OpenFromFile(sPathName, 0)

            ' The table name comes from module-level sTableLUJoinName.
            pOutTable = pFWorkspace.CreateTable(sTableLUJoinName, pFields, Nothing, Nothing, "")

            ' No lookup is done in this branch: each pVat row gives exactly one output row.
            For pVatPos = 0 To pVatCount - 1
                'pVat is output of loop of Zonal Histogram
                'pVat containts grid value and number of pixels = fields 'Value' and 'Count'
                pstepProg.Position = pVatPos
                ' Str puts a leading space before non-negative numbers, so row 3 of 10 reads
                ' "Reading record  3 of  10".
                pstepProg.Message = "Reading record " & Str(pVatPos) & " of " & Str(pVatCount)
                pstepProg.Step()
                pstepProg.Show()

                ' The new row is filled and then stored at the end of each pass.
                pUHRUTableRows = pOutTable.CreateRow

                Dim pLUCode As Integer


                ' GetRow takes an object ID, so reading by loop position relies on pVat's IDs
                ' running 0 to count-1.
                pReadingRow = pVat.GetRow(pVatPos)

                'change to gridvalue only after adding in ids from features,
                'not originally though...
                pUHRUTableRows.Value(1) = pReadingRow.Value(0)

                ' Column 2 of the histogram row is the pixel count; column 0, the grid value, went
                ' to output position 1 just above.
                pPixelCount = CInt(pReadingRow.Value(2))

                ''''Calculate the percentage of each land use/soil class in an HRU.....
                '''Calculate area per.....
                ' dblAreaFactor / dOverlapArea should = Area of specified id in HRU /VAT id AREA
                'Fill out empty LU Table by putting the Area per in the record....
                ' and putting in the Swat LUCode in 'LUSwat' field...
                areaPer = (dblAreaFactor * pPixelCount * (dDEMCellSize ^ 2) / dOverlapArea) * 100
                ' areaPer is the pixel count times the cell area, scaled by dblAreaFactor, as a
                ' percent of dOverlapArea. With a factor of 1, 50 pixels of 30-unit cells (900
                ' each) and an overlap area of 900000, that is 45000 / 900000 × 100 = 5.
                pUHRUTableRows.Value(2) = areaPer
                ' LUSwat is always written as "No Data"; no land-use code is looked up in this
                ' routine.
                pUHRUTableRows.Value(3) = "No Data"

                ''''end percentage code ''''''''''''''''''''''''''''''''''''''''''''''
                pUHRUTableRows.Store()

            Next
            pstepProg.Hide()

        ElseIf m_sCaseType = "landsoil" Then
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            sTableName = sPathName & sTableLSJoinName 'lsjoin11


            '''''''''''''''''''''''''''''''''''
            'These initialization variables are defined outside any setting if loop, so they are universal for settings...
            Dim sTableStmuid As String = ""
            ' These variables are reassigned only when a matching field is found, so a row whose
            ' lookup lacks a field keeps the value an earlier row left there.
            Dim sTableMuidString As String = ""
            Dim sTableSeqn As String = ""
            Dim sTablesS5id As String = ""
            Dim sTableName2 As String = ""
            Dim sTableSoil As String = ""
            '''''''''''''''''''''''''''''''''''

            'Value 2 seq number
            'stmuid, muid, seqn, s5id, name(comp), mukey
            pFields = New Fields
            pFieldsEdit = pFields
            ' Nine declared fields, filled at positions 1 to 9 in this order. The grid value goes
            ' to ObjectID, Soil (position 8) always receives "No Data", and the MUKEY value is
            ' written to Mukey (position 9).
            pFieldsEdit.FieldCount = 9

            sName = "ObjectID"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 4
                .Precision = 0
                .Scale = 0
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeInteger
            End With
            pFieldsEdit.Field(0) = pField


            sName = "Areaper"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 8
                .Precision = 7
                .Scale = 3
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeSingle
            End With
            pFieldsEdit.Field(1) = pField

            sName = "Stmuid"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 20
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(2) = pField


            sName = "Muid"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 20
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(3) = pField

            sName = "Seqn"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 8
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(4) = pField

            sName = "S5id"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 20
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(5) = pField

            sName = "Name"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 36
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(6) = pField


            sName = "Soil"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 36
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(7) = pField

            sName = "Mukey"
            pField = New Field
            pFieldEdit = pField
            With pFieldEdit
                .Length = 16
                .AliasName = sName
                .Name = sName
                .Type = esriFieldType.esriFieldTypeString
            End With
            pFieldsEdit.Field(8) = pField

            'create lusoil uhru landuse table

            pWorkspaceF = New ShapefileWorkspaceFactory
            ' Same folder and workspace type as the landuse case; only the table name and field
            ' list differ.
            pFWorkspace = pWorkspaceF.OpenFromFile(sPathName, 0)

            ' Created under module-level sTableLSJoinName.
            pOutTable = pFWorkspace.CreateTable(sTableLSJoinName, pFields, Nothing, Nothing, "")

            ' This stays False unless the transfer-grid check below finds a four-field table, so
            ' without bTransFeatGrid the join path further down always runs.
            Dim bMuidGridFieldExists As Boolean

            'creating new 'uhru' merge lsjoin shape file
            '' if setting for transfer grid selected then field calculations based on
            'relating poly file to transfer grid merge file
            If bTransFeatGrid = True Then

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Check the attribute table of the original features
                ' for the relationship to the transfer grid
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                bMuidGridFieldExists = False
                ' Only the last table added to AttTablesArray is tested, which needs at least one
                ' table in the array.
                iTableCount = AttTablesArray.Count
                Dim ptabletest As ITable
                ptabletest = AttTablesArray.Element(iTableCount - 1)
                ' A field count of exactly 4 is the only test for choosing the relate path; any
                ' other count leads to the join path.
                If ptabletest.Fields.FieldCount = 4 Then
                    bMuidGridFieldExists = True

                    ''''''''''''''''''''''''''''''''''''''''''''''''''
                Else
                    bMuidGridFieldExists = False

                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''
            End If
            If bTransFeatGrid = True Then
                ''' '''''Relate Seq of FeaturePoly to FeatGrid'''''''
                '******************************************************************
                ' This method uses the relationship class to create a new join/relation to the stream grid table ****Relationship/Relate****
                '********************************************************************
                ' This method creates a relationship class and displays it through the
                ' "display relationship class" object extension
                'Create new MemoryRelationshipClassFactory object to build new relclass
                Dim pMemRelClassFactory As IMemoryRelationshipClassFactory
                ' Factory that opens the in-memory relationship class below; the relationship
                ' lives only in memory and is not saved to the workspace.
                pMemRelClassFactory = New MemoryRelationshipClassFactory
                Dim pNewRelationClass As IRelationshipClass
                Dim pGeoLayer As IGeoFeatureLayer

                pConvLayer = pConversionLayer
                ' It needs a name, an object class from, a selection
                ' set from, an object class to, a selection set to,
                ' a name for the origin to destination
                ' direction, a name for the dest to origin direction
                ' and the cardinality

                pRelTableClass = pConvLayer
                ' The destination side of the relationship is the display table of the conversion
                ' layer.
                pRelTable = pRelTableClass.DisplayTable

                pMemRelFact = New MemoryRelationshipClassFactoryClass

                If pMergeFClass Is Nothing Then
                End If

                ' The relationship runs from the merged feature class to the layer table, matched
                ' on the field named sSelected on both sides, one-to-many, with "forward" and
                ' "backward" as the direction labels.
                pRelClass = pMemRelClassFactory.Open("LayertoLayer", pMergeFClass, sSelected, pRelTable, sSelected, "forward", "backward", esriRelCardinality.esriRelCardinalityOneToMany)


                'Add it to the Map (IDisplayRelationshipClass)
                pDisplayRelClass = pConvLayer
                ' Displaying it as a left outer join adds the merged feature class fields to the
                ' layer's table and keeps every layer row even where no feature matches.
                pDisplayRelClass.DisplayRelationshipClass(pRelClass, esriJoinType.esriLeftOuterJoin)

                ' The layer is read as an ITable so the loop below can search it and read the
                ' joined fields.
                pRelTab = pConvLayer
                '''''''''''''''''''''''Relate Query handled though
                '''''''''''''''''''''
                '''''''''''''''''''''''''''''''''
            Else

            End If
            Dim iStmuidFieldPosRela As Integer
            Dim iMuidFieldPosRela As Integer
            Dim iSeqnFieldPosRela As Integer
            Dim iS5idFieldPosRela As Integer
            Dim iNameFieldPosRela As Integer
            Dim iSoilFieldPosRela As Integer


            ' Relate path: each histogram row looks up its sequence value in the joined layer
            ' table and copies the soil attributes from the first match.
            If bMuidGridFieldExists Then
                For pVatPos = 0 To pVatCount - 1

                    pstepProg.Position = pVatPos
                    pstepProg.Message = "Reading record " & Str(pVatPos) & " of " & Str(pVatCount)
                    pstepProg.Step()
                    pstepProg.Show()

                    pReadingRow = pVat.GetRow(pVatPos)
                    ' Column 0 is the grid value written to output position 1; column 1 is the
                    ' sequence value used as the lookup key.
                    pGridValue = CInt(pReadingRow.Value(0))

                    ' CInt on a null cell raises an error, which ends the sub through ErrHandler.
                    iSeqn = CInt(pReadingRow.Value(1))
                    pPixelCount = CInt(pReadingRow.Value(2))

                    iDCount = pRelTab.RowCount(Nothing)
                    Dim iFieldDCount As Integer
                    ' The field count read here becomes the end bound of the field scan below.
                    iFieldDCount = pRelTab.Fields.FieldCount
                    Dim iValueDField As Integer
                    Dim iMukeyDField As Integer
                    Dim pFilterD As IQueryFilter
                    Dim pFCursorD As ICursor
                    Dim pTRowsD As IRow
                    Dim sFieldNameD As String


                    iValueDField = pRelTab.FindField("value")
                    iMukeyDField = pRelTab.FindField(sSelected)

                    ''''''''''''''''''''''''''''''''''''''''''''''''
                    pFilterD = New QueryFilter
                    ' Matches the layer's VALUE field against the histogram sequence; for example,
                    ' a row with sequence 12 searches VALUE = 12.
                    pFilterD.WhereClause = "VALUE = " & iSeqn

                    ' Only the first row with VALUE equal to the sequence value is used. If no row
                    ' matches, no output row is written for this histogram row.
                    pFCursorD = pRelTab.Search(pFilterD, False)
                    pTRowsD = pFCursorD.NextRow
                    ' The cursor is released as soon as the first row is taken, since only that
                    ' row is used.
                    If System.Runtime.InteropServices.Marshal.IsComObject(pFCursorD) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFCursorD)
                    pFCursorD = Nothing
                    If pTRowsD Is Nothing Then Continue For

                    ' The For end value is evaluated once before the loop starts, so reusing
                    ' iFieldDCount as both bound and counter still visits each field of the row
                    ' once.
                    For iFieldDCount = 0 To iFieldDCount - 1
                        ' Aliases are upper-cased and tested with InStr, so any alias that merely
                        ' contains the word matches.
                        sFieldNameD = UCase(pTRowsD.Fields.Field(iFieldDCount).AliasName)
                        ' Order matters: an alias containing STMUID also contains MUID, so STMUID
                        ' is tested first. Likewise SEQN comes before SEQ, and an alias such as
                        ' COMPNAME is already caught by the NAME test.
                        If InStr(sFieldNameD, "STMUID") <> 0 Then

                            sTableStmuid = pTRowsD.Value(iFieldDCount) & ""

                        ElseIf InStr(sFieldNameD, "MUID") <> 0 Then
                            sTableMuidString = pTRowsD.Value(iFieldDCount) & ""

                            ' A five-character MUID becomes a state-coded STMUID: the first two
                            ' characters go through StateDictionary with "1" and the last three
                            ' are appended, so "XY123" gives StateDictionary("XY", "1") & "123".
                            ' This overwrites any value read earlier from an STMUID field in the
                            ' same row.
                            If Len(sTableMuidString) = 5 Then
                                sTableStmuid = StateDictionary(Microsoft.VisualBasic.Left(sTableMuidString, 2), "1") & Microsoft.VisualBasic.Right(sTableMuidString, 3) & ""
                            ElseIf Len(sTableMuidString) = 3 Then
                                ' A three-character MUID ending in W (either case), such as "XYW",
                                ' maps to its state code followed by "000". Any other length
                                ' leaves sTableStmuid as it was.
                                If UCase(Microsoft.VisualBasic.Right(sTableMuidString, 1)) = "W" Then
                                    sTableStmuid = StateDictionary(Microsoft.VisualBasic.Left(sTableMuidString, 2), "1") & "000"
                                End If
                            End If

                        ElseIf InStr(sFieldNameD, "SEQN") <> 0 Then
                            sTableSeqn = pTRowsD.Value(iFieldDCount) & ""

                        ElseIf InStr(sFieldNameD, "SEQ") <> 0 Then
                            sTableSeqn = pTRowsD.Value(iFieldDCount) & ""

                        ElseIf InStr(sFieldNameD, "SEQNUM") <> 0 Then
                            sTableSeqn = pTRowsD.Value(iFieldDCount) & ""

                        ElseIf InStr(sFieldNameD, "S5ID") <> 0 Then
                            sTablesS5id = pTRowsD.Value(iFieldDCount) & ""

                        ElseIf InStr(sFieldNameD, "NAME") <> 0 Then
                            sTableName2 = pTRowsD.Value(iFieldDCount) & ""

                        ElseIf InStr(sFieldNameD, "COMPNAME") <> 0 Then
                            sTableName2 = pTRowsD.Value(iFieldDCount) & ""

                        ElseIf InStr(sFieldNameD, "MUKEY") <> 0 Then

                            ' Exit For stops the scan at the first alias containing MUKEY, so
                            ' fields after it in the row are not read for this row.
                            sTableSoil = pTRowsD.Value(iFieldDCount) & ""
                            Exit For

                        End If
                    Next

                    ' The area formula is the same as in the other branches; the relate lookup
                    ' does not change it.
                    areaPer = (dblAreaFactor * pPixelCount * (dDEMCellSize ^ 2) / dOverlapArea) * 100

                    pOutRow = pOutTable.CreateRow

                    ' Same nine positions as declared above; the lookup values fill positions 3 to
                    ' 7 and 9.
                    pOutRow.Value(1) = pGridValue
                    pOutRow.Value(2) = areaPer
                    pOutRow.Value(3) = sTableStmuid
                    pOutRow.Value(4) = sTableMuidString
                    pOutRow.Value(5) = sTableSeqn
                    pOutRow.Value(6) = sTablesS5id
                    pOutRow.Value(7) = sTableName2
                    pOutRow.Value(8) = "No Data"
                    pOutRow.Value(9) = sTableSoil
                    pOutRow.Store()

                Next

                ' The progressor is hidden only after the last histogram row.
                pstepProg.Hide()


            Else 'Joint
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '*****************************************************************
                ' This method uses the join object to join the attribute table to the vat ****JOIN/JOIN****
                '****************************************************************

                iTableCount = AttTablesArray.Count
                iTablePos = iTableCount - 1

                ' With one attribute table, all its rows are cached in hashtables keyed by the key
                ' field and each histogram row is answered by lookups. With several tables, each
                ' histogram row queries the tables in turn instead.
                If iTableCount = 1 Then


                    pTable = AttTablesArray.Element(0)
                    iDCount = pTable.RowCount(Nothing)
                    iTableFieldCount = pTable.Fields.FieldCount
                    ' The key field is VALUE if present, otherwise the field named sSelected.
                    iValueField = pTable.FindField("value")

                    'Assume only one time the sfeatField has been joined (always appended at the end)

                    sFieldName = "VALUE"
                    ' If neither field exists, iValueField stays -1 and the later reads of that
                    ' field raise an error into ErrHandler.
                    If iValueField = -1 Then
                        iValueField = pTable.FindField(sSelected)
                        sFieldName = sSelected

                    End If

                    'Find OWNER(MuID or UID) and SEQUENCE(SEQUENCE)(SEQN,MMSUB)) fields#

                    Dim iMuidUniqueValueCount As Integer

                    Dim iOwnerFieldPosition As Integer
                    Dim iSeqnFieldPosition As Integer
                    Dim iS5idFieldPosition As Integer
                    Dim iNameFieldPosition As Integer
                    Dim iSoilFieldPosition As Integer
                    Dim iStmuidFieldPosition As Integer
                    Dim iMuidFieldPosition As Integer

                    ' A position of 0 stands for "not found": the caches below are built only for
                    ' positions above 0, so a matching field at position 0 is treated as absent.
                    iStmuidFieldPosition = 0
                    ' The module-level caches are replaced with empty tables on each call through
                    ' this path.
                    htGridStmuid = New Hashtable

                    iMuidFieldPosition = 0
                    htGridMuid = New Hashtable


                    iSeqnFieldPosition = 0
                    'should create a grid value/seqn number hashtable

                    hst = New Hashtable

                    iS5idFieldPosition = 0
                    htS5id = New Hashtable

                    iNameFieldPosition = 0
                    htName = New Hashtable

                    iSoilFieldPosition = 0
                    htSoil = New Hashtable

                    ' Full scan with no filter. The first row locates the fields, and because
                    ' pTRows is not advanced before the While loop, it is also added to the
                    ' caches.
                    pFCursor = pTable.Search(Nothing, False)
                    pTRows = pFCursor.NextRow

                    'Find the field positions from the first row
                    If pTRows IsNot Nothing Then

                        ' Exact alias matches here, unlike the InStr tests of the relate path. The
                        ' For end value is fixed at loop start, so reusing iTableFieldCount as the
                        ' counter still visits each field once.
                        For iTableFieldCount = 0 To iTableFieldCount - 1
                            sFieldName = UCase(pTRows.Fields.Field(iTableFieldCount).AliasName)
                            If sFieldName = "STMUID" Then
                                sTableStmuid = pTRows.Value(iTableFieldCount) & ""
                                iStmuidFieldPosition = iTableFieldCount

                            ElseIf sFieldName = "MUID" Then
                                sTableMuidString = pTRows.Value(iTableFieldCount) & ""
                                iMuidFieldPosition = iTableFieldCount

                                If Len(sTableMuidString) = 5 Then
                                    sTableStmuid = StateDictionary(Microsoft.VisualBasic.Left(sTableMuidString, 2), "1") & Microsoft.VisualBasic.Right(sTableMuidString, 3) & ""
                                ElseIf Len(sTableMuidString) = 3 Then
                                    If UCase(Microsoft.VisualBasic.Right(sTableMuidString, 1)) = "W" Then
                                        sTableStmuid = StateDictionary(Microsoft.VisualBasic.Left(sTableMuidString, 2), "1") & "000"
                                    End If
                                End If
                            ElseIf sFieldName = "SEQN" Then
                                ' If a table has more than one of SEQN, SEQ and SEQNUM, the last
                                ' one in field order sets the position; NAME and COMPNAME behave
                                ' the same way.
                                sTableSeqn = pTRows.Value(iTableFieldCount) & ""
                                iSeqnFieldPosition = iTableFieldCount
                            ElseIf sFieldName = "SEQ" Then
                                sTableSeqn = pTRows.Value(iTableFieldCount) & ""
                                iSeqnFieldPosition = iTableFieldCount
                            ElseIf sFieldName = "SEQNUM" Then
                                sTableSeqn = pTRows.Value(iTableFieldCount) & ""
                                iSeqnFieldPosition = iTableFieldCount

                            ElseIf sFieldName = "S5ID" Then
                                sTablesS5id = pTRows.Value(iTableFieldCount) & ""
                                iS5idFieldPosition = iTableFieldCount

                            ElseIf sFieldName = "NAME" Then
                                sTableName2 = pTRows.Value(iTableFieldCount) & ""
                                iNameFieldPosition = iTableFieldCount
                            ElseIf sFieldName = "COMPNAME" Then
                                sTableName2 = pTRows.Value(iTableFieldCount) & ""
                                iNameFieldPosition = iTableFieldCount

                            ElseIf sFieldName = "MUKEY" Then
                                sTableSoil = pTRows.Value(iTableFieldCount) & ""
                                iSoilFieldPosition = iTableFieldCount

                            End If
                        Next

                    End If

                    ' Each attribute row is stored under its key-field value. Hashtable.Add raises
                    ' an error on a repeated key, which sends control to ErrHandler, so key values
                    ' must be unique in the table.
                    While Not pTRows Is Nothing
                        If iStmuidFieldPosition > 0 Then
                            htGridStmuid.Add(pTRows.Value(iValueField), pTRows.Value(iStmuidFieldPosition))
                        End If

                        If iMuidFieldPosition > 0 Then
                            ' A MUID of another length gives an empty state code for this key.
                            sTableMuidString = pTRows.Value(iMuidFieldPosition) & ""
                            ' The raw MUID text is cached here; the state-coded STMUID derived
                            ' from it is cached separately just below.
                            htGridMuid.Add(pTRows.Value(iValueField), sTableMuidString)
                            sTableStmuid = ""

                            If Len(sTableMuidString) = 5 Then
                                sTableStmuid = StateDictionary(Microsoft.VisualBasic.Left(sTableMuidString, 2), "1") & Microsoft.VisualBasic.Right(sTableMuidString, 3) & ""
                            ElseIf Len(sTableMuidString) = 3 Then
                                If UCase(Microsoft.VisualBasic.Right(sTableMuidString, 1)) = "W" Then
                                    sTableStmuid = StateDictionary(Microsoft.VisualBasic.Left(sTableMuidString, 2), "1") & "000"
                                End If
                            End If
                            ' Without an STMUID field, the state-coded MUID is stored under the
                            ' same key as the MUID.
                            ' Lookups below then read it from htGridStmuid whether it came from an
                            ' STMUID field or was derived from MUID.
                            If iStmuidFieldPosition = 0 Then
                                htGridStmuid.Add(pTRows.Value(iValueField), sTableStmuid)
                            End If

                        End If

                        If iSeqnFieldPosition > 0 Then
                            ' The sequence, S5ID, name and MUKEY caches follow the same keyed
                            ' pattern, each built only when its field was found.
                            hst.Add(pTRows.Value(iValueField), pTRows.Value(iSeqnFieldPosition))

                        End If
                        ' '''''''''''''hash table for S5id values'''''''''''''''''''''''''''
                        If iS5idFieldPosition > 0 Then
                            htS5id.Add(pTRows.Value(iValueField), pTRows.Value(iS5idFieldPosition))

                        End If
                        ''''''''''''''hashtable for name''''''''''''''''''''''''''
                        If iNameFieldPosition > 0 Then
                            htName.Add(pTRows.Value(iValueField), pTRows.Value(iNameFieldPosition))

                        End If
                        ''''''''''''''hashtable for soil''''''''''''''''''''''''''
                        If iSoilFieldPosition > 0 Then
                            htSoil.Add(pTRows.Value(iValueField), pTRows.Value(iSoilFieldPosition))
                        End If

                        pTRows = pFCursor.NextRow

                    End While

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    m_pUHRURecordCursor = pVat.Search(Nothing, False)
                    ' This second pass reads pVat through a cursor rather than GetRow, so it does
                    ' not depend on object ID numbering; pVatPos only feeds the progress text.
                    pRecord = m_pUHRURecordCursor.NextRow

                    pVatPos = 0
                    ' ---  ---  ---  ---  ---  ---  ---
                    While Not pRecord Is Nothing

                        '''''''''''''''''''''''''''''''''''''''''

                        pstepProg.Position = pVatPos
                        pstepProg.Message = "Reading record " & Str(pVatPos) & " of " & Str(pVatCount)
                        pstepProg.Step()
                        pstepProg.Show()

                        ' Lookups use the sequence value in column 1 as the key, not the grid
                        ' value; a histogram row with sequence 7 reads the cached attributes of
                        ' the attribute row whose key field is 7.
                        pGridValue = CInt(pRecord.Value(0))
                        iSeqn = CInt(pRecord.Value(1))
                        pPixelCount = CInt(pRecord.Value(2))

                        'look up the attribute values stored for this value
                        If iStmuidFieldPosition > 0 Then
                            ' With no STMUID field this is skipped, but the MUID block below still
                            ' reads htGridStmuid, where the derived value was cached.
                            sTableStmuid = CStr(htGridStmuid(iSeqn))
                        End If

                        If iMuidFieldPosition > 0 Then
                            sTableMuidString = CStr(htGridMuid(iSeqn))
                            sTableStmuid = CStr(htGridStmuid(iSeqn))
                        End If

                        If iSeqnFieldPosition > 0 Then
                            sTableSeqn = CStr(hst(iSeqn))
                        End If

                        If iS5idFieldPosition > 0 Then
                            sTablesS5id = CStr(htS5id(iSeqn))
                        End If

                        If iNameFieldPosition > 0 Then
                            sTableName2 = CStr(htName(iSeqn))
                        End If

                        If iSoilFieldPosition > 0 Then
                            sTableSoil = CStr(htSoil(iSeqn))
                        End If

                        ''''''''''''''''''''''''''''''''''''

                        areaPer = (dblAreaFactor * pPixelCount * (dDEMCellSize ^ 2) / dOverlapArea) * 100

                        ' One output row per histogram row in this path, stored even when none of
                        ' the caches held the key.
                        pUHRUTableRows = pOutTable.CreateRow


                        pUHRUTableRows.Value(1) = pGridValue
                        pUHRUTableRows.Value(2) = areaPer
                        pUHRUTableRows.Value(3) = sTableStmuid
                        pUHRUTableRows.Value(4) = sTableMuidString
                        pUHRUTableRows.Value(5) = sTableSeqn
                        pUHRUTableRows.Value(6) = sTablesS5id
                        pUHRUTableRows.Value(7) = sTableName2
                        pUHRUTableRows.Value(8) = "No Data"
                        pUHRUTableRows.Value(9) = sTableSoil

                        pUHRUTableRows.Store()

                        ' Advances the progress counter, which the cursor loop does not track
                        ' itself.
                        pVatPos = pVatPos + 1
                        pRecord = m_pUHRURecordCursor.NextRow

                    End While
                Else

                    'Find OWNER(MuID or UID) and SEQUENCE(SEQUENCE)(SEQN,MMSUB)) fields#

                    For pVatPos = 0 To pVatCount - 1

                        'loading for loop here
                        pstepProg.Position = pVatPos
                        pstepProg.Message = "Reading record " & Str(pVatPos) & " of " & Str(pVatCount)

                        pstepProg.Step()
                        pstepProg.Show()


                        ' Rows are fetched with GetRow by position used as object ID, as in the
                        ' landuse loop.
                        pRecord = pVat.GetRow(pVatPos)

                        pGridValue = CInt(pRecord.Value(0))

                        iSeqn = CInt(pRecord.Value(1))
                        pPixelCount = CInt(pRecord.Value(2))


                        ' Tables are tried in AttTablesArray order. The first table with a row
                        ' matching the sequence value supplies all attributes, and Exit For ends
                        ' the search, so later tables are not consulted for this row.
                        For iTablePos = 0 To iTableCount - 1

                            'attribute table and values retrieval and store
                            pTable = AttTablesArray.Element(iTablePos)

                            iDCount = pTable.RowCount(Nothing)

                            iTableFieldCount = pTable.Fields.FieldCount
                            ' The key field is chosen per table: VALUE, else the field named
                            ' sSelected.
                            iValueField = pTable.FindField("value")

                            'find value fields
                            sFieldName = "VALUE"
                            If iValueField = -1 Then
                                iValueField = pTable.FindField(sSelected)
                                sFieldName = sSelected 'should be already

                            End If

                            'search for the value that matches the filed


                            pFilter = New QueryFilter
                            ' The where clause combines the key field name and the sequence value,
                            ' for example VALUE = 7; only the first matching row is read.
                            pFilter.WhereClause = sFieldName & " = " & iSeqn

                            pFCursor = pTable.Search(pFilter, False)
                            pTRows = pFCursor.NextRow

                            'attribute table value retrieval

                            If pTRows IsNot Nothing Then

                                ' Exact alias matches, the same as the single-table scan; the
                                ' fixed For bound again lets the bound variable double as the
                                ' counter.
                                For iTableFieldCount = 0 To iTableFieldCount - 1
                                    sFieldName = UCase(pTRows.Fields.Field(iTableFieldCount).AliasName)
                                    If sFieldName = "STMUID" Then
                                        sTableStmuid = pTRows.Value(iTableFieldCount) & ""


                                    ElseIf sFieldName = "MUID" Then
                                        sTableMuidString = pTRows.Value(iTableFieldCount) & ""

                                        If Len(sTableMuidString) = 5 Then
                                            sTableStmuid = StateDictionary(Microsoft.VisualBasic.Left(sTableMuidString, 2), "1") & Microsoft.VisualBasic.Right(sTableMuidString, 3) & ""
                                        ElseIf Len(sTableMuidString) = 3 Then
                                            If UCase(Microsoft.VisualBasic.Right(sTableMuidString, 1)) = "W" Then
                                                sTableStmuid = StateDictionary(Microsoft.VisualBasic.Left(sTableMuidString, 2), "1") & "000"
                                            End If
                                        End If

                                    ElseIf sFieldName = "SEQN" Then
                                        sTableSeqn = pTRows.Value(iTableFieldCount) & ""

                                    ElseIf sFieldName = "SEQ" Then
                                        sTableSeqn = pTRows.Value(iTableFieldCount) & ""

                                    ElseIf sFieldName = "SEQNUM" Then
                                        sTableSeqn = pTRows.Value(iTableFieldCount) & ""

                                    ElseIf sFieldName = "S5ID" Then
                                        sTablesS5id = pTRows.Value(iTableFieldCount) & ""

                                    ElseIf sFieldName = "NAME" Then
                                        sTableName2 = pTRows.Value(iTableFieldCount) & ""

                                    ElseIf sFieldName = "COMPNAME" Then
                                        sTableName2 = pTRows.Value(iTableFieldCount) & ""


                                    ElseIf sFieldName = "MUKEY" Then
                                        sTableSoil = pTRows.Value(iTableFieldCount) & ""

                                    End If
                                Next

                                areaPer = (dblAreaFactor * pPixelCount * (dDEMCellSize ^ 2) / dOverlapArea) * 100

                                ' Written only when a table matched, so a histogram row that no
                                ' table matches produces no output row.
                                pUHRUTableRows = pOutTable.CreateRow


                                pUHRUTableRows.Value(1) = pGridValue
                                pUHRUTableRows.Value(2) = areaPer
                                pUHRUTableRows.Value(3) = sTableStmuid
                                pUHRUTableRows.Value(4) = sTableMuidString
                                pUHRUTableRows.Value(5) = sTableSeqn
                                pUHRUTableRows.Value(6) = sTablesS5id
                                pUHRUTableRows.Value(7) = sTableName2
                                pUHRUTableRows.Value(8) = "No Data"
                                pUHRUTableRows.Value(9) = sTableSoil

                                pUHRUTableRows.Store()

                                ' Leaves only the table loop; the outer loop moves on to the next
                                ' histogram row.
                                Exit For
                            End If

                            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                        Next

                    Next
                End If

                ' Closes the progressor for both join paths and drops the last cursor reference.
                pstepProg.Hide()
                pFCursor = Nothing
            End If
        End If


        ' The normal exit skips the error handler below.
        Exit Sub

ErrHandler:
        ' Reports the error as ES_ERROR with the routine and module names and location text built
        ' from Erl(). The sub then ends without removing rows already stored.
        HandleError(True, "CreateOutputFilesDbase " & "LUGridShp.vb " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, glErrorLevel.ES_ERROR, 0, 0, 0, 0)

    End Sub

End Module
