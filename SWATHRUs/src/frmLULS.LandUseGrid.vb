' Handles two land use and soils steps for a form whose single shared instance comes from
' DefInstance. The land use open button resets overlay globals, builds unique output names,
' removes earlier land use layers from the focus map and then shows a chooser dialog. The soils OK
' button finds the raster layer named by the soils grid label and reads its joined display table.
' It fills FlexGridSoils with the chosen grid field and an area percentage for each row. init must
' run before either button, since both read the document through m_pApp.
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem

Partial Friend Class frmLULS
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Builds a new form when none is cached or the cached one was disposed, and keeps
    ''' m_InitializingDefInstance True only while constructing it. The setter replaces the cached
    ''' instance directly.
    ''' </summary>
    Public Shared Property DefInstance() As frmLULS
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmLULS
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal value As frmLULS)
            m_vb6FormDefInstance = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Both click handlers reach the map through m_pApp, so this must be called before they run.
    ''' </summary>
    Public Sub init(ByVal pApp As IApplication)
        On Error GoTo ErrHandler
        m_pApp = pApp
        Exit Sub
ErrHandler:
        MsgBox("App:" & Err.Description)
    End Sub

    Private Sub cmdOpen1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen1.Click
        'set global vars to prepare for new overlay
        On Error GoTo ErrHandler
        pMemRelFact = Nothing
        pRelClass = Nothing
        pDispRC = Nothing
        bFinishedOverlay = False
        'set default NAME for LU layer, table look up join table and merged grid layer
        sLandName = "LandUse"
        sLandUseLyrName = "SwatLandUseClass"
        sTableLUJoinName = "LUArea"
        sMergesLocation = Environ$("TEMP") & "\"
        sMergedGridsName = "MerLUGrids"
        ' Merged grid and shapefile names are made unique in the TEMP folder, while the land use
        ' and join table names are made unique in sTablesLocation.
        sMergedGridsName = sGetUniqueName(sMergedGridsName, sMergesLocation)
        sWshdShpName = "watershed"
        sMergedShpName = "MerLUShp"
        sMergedShpName = sGetUniqueName(sMergedShpName, sMergesLocation)
        sCaseType = "landuse"
        sLandName = sGetUniqueName(sLandName, sTablesLocation)
        ' The ".dbf" extension is appended after the uniqueness check, so only the base name is
        ' tested.
        sTableLUJoinName = sGetUniqueName(sTableLUJoinName, sTablesLocation) & ".dbf"
        ' For sLandName "LandUse" this gives "SwatLandUseClass(LandUse)".
        sLandUseLyrName = sLandUseLyrName & "(" & sLandName & ")"
        bReclassLU = False
        If Directory.Exists(m_wsnText) = False Then
            Dim di As DirectoryInfo = Directory.CreateDirectory(m_wsnText)
        End If

        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        pMxDoc = m_pApp.Document
        pMap = pMxDoc.FocusMap
        pEnumLayer = pMap.Layers(Nothing, True)
        pEnumLayer.Reset()
        pLayer = pEnumLayer.Next
        Do While Not pLayer Is Nothing
            ' An 11-character prefix test matches any layer whose name starts with "SwatLandUse",
            ' including the class layer named above.
            If Microsoft.VisualBasic.Left(pLayer.Name, 11) = "SwatLandUse" Then
                pMap.DeleteLayer(pLayer)
            End If
            pLayer = pEnumLayer.Next
        Loop
        FlexGridLU.Clear()
        FlexGridLU.Rows = 1
        cmdReclassify.Enabled = False
        Frame2.Enabled = True
        cmdLookUpLU.Enabled = False
        cmdReclassify.Enabled = False
        bFlag2 = False
        Dim i As Integer
        pMxDoc = m_pApp.Document
        pMap = pMxDoc.FocusMap
        ' After one deletion the loop jumps out, because removing a layer shifts the indexes of
        ' the layers after it. Only the first layer named sLandName or sLandUseLyrName is removed.
        For i = 0 To pMxDoc.FocusMap.LayerCount - 1
            If pMxDoc.FocusMap.Layer(i).Name = sLandName Then
                pDispRC = pMxDoc.FocusMap.Layer(i)
                ' Passing Nothing clears the layer's displayed relationship before the layer is
                ' deleted.
                pDispRC.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftInnerJoin)
                pMap.DeleteLayer(pMxDoc.FocusMap.Layer(i))
                pMxDoc.ActiveView.Refresh()
                pMxDoc.UpdateContents()
                GoTo GoodExit1
            ElseIf pMxDoc.FocusMap.Layer(i).Name = sLandUseLyrName Then
                pDispRC = pMxDoc.FocusMap.Layer(i)
                pDispRC.DisplayRelationshipClass(Nothing, esriJoinType.esriLeftInnerJoin)
                pMap.DeleteLayer(pMxDoc.FocusMap.Layer(i))
                pMxDoc.ActiveView.Refresh()
                pMxDoc.UpdateContents()
                GoTo GoodExit1
            End If
        Next
GoodExit1:
        SetEnvironmentToDEM()
        Dim newfrmChoose1 As frmChoose0 = New frmChoose0
        newfrmChoose1.Text = "Select Land Use Data"
        newfrmChoose1.optView.Text = "Select Land Use layer(s) from the map"
        newfrmChoose1.optDisk.Text = "Load Land Use dataset(s) from disk"
        newfrmChoose1.Show()
        Exit Sub
ErrHandler:
        ' Any error in the handler is reported as fatal, with the failing line from Erl.
        HandleError(True, "cmdOpen1 LUSoilsfunctions.vb " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)

    End Sub

    Public Sub cmdOK6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK6.Click
        Dim pJoinTable As IDisplayTable
        Dim j2, iColC, iRowC, iFieldP As Integer
        Dim pRlayer2 As IRasterLayer
        Dim LayerName, sGridString As String
        Dim pRowC As IRow
        Dim sGridF, sRecordD2 As String
        Dim pMxDoc As IMxDocument
        Dim lyrcount As Integer
        Dim iLen, k As Integer
        Try
            FlexGridSoils.Clear()
            FlexGridSoils.Rows = 1
            FlexGridSoils.Cols = 2

            pCSelection2 = cmbGFields2.Text
            ' An empty field selection leaves the grid cleared to a single row.
            If pCSelection2 <> "" Then
                With FlexGridSoils
                    .set_TextMatrix(0, 0, pCSelection2)
                    .set_TextMatrix(0, 1, "Area(%)")
                    ' Selects both header cells so the bold font and alignment apply to the whole
                    ' header, then collapses the selection back to cell (0,0).
                    .Row = 0
                    .Col = 0
                    .RowSel = 0
                    .ColSel = 1
                    .CellFontBold = True
                    .CellAlignment = 4
                    .RowSel = 0
                    .ColSel = 0
                End With
            Else
                Exit Sub
            End If

            pMxDoc = m_pApp.Document
            lyrcount = pMxDoc.FocusMap.LayerCount
            sGridString = lblSoilsGrid.Text

            iLen = Len(sGridString)
            ' Scans backwards for the last backslash and takes the text after it. "C:\data\grid1"
            ' gives "grid1". With no backslash, LayerName stays unset and no layer will match.
            For k = iLen To 1 Step -1
                If Mid(sGridString, k, 1) = "\" Then
                    LayerName = Microsoft.VisualBasic.Right(sGridString, iLen - k)
                    GoTo GoodExit1
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End Try
GoodExit1:
        'remove grid layer if one exists
        Try
            Dim i9 As Integer
            For i9 = 0 To lyrcount - 1
                If pMxDoc.FocusMap.Layer(i9).Name = LayerName Then
                    pRlayer2 = pMxDoc.FocusMap.Layer(i9)
                    pJoinTable = pRlayer2
                    ' Only matching layers with three or fewer display fields are deleted. Setting
                    ' i9 to -1 makes Next restart the scan at index 0.
                    If pJoinTable.DisplayTable.Fields.FieldCount <= 3 Then
                        pMxDoc.FocusMap.DeleteLayer(pRlayer2)
                        i9 = -1
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        ' If no layer matched, the grid keeps only its header row.
        If pJoinTable Is Nothing Then Exit Sub
        pJoinCVAT2 = pJoinTable.DisplayTable
        iColC = pJoinCVAT2.Fields.FieldCount
        iRowC = pJoinCVAT2.RowCount(Nothing)
        ' Strips the four-character extension from the join table name, so "Tbl.dbf" gives the
        ' alias "Tbl.Areaper".
        sRecordD2 = Microsoft.VisualBasic.Left(sTableLSJoinName, Len(sTableLSJoinName) - 4) & ".Areaper"

        Dim sField As String
        ' Joined field aliases take the form "<layer>.vat:<field>", and the match below ignores
        ' case.
        sField = LayerName & ".vat:" & pCSelection2
        Try
            For j2 = 0 To iRowC - 1
                pRowC = pJoinCVAT2.GetRow(j2)
                sGridF = ""
                ' Builds a tab-separated line in field order, and AddItem splits it across the
                ' grid columns. The area value gets two decimals only when it is not the first
                ' matched field.
                For iFieldP = 0 To iColC - 1
                    If LCase(pRowC.Fields.Field(iFieldP).AliasName) = LCase(sField) Then
                        If sGridF = "" Then
                            sGridF = CStr(pRowC.Value(iFieldP))
                        Else
                            sGridF = sGridF & Chr(9) & pRowC.Value(iFieldP)
                        End If
                    ElseIf LCase(pRowC.Fields.Field(iFieldP).AliasName) = LCase(sRecordD2) Then
                        If sGridF = "" Then
                            sGridF = CStr(pRowC.Value(iFieldP))
                        Else
                            sGridF = sGridF & Chr(9) & Format(pRowC.Value(iFieldP), "0.00")
                        End If
                    End If
                Next

                FlexGridSoils.AddItem(sGridF)
            Next
            ' Frame7 is enabled only after every row has been added without error.
            Frame7.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End Try
    End Sub
End Class
