' Backs the land use and soil setup form with two jobs: checking soil codes in the soils grid
' against a soil database, and filling the land use grid from the land use raster's joined
' attribute table. CheckSoilCodes reads frmLuSoils.FlexGridSoils, opens the database for the
' chosen soil option through the shared connection cnSwatInput and returns False on the first code
' it cannot find. cmdOK5_Click finds the map layer named by frmLuSoils.lblLUGrid and stores its
' display table in pJoinCVAT. It then fills FlexGridLU with one row per table row, holding the
' grid value, its area percentage and an empty LandUseSwat column. Clicking a LandUseSwat cell
' records its position in iCellRow and iCellCol and opens frmChoose1 so a code can be chosen for
' that row.
Partial Friend Class frmLULS
    Inherits System.Windows.Forms.Form

#Region "Soils Checks Code"
    ''' <summary>
    ''' Checks the soil codes in rows 1 to numRows of column 2 of frmLuSoils.FlexGridSoils against
    ''' the database chosen by sSoilOption. It returns False after reporting the first missing
    ''' code or an error, closing the connection first.
    ''' </summary>
    Private Function CheckSoilCodes(ByVal sSoilOption As String, ByVal numRows As Integer) As Boolean
        'checks the selected soil database to make sure the current soil codes are there

        Dim adoCmd As OleDb.OleDbCommand
        Dim adoRs As OleDb.OleDbDataAdapter
        Dim adoDs As DataTable
        Dim sKey As Object
        Dim sSoil As String
        Dim sMUID As String
        Dim sState As String
        Dim sTable As String
        Dim sSeqn As String
        Dim sDatabase As String
        Dim sSql As String
        Dim sItem As String
        Dim i As Integer
        Dim nLenName As Integer
        Dim kk As Integer
        Dim sDictKey As New Scripting.Dictionary
        Dim iCount As Integer = 0

        ' Binary comparison makes the set case sensitive, so codes that differ only in case are
        ' kept as separate keys and each is checked.
        sDictKey.CompareMode = Scripting.CompareMethod.BinaryCompare

        Try

            ' cnSwatInput is a shared field; every branch below opens its own connection in it,
            ' and the Catch block and the final Close act on whichever connection it holds at that
            ' moment.
            adoCmd = New OleDb.OleDbCommand("Select * FROM SOIL;", cnSwatInput)

            'status bar message
            Dim pStatusBar As ESRI.ArcGIS.esriSystem.IStatusBar
            pStatusBar = m_pApp.StatusBar
            pStatusBar.Message(0) = "Checking soil codes in database ..."

            Select Case sSoilOption
                Case "stmuid"
                    For kk = 1 To numRows
                        ' The first two characters of the grid code go through StateDictionary,
                        ' and the result replaces them in front of the rest of the code; the set
                        ' keeps one entry per distinct key, so repeated soils are queried once.
                        sState = StateDictionary("", Microsoft.VisualBasic.Left(frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2), 2))
                        sSoil = sState & Mid(frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2), 3)
                        If sDictKey.Exists(sSoil) = False Then
                            sDictKey.Add(sSoil, 0)
                        End If
                    Next kk
                    sDatabase = strSWATAppPath & "\Databases\SWAT_US_Soils.mdb"
                    cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDatabase)
                    cnSwatInput.Open()

                    For Each sKey In sDictKey.Keys

                        ' The table name comes from the first two characters of the key, so key
                        ' XY0001 is looked up in table XYMUIDs.
                        sState = Microsoft.VisualBasic.Left(sKey, 2)
                        sTable = sState & "MUIDs"
                        ' A numeric prefix cannot name a MUIDs table, so it is reported as a
                        ' missing soil without running a query.
                        If IsNumeric(sState) Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US Soils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                        ' SEQN is fixed at 1, so a code passes as soon as its first sequence row
                        ' exists in the table.
                        sSql = "MUID = ?" & " AND SEQN = " & 1
                        adoCmd = New OleDb.OleDbCommand("SELECT MUID FROM " & sTable & " WHERE " & sSql & ";", cnSwatInput)
                        adoCmd.Parameters.AddWithValue("MUID", CStr(sKey))
                        adoRs = New OleDb.OleDbDataAdapter
                        adoRs.SelectCommand = adoCmd 'adoTable
                        adoDs = New DataTable
                        adoRs.Fill(adoDs)
                        If adoDs.Rows.Count < 1 Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US Soils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                    Next
                Case "s5id"
                    For kk = 1 To numRows
                        sState = Microsoft.VisualBasic.Left(frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2), 2)
                        sSoil = frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2)
                        If sDictKey.Exists(sSoil) = False Then
                            sDictKey.Add(sSoil, 0)
                        End If
                    Next kk
                    sDatabase = strSWATAppPath & "\Databases\SWAT_US_Soils.mdb"
                    cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDatabase)
                    cnSwatInput.Open()

                    For Each sKey In sDictKey.Keys

                        sState = Microsoft.VisualBasic.Left(sKey, 2)
                        sTable = sState & "MUIDs"
                        If IsNumeric(sState) Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US Soils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                        sSql = "S5ID = ?"
                        adoCmd = New OleDb.OleDbCommand("SELECT MUID FROM " & sTable & " WHERE " & sSql & ";", cnSwatInput)
                        adoCmd.Parameters.AddWithValue("S5ID", CStr(sKey))
                        adoRs = New OleDb.OleDbDataAdapter
                        adoRs.SelectCommand = adoCmd 'adoTable
                        adoDs = New DataTable
                        adoRs.Fill(adoDs)
                        If adoDs.Rows.Count < 1 Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US Soils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                    Next

                Case "stmuid+seqn"
                    For kk = 1 To numRows
                        sState = StateDictionary("", Microsoft.VisualBasic.Left(frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2), 2))
                        ' The key joins the converted code and the sequence in column 3 with a
                        ' hyphen, for example XY0001-2, and the loop below splits it again.
                        sSoil = sState & Mid(frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2), 3) & "-" & frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 3)
                        If sDictKey.Exists(sSoil) = False Then
                            sDictKey.Add(sSoil, 0)
                        End If
                    Next kk
                    sDatabase = strSWATAppPath & "\Databases\SWAT_US_Soils.mdb"
                    cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDatabase)
                    cnSwatInput.Open()
                    For Each sKey In sDictKey.Keys
                        nLenName = Len(sKey)
                        ' Scans forward to the first hyphen: for XY0001-2, kk is 7, so sItem is
                        ' XY0001 and sSeqn is 2. Val turns sSeqn into the number passed as the
                        ' SEQN parameter.
                        For kk = 1 To nLenName
                            If Mid(sKey, kk, 1) = "-" Then
                                sItem = Microsoft.VisualBasic.Left(sKey, kk - 1)
                                sSeqn = Microsoft.VisualBasic.Right(sKey, nLenName - kk)
                                i = Val(sSeqn)
                                Exit For
                            End If
                        Next kk
                        sState = Microsoft.VisualBasic.Left(sKey, 2)
                        sTable = sState & "MUIDs"
                        If IsNumeric(sState) Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US Soils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                        sSql = "MUID = ? AND SEQN = ?"
                        adoCmd = New OleDb.OleDbCommand("SELECT MUID, SEQN FROM " & sTable & " WHERE " & sSql & ";", cnSwatInput)
                        adoCmd.Parameters.AddWithValue("MUID", sItem & "")
                        adoCmd.Parameters.AddWithValue("SEQN", Val(sSeqn))
                        adoRs = New OleDb.OleDbDataAdapter
                        adoRs.SelectCommand = adoCmd 'adoTable
                        adoDs = New DataTable
                        adoRs.Fill(adoDs)
                        If adoDs.Rows.Count < 1 Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US Soils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                    Next
                Case "stmuid+name"
                    For kk = 1 To numRows
                        sState = StateDictionary("", Microsoft.VisualBasic.Left(frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2), 2))
                        ' Same key shape as stmuid+seqn, but column 3 holds a soil name that is
                        ' matched against SNAM.
                        sSoil = sState & Mid(frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2), 3) & "-" & frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 3)
                        If sDictKey.Exists(sSoil) = False Then
                            sDictKey.Add(sSoil, 0)
                        End If
                    Next kk
                    sDatabase = strSWATAppPath & "\Databases\SWAT_US_Soils.mdb"
                    cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDatabase)
                    cnSwatInput.Open()
                    For Each sKey In sDictKey.Keys
                        nLenName = Len(sKey)
                        ' Scans backward to the last hyphen: for XY0001-LOAM, sItem is XY0001 and
                        ' sSoil becomes LOAM, which also means a later Catch message shows the
                        ' name part.
                        For kk = nLenName To 1 Step -1
                            If Mid(sKey, kk, 1) = "-" Then
                                sItem = Microsoft.VisualBasic.Left(sKey, kk - 1)
                                sSoil = Microsoft.VisualBasic.Right(sKey, nLenName - kk)
                                Exit For
                            End If
                        Next kk
                        sState = Microsoft.VisualBasic.Left(sKey, 2)
                        sTable = sState & "MUIDs"
                        If IsNumeric(sState) Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US Soils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                        sSql = "MUID = ? AND SNAM = ?"
                        adoCmd = New OleDb.OleDbCommand("SELECT MUID, SEQN FROM " & sTable & " WHERE " & sSql & ";", cnSwatInput)
                        adoCmd.Parameters.AddWithValue("MUID", sItem & "")
                        adoCmd.Parameters.AddWithValue("SNAM", sSoil & "")
                        adoRs = New OleDb.OleDbDataAdapter
                        adoRs.SelectCommand = adoCmd 'adoTable
                        adoDs = New DataTable
                        adoRs.Fill(adoDs)
                        If adoDs.Rows.Count < 1 Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US Soils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                    Next
                Case "name"
                    ' This option checks names against the usersoil table in the project database
                    ' m_wsnSwatGDB, not against the US Soils database under strSWATAppPath.
                    cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnSwatGDB)
                    cnSwatInput.Open()
                    For kk = 1 To numRows
                        sSoil = frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2)
                        If sDictKey.Exists(sSoil) = False Then
                            sDictKey.Add(sSoil, 0)
                        End If
                    Next kk
                    For Each sKey In sDictKey.Keys
                        sSoil = sKey
                        sSql = "SNAM = ?"
                        ' Only the soil name is matched here; no state prefix or table lookup by
                        ' prefix is involved.
                        adoCmd = New OleDb.OleDbCommand("SELECT SNAM FROM usersoil WHERE " & sSql & ";", cnSwatInput)
                        adoCmd.Parameters.AddWithValue("SNAM", CStr(sKey))
                        adoRs = New OleDb.OleDbDataAdapter
                        adoRs.SelectCommand = adoCmd 'adoTable
                        adoDs = New DataTable
                        adoRs.Fill(adoDs)
                        If adoDs.Rows.Count < 1 Then
                            MsgBox("The soil '" & sKey & "' does not exist in the usersoils database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                    Next
                Case "ssurgo"
                    For kk = 1 To numRows
                        sSoil = frmLuSoils.FlexGridSoils.get_TextMatrix(kk, 2)
                        If sDictKey.Exists(sSoil) = False Then
                            sDictKey.Add(sSoil, 0)
                        End If
                    Next kk
                    sDatabase = strSWATAppPath & "\Databases\SWAT_US_SSURGO_Soils.mdb"
                    cnSwatInput = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDatabase)
                    cnSwatInput.Open()
                    For Each sKey In sDictKey.Keys
                        sSoil = sKey
                        sSql = "MUID = ?"
                        ' SSURGO codes are checked as they stand in the grid against the MUID
                        ' field of a single table, so no prefix handling is needed.
                        adoCmd = New OleDb.OleDbCommand("SELECT MUID FROM SSURGO_SOils WHERE " & sSql & ";", cnSwatInput)
                        adoCmd.Parameters.AddWithValue("MUID", CStr(sKey))
                        adoRs = New OleDb.OleDbDataAdapter
                        adoRs.SelectCommand = adoCmd 'adoTable
                        adoDs = New DataTable
                        adoRs.Fill(adoDs)
                        If adoDs.Rows.Count < 1 Then
                            MsgBox("The soil '" & sKey & "' does not exist in the US SSURGO database. Correct problem and try again.", MsgBoxStyle.Information, "ArcSWAT")
                            cnSwatInput.Close()
                            CheckSoilCodes = False
                            Exit Function
                        End If
                    Next
            End Select
            ' Reached only when every key was found. A soil option matching no Case checks nothing
            ' and still returns True.
            pStatusBar.Message(0) = ""
        Catch ex As Exception
            ' sSoil holds the last value assigned before the failure, which may be a key, a key
            ' being built or a name part, depending on the branch.
            MsgBox("Error: " & ex.Message & " : " & sSoil)
            cnSwatInput.Close()
            Return False
        End Try
        cnSwatInput.Close()
        Return True
    End Function
#End Region

#Region "Landuse Table Reclassify Code"


    'Define the SWAT land use of one grid value by hand: a click on its LandUseSwat cell opens the
    'crop/urban chooser, which writes the chosen code into FlexGridLU(iCellRow, iCellCol)
    Private Sub FlexGridLU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlexGridLU.Click
        On Error GoTo ErrHandler
        iCellRow = FlexGridLU.Row
        iCellCol = FlexGridLU.Col
        ' Row 0 is the header, and only column 2, the LandUseSwat column set up by cmdOK5_Click,
        ' can be edited this way.
        If iCellRow < 1 Or iCellCol <> 2 Then Exit Sub

        frmChoose1Form = New frmChoose1
        ' ShowDialog is modal, so iCellRow and iCellCol keep the clicked position until the
        ' chooser closes.
        frmChoose1Form.ShowDialog()
        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
    End Sub

    Private Sub cmdLookUpLU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLookUpLU.Click
        On Error GoTo ErrHandler
        ' Closes whatever file is open under file number 2 before another way of assigning land
        ' uses is opened.
        FileClose(2)
        bReclassLU = False    'user is no longer wanting a reclass.

        Dim frmSC As New SWAT_HRUs.frmChoose2

        ' Show is modeless, so this handler returns at once while frmChoose2 stays open.
        frmSC.Show()

        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
    End Sub

    'Assign grid based on join grid field
    Public Sub cmdOK5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK5.Click
        Dim pRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer
        Dim pDTable As ESRI.ArcGIS.Carto.IDisplayTable
        Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim iCol As Integer
        Dim iRow As Integer
        Dim iNumRows As Integer
        Dim iNumCols As Integer
        Dim iCount As Integer
        Dim lKk As Integer
        Dim sTempString As String
        Dim sLayerName As String
        Dim sLandSoilLandUse As String
        Dim sAreaPerName As String
        Dim iStrLen As Integer
        Dim sTemp As String

        On Error GoTo ErrHandler
        ' Clears bReclassLU before the grid is rebuilt from the chosen join field.
        bReclassLU = False    'user is no longer wanting a reclass.

        FlexGridLU.Clear()
        FlexGridLU.Rows = 1
        cmdLookUpLU.Enabled = True
        cmdReclassify.Enabled = True

        'can change depending on data set
        pCSelection = cmbGFields.Text
        ' An empty field choice leaves the grid cleared, with only its header row.
        If pCSelection = "" Then
            Exit Sub
        Else
            ' The header shows the chosen field, the area column and the code column; RowSel and
            ' ColSel first cover row 0, columns 0 to 2, so the bold and alignment settings apply
            ' to the whole header, and are then set back to one cell.
            With FlexGridLU
                .set_TextMatrix(0, 0, pCSelection)
                .set_TextMatrix(0, 1, "Area(%)")
                .set_TextMatrix(0, 2, "LandUseSwat")
                .Row = 0
                .Col = 0
                .RowSel = 0
                .ColSel = 2
                .CellFontBold = True
                .CellAlignment = 4
                .RowSel = 0
                .ColSel = 0
                .set_ColWidth(2, 1600)
            End With
        End If

        pMxDoc = m_pApp.Document
        iCount = pMxDoc.FocusMap.LayerCount

        sTemp = frmLuSoils.lblLUGrid.Text

        iStrLen = Len(sTemp)
        ' Takes the text after the last backslash as the layer name, so a label reading
        ' folder\lugrid gives lugrid.
        For lKk = iStrLen To 1 Step -1
            If Mid(sTemp, lKk, 1) = "\" Then
                sLayerName = Microsoft.VisualBasic.Right(sTemp, iStrLen - lKk)
                Exit For
            End If
        Next lKk

        ' Every layer is compared and there is no Exit For, so if several layers share the name
        ' the last one is used.
        For lKk = 0 To (iCount - 1)

            If pMxDoc.FocusMap.Layer(lKk).Name = sLayerName Then
                pRasterLayer = pMxDoc.FocusMap.Layer(lKk)
                pDTable = pRasterLayer

            End If
        Next

        ' pJoinCVAT is a form-level field, so the joined table read here stays available to other
        ' code on the form after this handler ends.
        pJoinCVAT = pDTable.DisplayTable

        iNumCols = pJoinCVAT.Fields.FieldCount
        iNumRows = pJoinCVAT.RowCount(Nothing)


        ' The last four characters of the join table name are replaced by .Areaper, so lujoin.dbf
        ' gives the field lujoin.Areaper.
        sAreaPerName = Microsoft.VisualBasic.Left(sTableLUJoinName, Len(sTableLUJoinName) - 4) & ".Areaper"

        ' Field alias names in the joined table carry their source table as a prefix, so the land
        ' use field is matched as lowercase layer name, then .vat:, then the chosen field, for
        ' example lugrid.vat:VALUE.
        sLandSoilLandUse = LCase(sLayerName) & ".vat:" & pCSelection
        ' Row ids 0 to RowCount minus 1 are passed to GetRow, one grid row for each.
        For iRow = 0 To (iNumRows - 1)
            pRow = pJoinCVAT.GetRow(iRow)
            'Clear tempstring buffer
            sTempString = ""

            ' Matching values are appended in the order their fields appear, separated by tabs, so
            ' the land use field must come before the area field for each value to land under its
            ' own header.
            For iCol = 0 To (iNumCols - 1)
                'Put data into flex grids
                Select Case pRow.Fields.Field(iCol).AliasName 'get column names from CVAT
                    Case sLandSoilLandUse  'landuse string
                        If sTempString = "" Then
                            sTempString = pRow.Value(iCol)
                        Else
                            sTempString = sTempString & vbTab & pRow.Value(iCol)
                        End If
                    Case sAreaPerName 'AREA(%) cause numeric had to add up

                        If sTempString = "" Then
                            sTempString = pRow.Value(iCol)
                        Else
                            ' The area is shown with two decimals only when it follows the land
                            ' use value; if it were the first match it would be added unformatted.
                            sTempString = sTempString & vbTab & Format(pRow.Value(iCol), "0.00")
                        End If

                End Select
            Next iCol
            ' AddItem splits the string on the tab characters, filling columns 0 and 1 and leaving
            ' LandUseSwat empty for the user to fill in.
            FlexGridLU.AddItem(sTempString)
        Next iRow
        Exit Sub

ErrHandler:
        MsgBox(Err.Description)
    End Sub

#End Region

End Class
