' Fills the soil code columns of the frmLuSoils grid from a lookup table the user picks and, when
' several grid values end up with the same soil code, merges them into one raster class.
' cmdLookUpLS_Click opens a catalog dialog, reads the chosen dBASE, text or personal geodatabase
' table, and copies codes into columns 2 and 3 of each grid row whose column 0 value matches the
' table's key. It then counts duplicate soil keys, built by sSoilKey. If any exist, it
' reclassifies the current soil raster, saves and joins the new grid, and has frmLuSoils rebuild
' the grid before one last pass. State is shared through module fields such as sLandName,
' sTablesLocation, sCaseType, pStTable and pSWTable, and the soil option controls on this form
' decide how keys are compared.
Imports System.IO
Imports System.Data
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geometry
Imports System.Collections
Imports System.String
Imports System.Windows.Forms.Form

Partial Friend Class frmLULS
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Handler for the soil lookup button. Grid row 0 holds the headers and rows 1 to Rows-1 hold
    ''' the data. Column 0 is the grid value, matched against the table key. Columns 2 and 3 receive
    ''' the soil codes, but only when their header names the same code type as the table's field. A
    ''' validation failure stops the handler at once, so rows filled before that point keep their
    ''' new values.
    ''' </summary>
    Private Sub cmdLookUpLS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLookUpLS.Click
        'Read in an existing table from either a text file or dbf file
        On Error GoTo ERR1
        ' pStTable is a shared field. The dBASE and text branches point its Table at the selected
        ' object, so it always holds the most recently opened lookup table.
        pStTable = New StandaloneTable
        Dim pGxDialog As IGxDialog = New GxDialog
        Dim bQueryOK As Boolean
        Dim pCursor As ICursor
        Dim pEnumGxObj As IEnumGxObject
        Dim pEnumGxObj1 As IEnumGxObject
        Dim pEnumGxObj2 As IEnumGxObject
        Dim pGxObject As IGxObject
        Dim pGxFilterColl As IGxObjectFilterCollection
        Dim pRow As IRow
        Dim pGxFilter As IGxObjectFilter
        Dim pGxFilterT As IGxObjectFilter
        Dim pGxFilterP As IGxObjectFilter
        Dim sFgdbName As String
        Dim sExtensionType As String
        Dim sTempType As String
        Dim sCatType As String
        Dim sSeqType As String
        Dim bFlag As Boolean
        Dim nFlag As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim FieldName As String
        Dim sDatasetName As String
        Dim SLTextLine As String
        Dim fldName As String   'field name of text file attribute table
        Dim fldValue As Integer  'field value of text file attribute table
        Dim sThirdName As String  'third field name of text file attribute table
        Dim sThirdValue As String 'third field value of text file attribute table
        Dim sThirdVal As String  'third field value
        Dim sForthName As String  'forth field name of text file attribute table
        Dim sForthValue As String 'forth field value of text file attribute table
        Dim sForthVal As String  'forth field value
        Dim sGridCode As String
        Dim sLunameCurrent As String
        Dim textField As String
        Dim iSameSoilCount As Integer
        Dim bContinue As Boolean
        Dim pSoilMUID As String
        Dim pSoilMUIDCurrent As String
        Dim RasterName As String
        Dim sDirName As String
        Dim sSoilLookUpFileName As String
        Dim sSoilTable As String
        Dim pRasterDataset As IRasterDataset
        Dim pLayers() As ILayer
        Dim found As Boolean
        Dim sl As Integer
        Dim sGridOutFiles(50) As String
        Dim iCount As Integer
        Dim pStrm As StreamReader
        Dim sStationName As String
        Dim sStationID As String
        Dim sLAI As String
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument
        'Bandcollection in raster dataset
        Dim pRasterBandColl As IRasterBandCollection
        Dim pRasterBand As IRasterBand
        Dim pTable As ITable
        Dim pJoinTable As ITable
        Dim iix As Integer
        Dim pRaster As IRaster
        Dim pNewRaster As IRaster
        Dim pGeoDataset As IGeoDataset
        Dim pRasterLayer As IRasterLayer
        Dim pRasterTmp As IRaster
        Dim pFeatWorkspace As IFeatureWorkspace
        Dim pWorkspaceFact As IWorkspaceFactory
        Dim pWorkspace As IWorkspace
        Dim pNumRemap As INumberRemap
        Dim dOldValueMin As Integer
        Dim iNewValue As Integer

        Dim nRasterLayers As Integer
        Dim iLayer As Integer
        'raster descriptor interface
        Dim pRasterDesc As IRasterDescriptor
        'Reclassification operation interface
        Dim pReclassOp As IReclassOp
        'Raster dataset interface
        Dim pRasterDS As IRasterDataset
        'Raster workspace interface
        Dim pRasterWS As IRasterWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim SoilID As String
        Dim layer As ILayer

        ' Closes whatever may be open under VB file number 2 before the handler starts its own
        ' reading.
        FileClose(2)

        ' The dialog is cast to its filter collection so that it offers text files, dBASE tables
        ' and personal geodatabase tables. The True flag makes the dBASE filter the one shown
        ' first.
        pGxFilterColl = pGxDialog
        pGxFilterColl.RemoveAllFilters()
        pGxFilterT = New GxFilterTextFiles
        pGxFilterColl.AddFilter(pGxFilterT, False)
        pGxFilter = New GxFilterTables
        pGxFilterColl.AddFilter(pGxFilter, True)
        pGxFilterP = New GxFilterPGDBTables
        pGxFilterColl.AddFilter(pGxFilterP, False)
        pGxDialog.Title = "Select the table (*.dbf or *.txt)"
        pGxDialog.ButtonCaption = "Select"
        pGxDialog.AllowMultiSelect = False
        pGxDialog.RememberLocation = True
        ' AllowMultiSelect is False, so the enumeration holds at most the one object the user
        ' picked.
        bQueryOK = pGxDialog.DoModalOpen(0, pEnumGxObj)
        sDirName = pGxDialog.FinalLocation.FullName
        pEnumGxObj.Reset()
        ' This stores the name of the filter active when the dialog closed, not the name of the
        ' chosen file.
        sSoilLookUpFileName = pGxDialog.ObjectFilter.Name
        Cursor.Current = Cursors.WaitCursor
        i = 0
        ' sForthName starts empty, so a table with no fourth code field matches no case in the
        ' fourth-field Select blocks below.
        sForthName = ""

        found = False
        bContinue = True
        ' The selection is fetched only once. Every pass of the loop below works on this same
        ' object.
        pGxObject = pEnumGxObj.Next

        ' Pass 1 fills the grid and checks for duplicate soil keys. If there are none, bContinue
        ' becomes False and the loop ends. If there are duplicates, the merge runs and sets found.
        ' Pass 2 then reads the same table into the rebuilt grid. It leaves because found turned
        ' bContinue off at the top and the merge block is skipped.
        While bContinue
            If found Then bContinue = False

            ' With no selection there is nothing to read, so the loop ends and control goes
            ' straight to the soil code check after it.
            If pGxObject Is Nothing Then
                Exit While
            End If

            i = i + 1
            'Get the sCatType of the object selected
            sCatType = pGxObject.Category
            ' The catalog category string of the selected object picks the reader. Any other
            ' category fills nothing, and the code goes directly to the duplicate check with the
            ' grid as it was.
            Select Case sCatType
                Case "dBASE Table"
                    pStTable.Table = pGxObject.InternalObjectName.Open
                    ' j is the index of the last data row, since row 0 of the grid is the header
                    ' row.
                    j = frmLuSoils.FlexGridSoils.Rows - 1
                    k = pStTable.Table.Fields.FieldCount
                    ' Field 1 is taken as the key that is compared with grid column 0. Field 2,
                    ' and field 3 when present, hold the codes. Other field counts show a message
                    ' but do not leave the handler.
                    If k = 3 Then
                        sThirdName = pStTable.Table.Fields.Field(2).AliasName
                    ElseIf k = 4 Then
                        sThirdName = pStTable.Table.Fields.Field(2).AliasName
                        sForthName = pStTable.Table.Fields.Field(3).AliasName
                    Else
                        MsgBox("Invalid dimension of table", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR")
                    End If

                    ' The alias of the third field names the code type. Its values are copied only
                    ' when grid column 2 already carries the same header, so the table has to
                    ' match the soil option set up in the grid.
                    Select Case UCase(sThirdName)
                        Case "STMUID"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 2)) = "STMUID" Then
                                ' For every grid row, the whole table is scanned with GetRow by
                                ' position. Nothing stops the scan at a match, so when several
                                ' table rows share a key, the last one wins.
                                For l = 1 To j
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    For m = 0 To pStTable.Table.RowCount(Nothing) - 1
                                        If pStTable.Table.GetRow(m).Value(1) = fldValue Then
                                            ' A STMUID code longer than five characters, or one
                                            ' failing the Str(Val()) test, aborts the whole lookup
                                            ' after resetting the cursor.
                                            If Len(pStTable.Table.GetRow(m).Value(2)) > 5 Or Str(Val((pStTable.Table.GetRow(m).Value(2)))) < 5 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If
                                            ' The value is copied unchanged into column 2 of the
                                            ' matching grid row.
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, pStTable.Table.GetRow(m).Value(2))
                                        End If
                                    Next m
                                Next l
                            Else
                            End If

                        ' Same scan as for STMUID, but the S5ID code must be exactly six
                        ' characters long.
                        Case "S5ID"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 2)) = "S5ID" Then
                                For l = 1 To j
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    'search the table for the target value (fldValue)
                                    For m = 0 To pStTable.Table.RowCount(Nothing) - 1
                                        If pStTable.Table.GetRow(m).Value(1) = fldValue Then
                                            ' The two length tests together accept only a length
                                            ' of exactly six. For example, "12345" or "1234567"
                                            ' both stop the handler.
                                            If Len(pStTable.Table.GetRow(m).Value(2)) > 6 Or Len(pStTable.Table.GetRow(m).Value(2)) < 6 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If
                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, pStTable.Table.GetRow(m).Value(2))
                                        End If
                                    Next m
                                Next l
                            Else
                            End If
                        ' A NAME code may be up to 30 characters long. Column 2 is widened so that
                        ' longer names stay readable.
                        Case "NAME"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 2)) = "NAME" Then
                                For l = 1 To j
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    'search the table for the target value (fldValue)
                                    For m = 0 To pStTable.Table.RowCount(Nothing) - 1
                                        If pStTable.Table.GetRow(m).Value(1) = fldValue Then
                                            If Len(pStTable.Table.GetRow(m).Value(2)) > 30 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If

                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_ColWidth(2, 2600)
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, pStTable.Table.GetRow(m).Value(2))
                                        End If
                                    Next m
                                Next l
                            Else
                            End If
                        Case Else
                            MsgBox("Invalid table", 0 + 16, "ERROR")

                    End Select

                    ' Only four-field tables reach these cases. Their fourth field fills grid
                    ' column 3 under the same header-matching rule used for column 2.
                    Select Case UCase(sForthName)
                        Case "SEQN"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 3)) = "SEQN" Then
                                For l = 1 To j
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    'search the table for the target value (fldValue)
                                    For m = 0 To pStTable.Table.RowCount(Nothing) - 1
                                        If pStTable.Table.GetRow(m).Value(1) = fldValue Then
                                            ' SEQN values longer than four characters, or failing
                                            ' the comparison with 21, stop the lookup.
                                            If Len(pStTable.Table.GetRow(m).Value(3)) > 4 Or Str(Val((pStTable.Table.GetRow(m).Value(3)))) > 21 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If
                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 3, pStTable.Table.GetRow(m).Value(3))
                                        End If
                                    Next m
                                Next l
                            Else
                            End If

                        ' A NAME in the fourth field goes to column 3, with the same 30-character
                        ' limit and column widening as before.
                        Case "NAME"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 3)) = "NAME" Then
                                For l = 1 To j
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    'search the table for the target value (fldValue)
                                    For m = 0 To pStTable.Table.RowCount(Nothing) - 1
                                        If pStTable.Table.GetRow(m).Value(1) = fldValue Then
                                            If Len(pStTable.Table.GetRow(m).Value(3)) > 30 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If

                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_ColWidth(3, 2600)
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 3, pStTable.Table.GetRow(m).Value(3))
                                        End If
                                    Next m
                                Next l
                            Else
                            End If
                    End Select
                ' For text files, the catalog table is opened only to inspect its field names. The
                ' values themselves are read line by line with a StreamReader.
                Case "Text File"
                    Dim pGxMultipatch As IGxObject
                    Dim sSoilsTextName As String
                    'Check the table dimension (2d or 3d)
                    pStTable.Table = pGxObject.InternalObjectName.Open
                    ' With no Seqn field, the table counts as two-column when Name is missing or
                    ' when FindField reports Name at index 1. Any other position of Name, or any
                    ' Seqn field, makes it three-column. That choice decides how each line is
                    ' split below.
                    If pStTable.Table.FindField("Seqn") = -1 Then
                        If pStTable.Table.FindField("Name") = -1 Or pStTable.Table.FindField("Name") = 1 Then
                            '2-dimensions
                            k = 2
                        Else
                            '3-dimensions
                            k = 3
                        End If
                    Else
                        k = 3
                    End If

                    ' The full path of the selected file is what the StreamReader opens for every
                    ' grid row.
                    sSoilsTextName = pGxObject.FullName

                    'Read in the table with 2-dimensions
                    If k = 2 Then
                        j = frmLuSoils.FlexGridSoils.Rows - 1
                        For l = 1 To j
                            fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                            ' The column 2 header is upper-cased here, so the file header below is
                            ' compared without regard to case.
                            textField = UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 2))
                            ' The file is reopened for each grid row, so every search starts again
                            ' at the header line. The work therefore grows with grid rows times
                            ' file lines.
                            pStrm = New StreamReader(sSoilsTextName)
                            SLTextLine = pStrm.ReadLine()
                            ' The header splits at its first comma. For "VALUE","STMUID", the
                            ' first name is VALUE and the third name is STMUID once quotes and
                            ' spaces are removed. Only the second part is used afterwards.
                            sLunameCurrent = Strings.Left(SLTextLine, InStr(SLTextLine, ",") - 1)
                            sLunameCurrent = Strings.Replace(Strings.Trim(sLunameCurrent), """", "")
                            sThirdName = Mid(SLTextLine, InStr(SLTextLine, ",") + 1)
                            sThirdName = Strings.Replace(Strings.Trim(sThirdName), """", "")
                            ' If the file's code column does not match the column 2 header, this
                            ' grid row is left untouched. The file is then closed, and the next
                            ' row is tried.
                            If UCase(sThirdName) = textField Then
                                Do
                                    SLTextLine = pStrm.ReadLine()
                                    ' ReadLine returns Nothing at end of file, which ends the
                                    ' search for this grid row. Blank or whitespace-only lines are
                                    ' skipped.
                                    If SLTextLine Is Nothing Then Exit Do
                                    If Strings.Trim(SLTextLine) = "" Then Continue Do
                                    ' A data line such as "10,12345" gives the key 10 and the code
                                    ' 12345, split at the first comma. Everything after that comma
                                    ' counts as the code.
                                    fldName = (Strings.Left(SLTextLine, InStr(SLTextLine, ",") - 1))
                                    fldName = Strings.Trim(fldName)
                                    sThirdVal = Mid(SLTextLine, InStr(SLTextLine, ",") + 1)
                                    sThirdVal = Strings.Trim(sThirdVal)
                                    ' The key text from the file is compared with the integer
                                    ' taken from grid column 0.
                                    If fldName = fldValue Then
                                        ' STMUID and S5ID keep reading after a match, so a later
                                        ' line with the same key overwrites the cell. NAME stops
                                        ' at its first match.
                                        Select Case UCase(sThirdName)
                                            Case "STMUID"
                                                If Len(sThirdVal) > 5 Or Str(Val(sThirdVal)) < 5 Then
                                                    MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                    Cursor.Current = Cursors.Default
                                                    pStrm.Close()
                                                    Exit Sub
                                                End If
                                                frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, sThirdVal)
                                            Case "S5ID"
                                                If Len(sThirdVal) > 6 Or Len(sThirdVal) < 6 Then
                                                    MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                    Cursor.Current = Cursors.Default
                                                    pStrm.Close()
                                                    Exit Sub
                                                End If
                                                frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, sThirdVal)
                                            Case "NAME"
                                                If Len(sThirdVal) > 30 Then
                                                    MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                    Cursor.Current = Cursors.Default
                                                    pStrm.Close()
                                                    Exit Sub
                                                End If
                                                frmLuSoils.FlexGridSoils.set_ColWidth(2, 2600)
                                                frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, sThirdVal)
                                                Exit Do
                                        End Select
                                    End If
                                Loop Until SLTextLine Is Nothing
                            Else
                                'Invalid table is selected
                            End If
                            ' Closes the reader for this grid row before the next row reopens the
                            ' file.
                            pStrm.Close()
                        Next l
                    ElseIf k = 3 Then
                        'Read in the table with 3-dimensions
                        j = frmLuSoils.FlexGridSoils.Rows - 1
                        'For read in operation
                        sSoilsTextName = pGxObject.FullName
                        ' Three-column text files fill columns 2 and 3 together from each matching
                        ' line.
                        For l = 1 To j
                            fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)

                            pStrm = New StreamReader(sSoilsTextName)
                            SLTextLine = pStrm.ReadLine()
                            sLunameCurrent = Strings.Left(SLTextLine, InStr(SLTextLine, ",") - 1)
                            sLunameCurrent = Strings.Replace(Strings.Trim(sLunameCurrent), """", "")

                            ' The middle field lies between the first and the last comma. For
                            ' VALUE,STMUID,SEQN (17 characters, commas at 6 and 13), Mid takes 6
                            ' characters from position 7, giving STMUID. Right takes 17-13=4
                            ' characters, giving SEQN.
                            sThirdName = Mid(SLTextLine, InStr(SLTextLine, ",") + 1, InStrRev(SLTextLine, ",") - InStr(SLTextLine, ",") - 1)
                            sThirdName = Strings.Replace(Strings.Trim(sThirdName), """", "")
                            sForthName = Strings.Right(SLTextLine, Len(SLTextLine) - InStrRev(SLTextLine, ","))
                            sForthName = Strings.Replace(Strings.Trim(sForthName), """", "")
                            ' Both header names must match the grid's column 2 and 3 headers,
                            ' ignoring case. Otherwise no value is read for this row.
                            If UCase(sThirdName) = UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 2)) And UCase(sForthName) = UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 3)) Then
                                Do
                                    SLTextLine = pStrm.ReadLine()
                                    If SLTextLine Is Nothing Then Exit Do
                                    If Strings.Trim(SLTextLine) = "" Then Continue Do
                                    fldName = Strings.Left(SLTextLine, InStr(SLTextLine, ",") - 1)
                                    fldName = Strings.Replace(Strings.Trim(fldName), """", "")
                                    ' Data lines use the same first-comma and last-comma split.
                                    ' For example, 10,12345,3 gives the key 10, the third value
                                    ' 12345 and the fourth value 3, each with quotes and spaces
                                    ' removed.
                                    sThirdVal = Mid(SLTextLine, InStr(SLTextLine, ",") + 1, InStrRev(SLTextLine, ",") - InStr(SLTextLine, ",") - 1)
                                    sThirdVal = Strings.Replace(Strings.Trim(sThirdVal), """", "")
                                    sForthVal = Strings.Right(SLTextLine, Len(SLTextLine) - InStrRev(SLTextLine, ","))
                                    sForthVal = Strings.Replace(Strings.Trim(sForthVal), """", "")
                                    If fldName = fldValue Then
                                        ' The fourth header picks the checks. In both cases the
                                        ' third value must pass the five-character STMUID test.
                                        ' The fourth value is then checked as a SEQN (length and
                                        ' the comparison with 21) or as a name (up to 30
                                        ' characters).
                                        Select Case UCase(sForthName)
                                            Case "SEQN"
                                                If Len(sThirdVal) > 5 Or Str(Val(sThirdVal)) < 5 Then
                                                    MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                    Cursor.Current = Cursors.Default
                                                    pStrm.Close()
                                                    Exit Sub
                                                End If
                                                If Len(sForthVal) > 4 Or Val(sForthVal) > 21 Then
                                                    MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                    Cursor.Current = Cursors.Default
                                                    pStrm.Close()
                                                    Exit Sub
                                                End If
                                                ' Both cells are written only after both values have
                                                ' passed their checks. This SEQN case has no Exit
                                                ' Do, so a later line with the same key overwrites
                                                ' them.
                                                frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, sThirdVal)
                                                frmLuSoils.FlexGridSoils.set_TextMatrix(l, 3, sForthVal)
                                            Case "NAME"
                                                If Len(sThirdVal) > 5 Or Str(Val(sThirdVal)) < 5 Then
                                                    MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                    pStrm.Close()
                                                    Exit Sub
                                                End If
                                                If Len(sForthVal) > 30 Then
                                                    MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                    Cursor.Current = Cursors.Default
                                                    pStrm.Close()
                                                    Exit Sub
                                                End If
                                                ' A name match writes both cells, widens column 3,
                                                ' and stops reading this grid row at the first
                                                ' matching line.
                                                frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, sThirdVal)
                                                frmLuSoils.FlexGridSoils.set_ColWidth(3, 2600)
                                                frmLuSoils.FlexGridSoils.set_TextMatrix(l, 3, sForthVal)
                                                Exit Do
                                        End Select
                                    End If
                                Loop Until SLTextLine Is Nothing
                            Else
                                'Invalid table is selected
                            End If
                            ' Closes the reader for this grid row.
                            pStrm.Close()
                        Next l
                    Else
                        MsgBox("Invalid dimension of table", 0 + 16, "ERROR")

                    End If
                Case "Personal Geodatabase Table"
                    Dim tableno As Integer
                    ' pSWTable is a shared field that holds the opened geodatabase table for the
                    ' code below.
                    pSWTable = pGxObject.InternalObjectName.Open
                    'check the first field name: if it is OBJECTID the codes start at the third field, otherwise at the second
                    Dim fldName1 As String
                    fldName1 = pSWTable.Fields.Field(0).Name

                    j = frmLuSoils.FlexGridSoils.Rows - 1
                    k = pSWTable.Fields.FieldCount
                    ' When the first field is OBJECTID, the code names sit one position further
                    ' along. Three or four fields are accepted in that case, and two or three
                    ' fields otherwise. This position-based choice only decides which code types
                    ' are looked for.
                    If fldName1 = "OBJECTID" Then
                        If k = 3 Then
                            sThirdName = pSWTable.Fields.Field(2).AliasName
                        ElseIf k = 4 Then
                            sThirdName = pSWTable.Fields.Field(2).AliasName
                            sForthName = pSWTable.Fields.Field(3).AliasName
                        Else
                            MsgBox("Invalid dimension of table", 0 + 16, "ERROR")
                        End If
                    Else
                        If k = 2 Then
                            sThirdName = pSWTable.Fields.Field(1).AliasName
                        ElseIf k = 3 Then
                            sThirdName = pSWTable.Fields.Field(1).AliasName
                            sForthName = pSWTable.Fields.Field(2).AliasName
                        Else
                            MsgBox("Invalid dimension of table", 0 + 16, "ERROR")
                        End If
                    End If
                    Dim iStm As Integer
                    Dim iName As Integer
                    Dim iS5ID As Integer
                    Dim iSeq As Integer
                    Dim iValue As Integer

                    'Get the field Index
                    iStm = pSWTable.FindField("STMUID")
                    iName = pSWTable.FindField("NAME")
                    iS5ID = pSWTable.FindField("S5ID")
                    iSeq = pSWTable.FindField("SEQN")
                    iValue = -1
                    ' The lookup of VALUE runs under Resume Next with iValue preset to -1, so a
                    ' failed lookup leaves -1. In that case the VALUE_ field is tried next.
                    On Error Resume Next
                    iValue = pSWTable.FindField("VALUE")
                    On Error GoTo ERR1
                    'Handles if the user accidentally truncated the "VALUE" to "VALUE_" in the pws table.
                    If iValue = -1 Then
                        iValue = pSWTable.FindField("VALUE_")
                    End If

                    Select Case UCase(sThirdName)
                        Case "STMUID"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 2)) = "STMUID" Then
                                For l = 1 To j
                                    'Get the first record of the table
                                    pCursor = pSWTable.Search(Nothing, False)
                                    pRow = pCursor.NextRow
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    ' The scan is bounded by RowCount rather than by NextRow
                                    ' returning Nothing. It advances one record at the end of each
                                    ' step.
                                    For m = 1 To pSWTable.RowCount(Nothing)
                                        If pRow.Value(iValue) = fldValue Then
                                            ' Same STMUID rule as for the other table types: more
                                            ' than five characters, or failing the Str(Val())
                                            ' test, stops the lookup.
                                            If Len(pRow.Value(iStm)) > 5 Or Str(Val(pRow.Value(iStm))) < 5 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If
                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, pRow.Value(iStm))
                                            Exit For

                                        End If
                                        'move to the next record
                                        pRow = pCursor.NextRow()
                                    Next m
                                Next l
                            Else
                            End If

                        Case "S5ID"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 2)) = "S5ID" Then
                                For l = 1 To j
                                    'Get the first record of the table
                                    pCursor = pSWTable.Search(Nothing, False)
                                    pRow = pCursor.NextRow
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    For m = 1 To pSWTable.RowCount(Nothing)
                                        If pRow.Value(iValue) = fldValue Then
                                            ' S5ID codes from the geodatabase must be exactly six
                                            ' characters long.
                                            If Len(pRow.Value(iS5ID)) > 6 Or Len(pRow.Value(iS5ID)) < 6 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If
                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, pRow.Value(iS5ID))
                                            Exit For
                                        End If
                                        'move to the next record
                                        pRow = pCursor.NextRow()
                                    Next
                                Next l
                            Else
                            End If
                        Case "NAME"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 2)) = "NAME" Then
                                For l = 1 To j
                                    'Get the first record of the table
                                    pCursor = pSWTable.Search(Nothing, False)
                                    pRow = pCursor.NextRow
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    For m = 1 To pSWTable.RowCount(Nothing)
                                        If pRow.Value(iValue) = fldValue Then
                                            ' A NAME longer than 30 characters stops the lookup. A
                                            ' valid one widens column 2 and fills it.
                                            If Len(pRow.Value(iName)) > 30 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If
                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_ColWidth(2, 2600)
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, pRow.Value(iName))
                                            Exit For
                                        End If
                                        'move to the next record
                                        pRow = pCursor.NextRow()
                                    Next
                                Next l
                            Else
                            End If

                        Case Else
                            MsgBox("Invalid table", 0 + 16, "ERROR")
                    End Select

                    ' The fourth code field fills column 3 with the SEQN or NAME rules used for
                    ' the other table types.
                    Select Case UCase(sForthName)
                        Case "SEQN"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 3)) = "SEQN" Then
                                For l = 1 To j
                                    'Get the first record of the table
                                    pCursor = pSWTable.Search(Nothing, False)
                                    pRow = pCursor.NextRow
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    For m = 1 To pSWTable.RowCount(Nothing)
                                        If pRow.Value(iValue) = fldValue Then
                                            ' A SEQN longer than four characters, or failing the
                                            ' comparison with 21, aborts the lookup.
                                            If Len(pRow.Value(iSeq)) > 4 Or Str(Val(pRow.Value(iSeq))) > 21 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If
                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 3, pRow.Value(iSeq))
                                            Exit For
                                        End If
                                        'move to the next record
                                        pRow = pCursor.NextRow()
                                    Next
                                Next l
                            Else
                            End If

                        Case "NAME"
                            If UCase(frmLuSoils.FlexGridSoils.get_TextMatrix(0, 3)) = "NAME" Then
                                For l = 1 To j
                                    'Get the first record of the table
                                    pCursor = pSWTable.Search(Nothing, False)
                                    pRow = pCursor.NextRow
                                    'get the field value (STMUID)
                                    fldValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                    For m = 1 To pSWTable.RowCount(Nothing)
                                        If pRow.Value(iValue) = fldValue Then
                                            If Len(pRow.Value(iName)) > 30 Then
                                                MsgBox("Wrong format!", 0 + 16, "ERROR")
                                                Cursor.Current = Cursors.Default
                                                Exit Sub
                                            End If
                                            'at this point, it is found
                                            frmLuSoils.FlexGridSoils.set_ColWidth(3, 2600)
                                            frmLuSoils.FlexGridSoils.set_TextMatrix(l, 3, pRow.Value(iName))
                                            Exit For
                                        End If
                                        'move to the next record
                                        pRow = pCursor.NextRow()
                                    Next
                                Next l
                            Else
                            End If
                    End Select
            End Select

            ' Counts, for each grid row, how many rows share its soil key; the row itself is
            ' included. For example, codes A, B, A give a count of 2 on row 1, so bContinue
            ' becomes True and the merge runs. All-unique codes leave bContinue False and end the
            ' loop after this pass.
            If Not found Then

                For l = 1 To j
                    iSameSoilCount = 0
                    ' STMUID, S5ID, SSURGO and user soils compare column 2 alone. The combined
                    ' STATSGO choices compare column 2 joined to column 3, matching how sSoilKey
                    ' builds keys.
                    If optSSURGO.Checked = True Or optUserSoil.Checked = True Or (optStatsgo.Checked = True And (cboSTATSGO.Text = "Stmuid" Or UCase(cboSTATSGO.Text) = "S5ID")) Then
                        SoilID = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 2)
                        For sl = 1 To j
                            If SoilID = frmLuSoils.FlexGridSoils.get_TextMatrix(sl, 2) Then
                                iSameSoilCount = iSameSoilCount + 1
                            End If
                        Next sl
                    ElseIf optStatsgo.Checked = True And (cboSTATSGO.Text = "Stmuid+Seq" Or cboSTATSGO.Text = "Stmuid+Name") Then
                        SoilID = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 2) + frmLuSoils.FlexGridSoils.get_TextMatrix(l, 3)
                        For sl = 1 To j
                            If SoilID = frmLuSoils.FlexGridSoils.get_TextMatrix(sl, 2) + frmLuSoils.FlexGridSoils.get_TextMatrix(sl, 3) Then
                                iSameSoilCount = iSameSoilCount + 1
                            End If
                        Next sl
                    End If
                    ' If no soil option matches, the count stays 0 and the loop ends as if there
                    ' were no duplicates.
                    If iSameSoilCount > 1 Then
                        bContinue = True
                        Exit For
                    Else
                        bContinue = False
                    End If
                Next l
            End If

            If bContinue Then
                ' A fresh remap is built for each merge, mapping every grid value to the value of
                ' the first row in its group.
                pNumRemap = New NumberRemap
                Dim pHashList1 As SortedList
                ' The SortedList keeps the remap entries in ascending key order. Its argument is
                ' only the starting capacity.
                pHashList1 = New SortedList(100000)
                ' Builds the remap: every grid value in column 0 maps to the grid value of the
                ' first row that has the same soil code in column 2 (joined to column 3 for the
                ' combined STATSGO choices). Example: rows 10→A, 20→B,
                ' 30→A give 10→10, 20→20 and 30→10, so cells 10 and 30 fall into one class.
                For l = 1 To j
                    ' The key is read before the row is marked, because marking overwrites column
                    ' 2 with "X".
                    SoilID = sSoilKey(l)
                    ' "X" in column 2 marks a row already assigned to a group. This way each grid
                    ' value enters the remap exactly once, and its code column no longer holds the
                    ' code until the grid is rebuilt.
                    If frmLuSoils.FlexGridSoils.get_TextMatrix(l, 2) <> "X" Then
                        dOldValueMin = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                        iNewValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                        ' SortedList.Add throws when the key already exists. Grid column 0 values
                        ' must therefore be unique, or the handler ends in ERR1.
                        pHashList1.Add(dOldValueMin, iNewValue)
                        frmLuSoils.FlexGridSoils.set_TextMatrix(l, 2, "X")
                        For sl = 1 To j
                            ' The inner loop gathers later unmarked rows with the same key and
                            ' maps them to row l's value. Row l itself is skipped because it was
                            ' just marked.
                            If SoilID = sSoilKey(sl) And frmLuSoils.FlexGridSoils.get_TextMatrix(sl, 2) <> "X" Then
                                dOldValueMin = frmLuSoils.FlexGridSoils.get_TextMatrix(sl, 0)
                                iNewValue = frmLuSoils.FlexGridSoils.get_TextMatrix(l, 0)
                                pHashList1.Add(dOldValueMin, iNewValue)
                                frmLuSoils.FlexGridSoils.set_TextMatrix(sl, 2, "X")
                            End If
                        Next sl
                    End If
                Next l
                ' Copies the sorted pairs into the NumberRemap, converting each old value to
                ' Double and each new value to Integer.
                For l = 0 To pHashList1.Count - 1
                    pNumRemap.MapValue(CDbl(pHashList1.GetKey(l)), CInt((pHashList1.Item(pHashList1.GetKey(l)))))
                Next

                ' Get map.
                pMxDoc = m_pApp.Document
                pMap = pMxDoc.FocusMap
                'Get soil raster layer to be removed
                For iLayer = 0 To pMxDoc.FocusMap.LayerCount - 1
                    ' The soil raster is found by the layer name stored in sLandName. That field
                    ' is reassigned further down so the next merge finds the new layer.
                    If pMxDoc.FocusMap.Layer(iLayer).Name = sLandName Then
                        pRasterLayer = pMxDoc.FocusMap.Layer(iLayer)
                        pGeoDataset = pRasterLayer.Raster
                        Exit For
                    End If
                Next


                'Create the reclassification operation
                pReclassOp = New RasterReclassOp
                'Create the raster descriptor
                pRasterDesc = New RasterDescriptor
                'Create the raster descriptor using the unique values algorithm
                pRasterDesc.Create(pGeoDataset, Nothing, "Value")
                'Reclassify the dataset based on the remap
                pRaster = pReclassOp.ReclassByRemap(pRasterDesc, pNumRemap, False)
                'Remove the previous layer
                pMap.DeleteLayer(pRasterLayer)
                ' Refreshes the table of contents after the old soil layer is removed. The
                ' reclassified raster held in pRaster is saved further down.
                pMxDoc.UpdateContents()

                'Create workspace
                pWorkspaceFactory = New RasterWorkspaceFactory
                ' The output grid goes to the sTablesLocation folder, which is also the folder in
                ' which unique names are looked up.
                pRasterWS = pWorkspaceFactory.OpenFromFile(sTablesLocation, 0)

                'Query interface
                pRasterBandColl = pRaster

                'Create new raster name
                sLandName = "LandSoils"
                ' These fixed base names are turned into unique names within sTablesLocation by
                ' sGetUniqueName.
                sLandSoilLyrName = "SwatSoilClass"
                sTableLSJoinName = "SoilsArea"
                sLandName = sGetUniqueName(sLandName, sTablesLocation)
                ' The join table name gets ".dbf" appended, and the layer title wraps the grid
                ' name. For example, a unique grid name LandSoils2 gives the layer title
                ' SwatSoilClass(LandSoils2).
                sTableLSJoinName = sGetUniqueName(sTableLSJoinName, sTablesLocation) + ".dbf"
                sLandSoilLyrName = sLandSoilLyrName + "(" + sLandName + ")"
                ' The label shows the folder and grid name joined directly, with no separator
                ' added between them.
                frmLuSoils.lblSoilsGrid.Text = sTablesLocation + sLandName

                'Check if the file exists
                DeleteExistentFile(sTablesLocation, sLandName, "IRasterDataset", "")
                'Save as the file and create the Raster Dataset
                pRasterDS = pRasterBandColl.SaveAs(sLandName, pRasterWS, "GRID")
                'Build raster attribute table
                BuildRasterTable(sTablesLocation + sLandName)

                'Create new raster layer
                pRasterLayer = New RasterLayer
                ' The new layer is created from the saved dataset, not from the in-memory reclass
                ' result.
                pRasterLayer.CreateFromDataset(pRasterDS)
                'Add layer to map
                pMxDoc.AddLayer(pRasterLayer)
                pMxDoc.UpdateContents()


                'Build raster attribute table
                pNewRaster = pRasterDS.CreateDefaultRaster
                'Query interface
                pRasterBandColl = pNewRaster

                '---------------------------------------------------------------------------------
                'Original function: BuildStatsAndHist
                '---------------------------------------------------------------------------------

                'Get a single raster band from the collection
                pRasterBand = pRasterBandColl.Item(0)
                'Get the table from the raster dataset
                pTable = pRasterBand.AttributeTable

                '---------------------------------------------------------------------------------
                'End of original function
                '---------------------------------------------------------------------------------
                Call CreateOutPutFilesDbase(sTablesLocation, pTable)

                'Create a feature workspace
                pWorkspaceFact = New ShapefileWorkspaceFactory
                ' A shapefile workspace on the same folder is what opens the .dbf join tables by
                ' name.
                pWorkspace = pWorkspaceFact.OpenFromFile(sTablesLocation, 0)
                pFeatWorkspace = pWorkspace

                'Determine whether to perform join operation for landsoils or landuse case
                Select Case sCaseType
                    Case "landuse"
                        pJoinTable = pFeatWorkspace.OpenTable(sTableLUJoinName)
                    Case "landsoil"
                        ' The table named just above must already be present in sTablesLocation by
                        ' this point, or OpenTable raises an error into ERR1.
                        pJoinTable = pFeatWorkspace.OpenTable(sTableLSJoinName)
                End Select

                'Joining attribute table to area grid
                Call JoinTables(pRasterLayer, pJoinTable, "ObjectID")
                ' Refreshes the map contents after the join.
                pMxDoc.UpdateContents()


                'Assign values to LS grid coding
                Call frmLuSoils.cmdOK6_Click(Nothing, Nothing)

                ' The grid's row count is read again because the calls above may rebuild the grid.
                ' j is later passed to CheckSoilCodes.
                j = frmLuSoils.FlexGridSoils.Rows - 1

                ' Re-runs the handler for the active soil option, so frmLuSoils refreshes its grid
                ' for that option.
                If optStatsgo.Checked Then
                    Call frmLuSoils.cboSTATSGO_TextChanged(Nothing, Nothing)
                ElseIf optSSURGO.Checked Then
                    Call frmLuSoils.optSSURGO_Click(Nothing, Nothing)
                ElseIf optUserSoil.Checked Then
                    Call frmLuSoils.optUserSoil_Click(Nothing, Nothing)
                End If


                ' Setting found makes the next pass the last one. At the top of that pass, found
                ' turns bContinue off.
                found = True

            End If
        End While


        ' Maps the active soil option to the table key passed to CheckSoilCodes. The STATSGO cases
        ' compare the combo text exactly, including its case.
        If optStatsgo.Checked Then
            Select Case cboSTATSGO.Text
                Case "Stmuid"
                    sSoilTable = "stmuid"
                Case "Stmuid+Seq"
                    sSoilTable = "stmuid+seqn"
                Case "Stmuid+Name"
                    sSoilTable = "stmuid+name"
                Case "S5id"
                    sSoilTable = "s5id"
            End Select
        ElseIf optSSURGO.Checked Then
            sSoilTable = "ssurgo"
        ElseIf optUserSoil.Checked Then
            sSoilTable = "name"
        End If

        'Check whether the given soil name in the soil lookup table exists in the soil code db table.
        If Not CheckSoilCodes(sSoilTable, j) Then
            MsgBox("Some of the soil names in the soil lookup table do not occur in the soils database. This must be corrected before contonuing.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End If

        ' Dropping the dialog and cursor references and calling GC.Collect lets their COM wrappers
        ' be released sooner.
        pGxDialog = Nothing
        Cursor.Current = Cursors.Default

        frmLuSoils.Show()
        pCursor = Nothing
        System.GC.Collect()
        Exit Sub

' Only the error description is shown. Any grid cells filled before the error keep their values.
ERR1:
        MsgBox(Err.Description)
    End Sub

    ' Soil key of a grid row: column 2, joined to column 3 for the combined STATSGO choices.
    Private Function sSoilKey(ByVal iRow As Integer) As String
        sSoilKey = frmLuSoils.FlexGridSoils.get_TextMatrix(iRow, 2)
        ' For the combined STATSGO choices the key is the text of column 2 followed by column 3.
        ' For example, 12345 and 3 give "123453". For every other option the key is column 2
        ' alone.
        If optStatsgo.Checked = True And (cboSTATSGO.Text = "Stmuid+Seq" Or cboSTATSGO.Text = "Stmuid+Name") Then
            sSoilKey = sSoilKey + frmLuSoils.FlexGridSoils.get_TextMatrix(iRow, 3)
        End If
    End Function

End Class
