''' <summary>
''' The HRU definition of frmHRUs on the overlay's combinations (table uncomb): a table with one row
''' per combination (SUBBASIN, LU = the overlay's land use, LANDUSE, SOIL, SLP, SLOPE, AREA in
''' hectares) is thinned per subbasin by the definition chosen, and its areas re-apportioned.
''' </summary>
Module mHRUs

    ''' <summary>
    ''' The combinations of uncomb, one row each, in the columns above.
    ''' </summary>
    Public Function UncombTable(ByVal cn As OleDb.OleDbConnection) As DataTable
        Dim adpHru As New OleDb.OleDbDataAdapter
        Dim dsHru As New DataSet

        adpHru.SelectCommand = New OleDb.OleDbCommand("SELECT SUBBASIN, LU_CODE AS LU, LU_CODE AS LANDUSE, SOIL_CODE AS SOIL, SLOPE_CD AS SLP, MEAN_SLOPE AS SLOPE, AREA FROM uncomb ORDER BY SUBBASIN, LU_CODE, SOIL_CODE, SLOPE_CD;", cn)
        adpHru.Fill(dsHru, "tblHru")
        UncombTable = dsHru.Tables("tblHru")
    End Function

    ''' <summary>
    ''' The area of each subbasin (key: the subbasin number as text).
    ''' </summary>
    Public Function SubbasinAreas(ByVal tbHru As DataTable) As Dictionary(Of String, Double)
        Dim dicSub As New Dictionary(Of String, Double)
        Dim sSub As String

        For Each pRow As DataRow In tbHru.Rows
            sSub = CStr(pRow("SUBBASIN"))
            If Not dicSub.ContainsKey(sSub) Then dicSub(sSub) = 0
            dicSub(sSub) = dicSub(sSub) + pRow("AREA")
        Next
        SubbasinAreas = dicSub
    End Function

    Private Function RowKey(ByVal pRow As DataRow, ByVal sCols() As String) As String
        Dim sKey As String = ""
        For Each sCol As String In sCols
            sKey = sKey & "|" & CStr(pRow(sCol))
        Next
        RowKey = sKey
    End Function

    ''' <summary>
    ''' The area of each class (rows with the same values of sGroup and sClass), or its percent of
    ''' its group's area (bPercent); dicGroupOf gives the group of each class.
    ''' </summary>
    Private Function ClassValues(ByVal tbHru As DataTable, ByVal sGroup() As String, ByVal sClass() As String, ByVal bPercent As Boolean, ByRef dicGroupOf As Dictionary(Of String, String)) As Dictionary(Of String, Double)
        Dim dicGroup As New Dictionary(Of String, Double)
        Dim dicClass As New Dictionary(Of String, Double)
        Dim sG, sC As String

        dicGroupOf = New Dictionary(Of String, String)
        For Each pRow As DataRow In tbHru.Rows
            sG = RowKey(pRow, sGroup)
            sC = sG & "/" & RowKey(pRow, sClass)
            If Not dicGroup.ContainsKey(sG) Then dicGroup(sG) = 0
            If Not dicClass.ContainsKey(sC) Then dicClass(sC) = 0
            dicGroup(sG) = dicGroup(sG) + pRow("AREA")
            dicClass(sC) = dicClass(sC) + pRow("AREA")
            dicGroupOf(sC) = sG
        Next
        If bPercent Then
            For Each sC In New List(Of String)(dicClass.Keys)
                dicClass(sC) = dicClass(sC) / dicGroup(dicGroupOf(sC)) * 100
            Next
        End If
        ClassValues = dicClass
    End Function

    ''' <summary>
    ''' The largest threshold that leaves a class in every group: the smallest, over the groups, of
    ''' the value (area or percent) of the group's largest class.
    ''' </summary>
    Public Function MinMaxClass(ByVal tbHru As DataTable, ByVal sGroup() As String, ByVal sClass() As String, ByVal bPercent As Boolean) As Double
        Dim dicGroupOf As Dictionary(Of String, String) = Nothing
        Dim dicClass As Dictionary(Of String, Double) = ClassValues(tbHru, sGroup, sClass, bPercent, dicGroupOf)
        Dim dicMax As New Dictionary(Of String, Double)

        For Each sC As String In dicClass.Keys
            If Not dicMax.ContainsKey(dicGroupOf(sC)) OrElse dicClass(sC) > dicMax(dicGroupOf(sC)) Then dicMax(dicGroupOf(sC)) = dicClass(sC)
        Next
        MinMaxClass = 0
        For Each dMax As Double In dicMax.Values
            If MinMaxClass = 0 Or dMax < MinMaxClass Then MinMaxClass = dMax
        Next
    End Function

    ''' <summary>
    ''' Drops in each group the classes below dThreshold (area, or percent of the group's area),
    ''' except those of an exempt land use (colExempt); the classes kept take the group's area in
    ''' proportion to theirs. Where no class reaches the threshold, the group keeps its largest
    ''' class, so Double.MaxValue keeps the dominant class alone.
    ''' </summary>
    Public Sub ApplyThreshold(ByVal tbHru As DataTable, ByVal sGroup() As String, ByVal sClass() As String, ByVal dThreshold As Double, ByVal bPercent As Boolean, ByVal colExempt As List(Of String))
        Dim dicGroupOf As Dictionary(Of String, String) = Nothing
        Dim dicClass As Dictionary(Of String, Double) = ClassValues(tbHru, sGroup, sClass, bPercent, dicGroupOf)
        Dim dicLargest As New Dictionary(Of String, String)
        Dim dicKeep As New Dictionary(Of String, Boolean)
        Dim dicArea As New Dictionary(Of String, Double)
        Dim dicKept As New Dictionary(Of String, Double)
        Dim pRow As DataRow
        Dim sG, sC As String
        Dim i As Integer

        For Each sC In dicClass.Keys
            sG = dicGroupOf(sC)
            If Not dicLargest.ContainsKey(sG) OrElse dicClass(sC) > dicClass(dicLargest(sG)) Then dicLargest(sG) = sC
            dicKeep(sC) = dicClass(sC) >= dThreshold
        Next
        For Each pRow In tbHru.Rows
            sG = RowKey(pRow, sGroup)
            sC = sG & "/" & RowKey(pRow, sClass)
            If colExempt IsNot Nothing AndAlso colExempt.Contains(pRow("LU")) Then dicKeep(sC) = True
            If Not dicArea.ContainsKey(sG) Then dicArea(sG) = 0 : dicKept(sG) = 0
            dicArea(sG) = dicArea(sG) + pRow("AREA")
            If dicKeep(sC) Then dicKept(sG) = dicKept(sG) + pRow("AREA")
        Next
        For Each sG In dicLargest.Keys
            If dicKept(sG) = 0 Then dicKeep(dicLargest(sG)) = True
        Next
        ' the area kept in each group, with the fallbacks
        dicKept.Clear()
        For Each pRow In tbHru.Rows
            sG = RowKey(pRow, sGroup)
            If Not dicKept.ContainsKey(sG) Then dicKept(sG) = 0
            If dicKeep(sG & "/" & RowKey(pRow, sClass)) Then dicKept(sG) = dicKept(sG) + pRow("AREA")
        Next
        For i = tbHru.Rows.Count - 1 To 0 Step -1
            pRow = tbHru.Rows(i)
            sG = RowKey(pRow, sGroup)
            If dicKeep(sG & "/" & RowKey(pRow, sClass)) Then
                pRow("AREA") = pRow("AREA") * dicArea(sG) / dicKept(sG)
            Else
                tbHru.Rows.RemoveAt(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Drops the smallest HRU (by its share of its subbasin) of a subbasin that has more than one,
    ''' except those of exempt land uses, until no more than lTarget HRUs are left; the other HRUs
    ''' of its subbasin take its area in proportion to theirs.
    ''' </summary>
    Public Sub ApplyTargetCount(ByVal tbHru As DataTable, ByVal lTarget As Integer, ByVal dicSub As Dictionary(Of String, Double), ByVal colExempt As List(Of String))
        Dim dicCount As New Dictionary(Of String, Integer)
        Dim pSmall As DataRow
        Dim sSub As String
        Dim dArea As Double

        For Each sSub In dicSub.Keys
            dicCount(sSub) = 0
        Next
        For Each pRow As DataRow In tbHru.Rows
            dicCount(CStr(pRow("SUBBASIN"))) = dicCount(CStr(pRow("SUBBASIN"))) + 1
        Next
        Do While tbHru.Rows.Count > lTarget
            pSmall = Nothing
            For Each pRow As DataRow In tbHru.Rows
                sSub = CStr(pRow("SUBBASIN"))
                If dicCount(sSub) > 1 And Not colExempt.Contains(pRow("LU")) Then
                    If pSmall Is Nothing OrElse pRow("AREA") / dicSub(sSub) < pSmall("AREA") / dicSub(CStr(pSmall("SUBBASIN"))) Then pSmall = pRow
                End If
            Next
            If pSmall Is Nothing Then Exit Do
            sSub = CStr(pSmall("SUBBASIN"))
            dArea = pSmall("AREA")
            tbHru.Rows.Remove(pSmall)
            dicCount(sSub) = dicCount(sSub) - 1
            For Each pRow As DataRow In tbHru.Rows
                If CStr(pRow("SUBBASIN")) = sSub Then pRow("AREA") = pRow("AREA") * dicSub(sSub) / (dicSub(sSub) - dArea)
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Divides each HRU of a split land use (tbSplit: LANDUSE, SUBLU, PERCENT) into one HRU per
    ''' sub-land-use with its percent of the area; HRUs of a subbasin that then share land use, soil
    ''' and slope become one (mean slope weighted by area).
    ''' </summary>
    Public Sub ApplySplits(ByVal tbHru As DataTable, ByVal tbSplit As DataTable)
        Dim dicHru As New Dictionary(Of String, DataRow)
        Dim pNew As DataRow
        Dim sKey As String

        Dim colSplit As New List(Of DataRow)

        For Each pRow As DataRow In tbHru.Select()
            For Each pSplit As DataRow In tbSplit.Rows
                If pSplit("LANDUSE") = pRow("LU") Then
                    pNew = tbHru.NewRow
                    pNew.ItemArray = pRow.ItemArray
                    pNew("LANDUSE") = pSplit("SUBLU")
                    pNew("AREA") = pRow("AREA") * pSplit("PERCENT") / 100
                    tbHru.Rows.Add(pNew)
                    If Not colSplit.Contains(pRow) Then colSplit.Add(pRow)
                End If
            Next
        Next
        For Each pRow As DataRow In colSplit
            tbHru.Rows.Remove(pRow)
        Next
        For Each pRow As DataRow In tbHru.Select()
            sKey = RowKey(pRow, New String() {"SUBBASIN", "LANDUSE", "SOIL", "SLP"})
            If dicHru.ContainsKey(sKey) Then
                pNew = dicHru(sKey)
                pNew("SLOPE") = (pNew("SLOPE") * pNew("AREA") + pRow("SLOPE") * pRow("AREA")) / (pNew("AREA") + pRow("AREA"))
                pNew("AREA") = pNew("AREA") + pRow("AREA")
                tbHru.Rows.Remove(pRow)
            Else
                dicHru(sKey) = pRow
            End If
        Next
    End Sub

    ''' <summary>
    ''' The HRU report: the definition (sDefinition), then per subbasin its area and its HRUs
    ''' (tbHru with the columns HRU and HRU_GIS) with their areas and shares.
    ''' </summary>
    Public Sub WriteHruReport(ByVal sFile As String, ByVal tbHru As DataTable, ByVal dicSub As Dictionary(Of String, Double), ByVal sDefinition As String)
        Dim swReport As New IO.StreamWriter(sFile)
        Dim dicCount As New Dictionary(Of String, Integer)
        Dim dWatershed As Double
        Dim sSub As String = ""

        For Each sSub In dicSub.Keys
            dWatershed = dWatershed + dicSub(sSub)
            dicCount(sSub) = 0
        Next
        For Each pRow As DataRow In tbHru.Rows
            dicCount(CStr(pRow("SUBBASIN"))) = dicCount(CStr(pRow("SUBBASIN"))) + 1
        Next
        sSub = ""
        swReport.WriteLine("HRU Distribution Report" & vbTab & Format(Now, "yyyy-MM-dd HH:mm"))
        swReport.WriteLine()
        swReport.WriteLine("Number of HRUs: " & tbHru.Rows.Count & "    Number of Subbasins: " & dicSub.Count)
        swReport.WriteLine(sDefinition)
        swReport.WriteLine()
        swReport.WriteLine("Watershed".PadRight(40) & Format(dWatershed, "0.00").PadLeft(14) & " ha")
        For Each pRow As DataRow In tbHru.Rows
            If CStr(pRow("SUBBASIN")) <> sSub Then
                sSub = CStr(pRow("SUBBASIN"))
                swReport.WriteLine()
                swReport.WriteLine(("Subbasin " & sSub).PadRight(40) & Format(dicSub(sSub), "0.00").PadLeft(14) & " ha    Number of HRUs: " & dicCount(sSub))
                swReport.WriteLine("   HRU  HRU_GIS    " & "Land use_Soil_Slope".PadRight(34) & "Area [ha]".PadLeft(12) & "%Wat.Area".PadLeft(11) & "%Sub.Area".PadLeft(11))
            End If
            swReport.WriteLine(CStr(pRow("HRU")).PadLeft(6) & "  " & pRow("HRU_GIS") & "  " & (pRow("LANDUSE") & "_" & pRow("SOIL") & "_" & pRow("SLP")).PadRight(34) & Format(pRow("AREA"), "0.00").PadLeft(12) & Format(pRow("AREA") / dWatershed * 100, "0.00").PadLeft(11) & Format(pRow("AREA") / dicSub(sSub) * 100, "0.00").PadLeft(11))
        Next
        swReport.Close()
    End Sub

End Module
