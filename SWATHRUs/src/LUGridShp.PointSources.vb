' Sets up the point-source table for the chosen point types and one default file per subbasin.
' setPPdata fixes a 25-field layout and opens the Access geodatabase at m_wsnOutGDB. It reads
' MonitoringPoint rows that match the TYPE filter, sorted on SUBBASIN, and keeps each distinct
' subbasin in a dictionary in the order met. Inside one edit session it adds one zero-valued row
' per subbasin and saves. Only then does it call PrintPpDatFileDefault once per subbasin, setting
' the module variable sPointType just before each call. The field positions fixed in the layout
' are the same indexes written into each row, so the two must change together.
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework


Partial Module LUGridShp
    
    ''' <summary>
    ''' Builds the "pp" table (sTable "ppi": the inlets) in the output geodatabase with one zero-load
    ''' row for each distinct SUBBASIN holding a TYPE P or D (ppi: I or W) monitoring point. It then
    ''' writes a default point-source (inlet) file for each of those subbasins. Any failure jumps to
    ''' ErrorHandler.
    ''' </summary>
    Sub setPPdata(Optional ByVal sTable As String = "pp")

        ' Every runtime error below, including one raised while creating the table, lands in
        ' ErrorHandler. The handler logs and tidies up but does not raise again, so the caller
        ' sees an ordinary return.
        On Error GoTo ErrorHandler
        Dim pDictPP As Scripting.Dictionary
        Dim pDictPP2 As Scripting.Dictionary
        Dim pDictPPNT As Scripting.Dictionary
        Dim i As Integer
        Dim ptNum As Object
        Dim ptNumInt As Integer
        Dim pCursor As ICursor
        Dim j As Integer
        Dim pField As IField
        Dim pFields As IFields
        Dim pFieldsEdit As IFieldsEdit
        Dim pFieldEdit As IFieldEdit
        Dim pFieldName As String
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim r As Integer
        Dim bDone As Boolean
        Dim pPPntTbl As ITable
        Dim pPPnt2Tbl As ITable
        Dim pStepProg As IStepProgressor
        Dim pQF As IQueryFilter
        Dim pRow As IRow
        Dim pStatusBar As IStatusBar
        Dim pTableSort As ITableSort
        Dim pPPntFClass As IFeatureClass
        Dim pWorkspaceEdit As IWorkspaceEdit
        Dim pWSF As IWorkspaceFactory
        pFields = New Fields
        pFieldsEdit = CType(pFields, IFieldsEdit)
        ' FieldCount must be set before fields are placed by index. Indexes 0 to 24 then fill
        ' exactly 25 slots. A field added without raising this count would fall outside the
        ' collection.
        pFieldsEdit.FieldCount = 25
        '---Add fields to the fields collection
        pFieldName = "OID"
        ' Position 0 is the object ID. The geodatabase assigns it, which is why the row loop
        ' starts writing at Value(1).
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 4
            .Precision = 0
            .Scale = 0
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeOID
        End With
        pFieldsEdit.Field(0) = pField
        
        ' SUBBASIN has scale 0, so it holds whole numbers stored as doubles. The key loop later
        ' converts each one back with CInt.
        pFieldName = "SUBBASIN"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(1) = pField

        ' Positions 2 to 19 are eighteen constituent columns with the same shape: precision 11,
        ' scale 3. The row loop fills each of them with 0.
        pFieldName = "FLOCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(2) = pField

        pFieldName = "SEDCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(3) = pField

        pFieldName = "ORGNCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(4) = pField

        pFieldName = "ORGPCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(5) = pField

        pFieldName = "NO3CNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(6) = pField

        pFieldName = "NH3CNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(7) = pField

        pFieldName = "NO2CNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(8) = pField

        pFieldName = "MINPCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(9) = pField

        pFieldName = "CBODCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(10) = pField

        pFieldName = "DISOXCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(11) = pField

        pFieldName = "CHLACNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(12) = pField

        pFieldName = "SOLPSTCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(13) = pField

        pFieldName = "SRBPSTCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(14) = pField


        pFieldName = "BACTPCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(15) = pField

        pFieldName = "BACTLPCNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(16) = pField

        pFieldName = "CMTL1CNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(17) = pField

        pFieldName = "CMTL2CNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(18) = pField

        pFieldName = "CMTL3CNST"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 12
            .Precision = 11
            .Scale = 3
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(19) = pField

        ' Positions 20 to 23 are 254-character text columns. Every new row receives an empty
        ' string in each of them.
        pFieldName = "PCSIDS"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 254
            .Precision = 0
            .Scale = 0
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeString
        End With
        pFieldsEdit.Field(20) = pField
      
        pFieldName = "ANNUALREC"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 254
            .Precision = 0
            .Scale = 0
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeString
        End With
        pFieldsEdit.Field(21) = pField
        
        pFieldName = "MONTHLYREC"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 254
            .Precision = 0
            .Scale = 0
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeString
        End With
        pFieldsEdit.Field(22) = pField

        pFieldName = "DAILYREC"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .Length = 254
            .Precision = 0
            .Scale = 0
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeString
        End With
        pFieldsEdit.Field(23) = pField

        ' TYPE is a plain integer, so length, precision and scale are left at their defaults.
        pFieldName = "TYPE"
        pField = New Field
        pFieldEdit = CType(pField, IFieldEdit)
        With pFieldEdit
            .AliasName = pFieldName
            .Name = pFieldName
            .Type = esriFieldType.esriFieldTypeInteger
        End With
        pFieldsEdit.Field(24) = pField

        pWSF = New AccessWorkspaceFactory
        ' Everything after this line reads from and writes to this one workspace: the new table,
        ' MonitoringPoint and the edit session.
        pFeatureWorkspace = CType(pWSF.OpenFromFile(m_wsnOutGDB, 0), IFeatureWorkspace)
        

        '----------------------------------------------------------------------
        
        '                   POINT SOURCES
        
        '----------------------------------------------------------------------

        pPPnt2Tbl = CreatePGDBTable(pFeatureWorkspace, sTable, pFields)
        
        ' The feature class is read through its ITable interface. This lets the code count, sort
        ' and walk it with a query filter without touching geometry.
        pPPntFClass = pFeatureWorkspace.OpenFeatureClass("MonitoringPoint")
      
        pPPntTbl = CType(pPPntFClass, ITable)

        pQF = New QueryFilter
        ' Only points whose TYPE is 'P' or 'D' (ppi: 'I' or 'W') take part. Other monitoring points
        ' never give a row.
        pQF.WhereClause = If(sTable = "pp", "TYPE= 'P' or TYPE= 'D'", "TYPE= 'I' or TYPE= 'W'")
        Dim cnt As Integer
        cnt = pPPntTbl.RowCount(pQF)
       
        pDictPP = New Scripting.Dictionary
        ' Binary comparison makes key matching exact. A SUBBASIN value must equal an existing key
        ' precisely to count as a duplicate.
        pDictPP.CompareMode = Scripting.CompareMethod.BinaryCompare
        pDictPP2 = New Scripting.Dictionary
        pDictPP.CompareMode = Scripting.CompareMethod.BinaryCompare

        ' The sort uses the same TYPE filter as the count. The cursor therefore returns only
        ' matching points, grouped by SUBBASIN, and that order decides the order of the dictionary
        ' keys.
        pTableSort = pSortedTable(pPPntTbl, "SUBBASIN", True, False, pQF)
        pCursor = pTableSort.Rows
        
        ' bDone turns True only when a new subbasin key is added. It stays False only if the
        ' filter matched no point. The sub then returns with the new table created but empty,
        ' before touching the status bar or starting an edit.
        bDone = False
        pRow = pCursor.NextRow
        Do Until pRow Is Nothing
            ' Repeated subbasins are skipped here. For points in subbasins 3, 3 and 7 the keys
            ' become 3 and 7, giving two rows and two files.
            If pDictPP.Exists(pRow.Value(pRow.Fields.FindField("SUBBASIN"))) = False Then
                pDictPP.Add(pRow.Value(pRow.Fields.FindField("SUBBASIN")), "PS")
                bDone = True
            End If
            ' HydroID is mapped to the subbasin of the first point read with that HydroID. Later
            ' points with the same HydroID do not overwrite it.
            If pDictPP2.Exists(pRow.Value(pRow.Fields.FindField("HydroID"))) = False Then
                pDictPP2.Add(pRow.Value(pRow.Fields.FindField("HydroID")), pRow.Value(pRow.Fields.FindField("SUBBASIN")))
            End If
            pRow = pCursor.NextRow
        Loop
        ' The read cursor is released at once so it no longer holds the geodatabase once the edit
        ' session below starts.
        If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
        pCursor = Nothing

        '----------------------------------------------------------------------

        If bDone <> True Then Exit Sub
        
        '----------------------------------------------------------------------

        pStatusBar = m_pApp.StatusBar
        pStepProg = pStatusBar.ProgressBar

        j = 1 '(1) Point Sources

        pStepProg.MinRange = 0
        ' The range is the number of distinct subbasins, so the bar runs once over the rows about
        ' to be created.
        pStepProg.MaxRange = pDictPP.Count
        pStepProg.StepValue = j
        pStepProg.Message = "Building pp and pp2 Tables..."
      
        pWorkspaceEdit = CType(pFeatureWorkspace, IWorkspaceEdit)
        
        ' Passing True enables undo and redo for the session. All row inserts then happen within
        ' the single edit operation started on the next line.
        pWorkspaceEdit.StartEditing(True)
        pWorkspaceEdit.StartEditOperation()
      

        'populate pp

        r = 0
        ' A Scripting.Dictionary hands back its keys in insertion order. Rows are therefore
        ' created in the order the sorted cursor first met each subbasin.
        For Each ptNum In pDictPP.Keys
            
            r = r + 1
           
            ' r counts rows made so far. With 7 distinct subbasins the message runs from "1 of 7"
            ' to "7 of 7".
            pStepProg.Position = r
            pStepProg.Message = "Building pp Table Subbasin # " & CStr(r) & " of " & pDictPP.Count()
            pStepProg.Step()
            pStepProg.Show()

            '++ add pp rows to "pp" table
            pRow = pPPnt2Tbl.CreateRow

            With pRow
                ' Indexes here must match the positions fixed above. Value(1) is SUBBASIN, which
                ' takes the dictionary key unchanged, and Values 2 to 19 are the constituent
                ' columns.
                .Value(1) = ptNum
                .Value(2) = 0# 'flocst
                .Value(3) = 0# 'sedcnst
                .Value(4) = 0# 'orgncnst
                .Value(5) = 0# 'orgpcnst
                .Value(6) = 0# 'no3cnst
                .Value(7) = 0# 'nh3cnst
                .Value(8) = 0# 'no2cnst
                .Value(9) = 0# 'minpcnst
                .Value(10) = 0# 'cbodcnst
                .Value(11) = 0# 'disoxcnst
                .Value(12) = 0# 'chlacnst
                .Value(13) = 0# 'solpstcnst
                .Value(14) = 0# 'srbpstcnst
                .Value(15) = 0# 'bactpcnst
                .Value(16) = 0# 'bactlpcnst
                .Value(17) = 0# 'cmtl1cnst
                .Value(18) = 0# 'cmtl2cnst
                .Value(19) = 0# 'cmtl3cnst
                ' The four text columns start empty rather than null.
                .Value(20) = "" 'Pcsids
                .Value(21) = "" 'Annualrec
                .Value(22) = "" 'Monthlyrec
                .Value(23) = "" 'Dailyrec
                ' Every row gets TYPE 11 whichever table name was passed.
                .Value(24) = 11 'Type
                ' Each row is committed as soon as it is filled. If a later row fails, the rows
                ' before it are already stored in the open edit.
                .Store()
            End With
          
        Next
        
       
        '++ end pp

        pWorkspaceEdit.StopEditOperation()

        ' True saves the edits. The table is complete on disk before any file is written in the
        ' loop below.
        pWorkspaceEdit.StopEditing(True)

        ' The bar is hidden here because the file-writing loop below does not report progress.
        pStepProg.Hide()

        '++ begin pp2

        pDictPPNT = New Scripting.Dictionary
        pDictPPNT.CompareMode = Scripting.CompareMethod.BinaryCompare

        ' Keys 1 to 13 are added as integers, each holding 0.
        For i = 1 To 13
            pDictPPNT.Add(i, 0)
        Next

        ' The loop runs over the same keys in the same order as the row loop, so files follow the
        ' order of the table rows.
        For Each ptNum In pDictPP.Keys
            ' CInt rounds the double key to the nearest integer, with halves going to the even
            ' neighbour, so 4.0 becomes 4. A value beyond the Integer range raises an error and
            ' jumps to ErrorHandler.
            ptNumInt = CInt(ptNum)
            ' sPointType is shared module state. It is set to "OUTLET" right before every call,
            ' whatever value it held before setPPdata ran.
            sPointType = "OUTLET"
            ' sTable is passed through unchanged, so the writer is told whether this run is for
            ' "pp" or "ppi".
            Call PrintPpDatFileDefault(ptNumInt, sTable)
        Next

        '++ end pp2

        Exit Sub

ErrorHandler:
        ' Erl supplies the numbered line where the error arose. The log entry then names both the
        ' routine and that line.
        HandleError(True, "setPPdataLUGridShp.vb " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, LOG_LEVELS.ERROR, m_ParentHWND, 0, 0, 0)

        ' Any row object still held is stored before the edit session is closed.
        If Not pRow Is Nothing Then pRow.Store()
        ' The session is closed only if it is still open. Closing it with True keeps the rows
        ' stored before the failure rather than discarding them.
        If Not pWorkspaceEdit Is Nothing AndAlso pWorkspaceEdit.IsBeingEdited() Then
            pWorkspaceEdit.StopEditOperation()

            pWorkspaceEdit.StopEditing(True)
        End If

        ' The progress bar may never have been fetched if the error came early, hence the Nothing
        ' check.
        If Not pStepProg Is Nothing Then pStepProg.Hide()
     
        ' The mouse cursor is reset to the default pointer.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        pCursor = Nothing
        ' Dropping the cursor reference and forcing a collection frees the COM objects still held,
        ' so the geodatabase is not left held after an error.
        GC.Collect()
    End Sub

End Module
