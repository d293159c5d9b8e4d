' Stand-in for ArcObjects Spatial Analyst: the cell work behind the raster operators and tools.
' Grids are GridData (RasterStore.vb); flow directions use the D8 codes 1 E, 2 SE, 4 S, 8 SW, 16 W,
' 32 NW, 64 N, 128 NE (rows grow southward).

Imports ESRI.ArcGIS.DataSourcesRaster

Namespace ESRI.ArcGIS.SpatialAnalyst

    Friend Module RasterCompute

        Friend ReadOnly DirCodes As Integer() = {1, 2, 4, 8, 16, 32, 64, 128}
        Friend ReadOnly DirDc As Integer() = {1, 1, 0, -1, -1, -1, 0, 1}
        Friend ReadOnly DirDr As Integer() = {0, 1, 1, 1, 0, -1, -1, -1}

        ''' <summary>The index (0..7) of a D8 code; -1 for NoData or any other value.</summary>
        Friend Function DirIndex(ByVal v As Double) As Integer
            If Double.IsNaN(v) Then Return -1
            Return Array.IndexOf(DirCodes, CInt(Math.Round(v)))
        End Function

        ''' <summary>The distance from a cell to its neighbour in direction k.</summary>
        Friend Function StepLength(ByVal cs As Double, ByVal k As Integer) As Double
            If DirDc(k) <> 0 AndAlso DirDr(k) <> 0 Then Return cs * Math.Sqrt(2)
            Return cs
        End Function

        ''' <summary>The flat index of the cell a cell flows into; -1 when it flows off the grid, into NoData or nowhere.</summary>
        Friend Function NextIndex(ByVal fd As GridData, ByVal r As Integer, ByVal c As Integer) As Integer
            Dim k As Integer = DirIndex(fd.Values(r, c))
            If k < 0 Then Return -1
            Dim rn As Integer = r + DirDr(k), cn As Integer = c + DirDc(k)
            If Not fd.Inside(rn, cn) OrElse Double.IsNaN(fd.Values(rn, cn)) Then Return -1
            Return rn * fd.NCols + cn
        End Function

        ''' <summary>g on the cells of frame: g itself when it has them, else sampled at the cell centres.</summary>
        Friend Function OnFrame(ByVal g As GridData, ByVal frame As GridData) As GridData
            Dim tol As Double = frame.CellSize * 0.000001
            If g.NCols = frame.NCols AndAlso g.NRows = frame.NRows AndAlso Math.Abs(g.CellSize - frame.CellSize) < tol _
                AndAlso Math.Abs(g.XLL - frame.XLL) < tol AndAlso Math.Abs(g.YLL - frame.YLL) < tol Then Return g
            Dim out As GridData = frame.EmptyCopy(g.IsInteger)
            out.NoData = g.NoData
            For r As Integer = 0 To out.NRows - 1
                For c As Integer = 0 To out.NCols - 1
                    out.Values(r, c) = g.ValueAt(out.XOf(c), out.YOf(r))
                Next
            Next
            Return out
        End Function

        ''' <summary>Fills sinks: every cell is raised to the lowest level at which water can leave the grid (priority flood from the edges).</summary>
        Friend Function Fill(ByVal dem As GridData) As GridData
            ' Takes no z limit, so every sink is raised however deep it is, whereas Spatial
            ' Analyst's Fill can leave sinks deeper than an optional z limit unfilled.
            Dim out As GridData = dem.Clone()
            Dim nC As Integer = dem.NCols, nR As Integer = dem.NRows
            Dim done(nR * nC - 1) As Boolean
            Dim heap As New MinHeap
            For r As Integer = 0 To nR - 1
                For c As Integer = 0 To nC - 1
                    If Double.IsNaN(dem.Values(r, c)) Then Continue For
                    If IsBorder(dem, r, c) Then
                        done(r * nC + c) = True
                        heap.Push(dem.Values(r, c), r * nC + c)
                    End If
                Next
            Next
            While heap.Count > 0
                Dim z As Double, i As Integer
                heap.Pop(z, i)
                Dim r0 As Integer = i \ nC, c0 As Integer = i Mod nC
                For k As Integer = 0 To 7
                    Dim rn As Integer = r0 + DirDr(k), cn As Integer = c0 + DirDc(k)
                    If Not dem.Inside(rn, cn) OrElse done(rn * nC + cn) OrElse Double.IsNaN(dem.Values(rn, cn)) Then Continue For
                    done(rn * nC + cn) = True
                    If out.Values(rn, cn) < z Then out.Values(rn, cn) = z
                    heap.Push(out.Values(rn, cn), rn * nC + cn)
                Next
            End While
            Return out
        End Function

        ''' <summary>True for a cell on the grid's edge or next to NoData.</summary>
        Private Function IsBorder(ByVal g As GridData, ByVal r As Integer, ByVal c As Integer) As Boolean
            For k As Integer = 0 To 7
                Dim rn As Integer = r + DirDr(k), cn As Integer = c + DirDc(k)
                If Not g.Inside(rn, cn) OrElse Double.IsNaN(g.Values(rn, cn)) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' D8 flow direction: towards the steepest drop; edge cells outward when bForceEdge; a cell
        ''' with no lower neighbour towards NoData/off the grid when it borders it, else (flats)
        ''' towards the nearest cell of the same height that drains.
        ''' </summary>
        Friend Function FlowDirection(ByVal dem As GridData, ByVal bForceEdge As Boolean) As GridData
            Dim out As GridData = dem.EmptyCopy(True)
            Dim nC As Integer = dem.NCols, nR As Integer = dem.NRows
            Dim queue As New Queue(Of Integer)
            For r As Integer = 0 To nR - 1
                For c As Integer = 0 To nC - 1
                    Dim z As Double = dem.Values(r, c)
                    If Double.IsNaN(z) Then Continue For
                    Dim code As Integer = 0
                    If bForceEdge AndAlso (r = 0 OrElse c = 0 OrElse r = nR - 1 OrElse c = nC - 1) Then
                        Dim dr As Integer = If(r = 0, -1, If(r = nR - 1, 1, 0))
                        Dim dc As Integer = If(c = 0, -1, If(c = nC - 1, 1, 0))
                        For k As Integer = 0 To 7
                            If DirDr(k) = dr AndAlso DirDc(k) = dc Then code = DirCodes(k)
                        Next
                    Else
                        Dim bestDrop As Double = 0, best As Integer = -1, outK As Integer = -1
                        For k As Integer = 0 To 7
                            Dim rn As Integer = r + DirDr(k), cn As Integer = c + DirDc(k)
                            If Not dem.Inside(rn, cn) OrElse Double.IsNaN(dem.Values(rn, cn)) Then
                                If outK < 0 Then outK = k
                                Continue For
                            End If
                            Dim drop As Double = (z - dem.Values(rn, cn)) / StepLength(dem.CellSize, k)
                            If drop > bestDrop Then
                                bestDrop = drop
                                best = k
                            End If
                        Next
                        If best >= 0 Then
                            code = DirCodes(best)
                        ElseIf outK >= 0 Then
                            code = DirCodes(outK)
                        End If
                    End If
                    ' A cell left at 0 holds no D8 code. This happens to a pit, or to a flat that
                    ' no draining cell of the same height reaches in the pass below. DirIndex
                    ' reads 0 as -1, so NextIndex ends flow paths there, whereas Spatial Analyst's
                    ' Flow Direction gives such sink cells a nonzero code.
                    out.Values(r, c) = code
                    If code <> 0 Then queue.Enqueue(r * nC + c)
                Next
            Next
            ' Flats: spread outward from the cells that drain, over cells of equal height.
            While queue.Count > 0
                Dim i As Integer = queue.Dequeue()
                Dim r0 As Integer = i \ nC, c0 As Integer = i Mod nC
                For k As Integer = 0 To 7
                    Dim rn As Integer = r0 + DirDr(k), cn As Integer = c0 + DirDc(k)
                    If Not dem.Inside(rn, cn) OrElse out.Values(rn, cn) <> 0 OrElse dem.Values(rn, cn) <> dem.Values(r0, c0) Then Continue For
                    out.Values(rn, cn) = DirCodes((k + 4) Mod 8)
                    queue.Enqueue(rn * nC + cn)
                Next
            End While
            Return out
        End Function

        ''' <summary>The number of cells flowing into each cell (upstream cells, the cell itself not counted).</summary>
        Friend Function FlowAccumulation(ByVal fd As GridData) As GridData
            ' Takes no weight raster, so each upstream cell counts as 1, whereas Spatial Analyst's
            ' Flow Accumulation can weight cells by an optional input raster.
            Dim out As GridData = fd.EmptyCopy(False)
            Dim nC As Integer = fd.NCols, nR As Integer = fd.NRows
            Dim nextOf(nR * nC - 1) As Integer, inflow(nR * nC - 1) As Integer
            For r As Integer = 0 To nR - 1
                For c As Integer = 0 To nC - 1
                    nextOf(r * nC + c) = -1
                    If Double.IsNaN(fd.Values(r, c)) Then Continue For
                    out.Values(r, c) = 0
                    nextOf(r * nC + c) = NextIndex(fd, r, c)
                    If nextOf(r * nC + c) >= 0 Then inflow(nextOf(r * nC + c)) += 1
                Next
            Next
            Dim queue As New Queue(Of Integer)
            For i As Integer = 0 To nR * nC - 1
                If inflow(i) = 0 AndAlso Not Double.IsNaN(fd.Values(i \ nC, i Mod nC)) Then queue.Enqueue(i)
            Next
            While queue.Count > 0
                Dim i As Integer = queue.Dequeue()
                Dim j As Integer = nextOf(i)
                If j < 0 Then Continue While
                out.Values(j \ nC, j Mod nC) += out.Values(i \ nC, i Mod nC) + 1
                inflow(j) -= 1
                If inflow(j) = 0 Then queue.Enqueue(j)
            End While
            Return out
        End Function

        ''' <summary>Numbers the links of a stream network: a new link starts at a source cell and below every junction.</summary>
        Friend Function StreamLink(ByVal stream As GridData, ByVal fdIn As GridData) As GridData
            Dim fd As GridData = OnFrame(fdIn, stream)
            Dim out As GridData = stream.EmptyCopy(True)
            Dim nC As Integer = stream.NCols, nR As Integer = stream.NRows
            Dim isStream(nR * nC - 1) As Boolean, nextOf(nR * nC - 1) As Integer
            Dim inflow(nR * nC - 1) As Integer, upOne(nR * nC - 1) As Integer, remaining(nR * nC - 1) As Integer
            For i As Integer = 0 To nR * nC - 1
                isStream(i) = Not Double.IsNaN(stream.Values(i \ nC, i Mod nC)) AndAlso Not Double.IsNaN(fd.Values(i \ nC, i Mod nC))
            Next
            For i As Integer = 0 To nR * nC - 1
                nextOf(i) = -1
                If Not isStream(i) Then Continue For
                Dim j As Integer = NextIndex(fd, i \ nC, i Mod nC)
                If j >= 0 AndAlso isStream(j) Then
                    nextOf(i) = j
                    inflow(j) += 1
                    upOne(j) = i
                End If
            Next
            Array.Copy(inflow, remaining, inflow.Length)
            Dim queue As New Queue(Of Integer)
            For i As Integer = 0 To nR * nC - 1
                If isStream(i) AndAlso inflow(i) = 0 Then queue.Enqueue(i)
            Next
            Dim nLinks As Integer = 0
            While queue.Count > 0
                Dim i As Integer = queue.Dequeue()
                If inflow(i) = 1 Then
                    out.Values(i \ nC, i Mod nC) = out.Values(upOne(i) \ nC, upOne(i) Mod nC)
                Else
                    nLinks += 1
                    out.Values(i \ nC, i Mod nC) = nLinks
                End If
                Dim j As Integer = nextOf(i)
                If j < 0 Then Continue While
                remaining(j) -= 1
                If remaining(j) = 0 Then queue.Enqueue(j)
            End While
            Return out
        End Function

        ''' <summary>Each cell gets the value of the pour cell it drains to (NoData when it drains to none).</summary>
        Friend Function Watershed(ByVal fd As GridData, ByVal pourIn As GridData) As GridData
            Dim pour As GridData = OnFrame(pourIn, fd)
            Dim out As GridData = fd.EmptyCopy(pour.IsInteger)
            Dim nC As Integer = fd.NCols, nR As Integer = fd.NRows
            Dim state(nR * nC - 1) As Byte
            For i As Integer = 0 To nR * nC - 1
                If Not Double.IsNaN(pour.Values(i \ nC, i Mod nC)) AndAlso Not Double.IsNaN(fd.Values(i \ nC, i Mod nC)) Then
                    out.Values(i \ nC, i Mod nC) = pour.Values(i \ nC, i Mod nC)
                    state(i) = 2
                End If
            Next
            Dim path As New List(Of Integer)
            For i As Integer = 0 To nR * nC - 1
                If state(i) <> 0 OrElse Double.IsNaN(fd.Values(i \ nC, i Mod nC)) Then Continue For
                path.Clear()
                Dim cur As Integer = i
                Dim label As Double = Double.NaN
                While cur >= 0
                    If state(cur) = 2 Then
                        label = out.Values(cur \ nC, cur Mod nC)
                        Exit While
                    End If
                    If state(cur) = 1 Then Exit While
                    state(cur) = 1
                    path.Add(cur)
                    cur = NextIndex(fd, cur \ nC, cur Mod nC)
                End While
                For Each p As Integer In path
                    out.Values(p \ nC, p Mod nC) = label
                    state(p) = 2
                Next
            Next
            Return out
        End Function

        ''' <summary>Moves each pour cell to the cell of highest accumulation within dDistance of it.</summary>
        Friend Function SnapPourPoint(ByVal pourIn As GridData, ByVal acc As GridData, ByVal dDistance As Double) As GridData
            Dim pour As GridData = OnFrame(pourIn, acc)
            Dim out As GridData = acc.EmptyCopy(pour.IsInteger)
            Dim n As Integer = CInt(Math.Floor(dDistance / acc.CellSize))
            For r As Integer = 0 To acc.NRows - 1
                For c As Integer = 0 To acc.NCols - 1
                    Dim v As Double = pour.Values(r, c)
                    If Double.IsNaN(v) Then Continue For
                    Dim bestR As Integer = r, bestC As Integer = c
                    Dim best As Double = If(Double.IsNaN(acc.Values(r, c)), Double.MinValue, acc.Values(r, c))
                    For dr As Integer = -n To n
                        For dc As Integer = -n To n
                            If Not acc.Inside(r + dr, c + dc) OrElse Math.Sqrt(dr * dr + dc * dc) * acc.CellSize > dDistance Then Continue For
                            Dim a As Double = acc.Values(r + dr, c + dc)
                            If Not Double.IsNaN(a) AndAlso a > best Then
                                best = a
                                bestR = r + dr
                                bestC = c + dc
                            End If
                        Next
                    Next
                    out.Values(bestR, bestC) = v
                Next
            Next
            Return out
        End Function

        ''' <summary>Flow length along the flow directions: downstream = distance to where the path ends, upstream = longest path from above.</summary>
        Friend Function FlowLength(ByVal fd As GridData, ByVal bUpstream As Boolean) As GridData
            ' Takes no weight raster, so each step costs its plain distance (cs or cs·√2), whereas
            ' Spatial Analyst's Flow Length can scale steps by an optional weight raster.
            Dim out As GridData = fd.EmptyCopy(False)
            Dim nC As Integer = fd.NCols, nR As Integer = fd.NRows, cs As Double = fd.CellSize
            Dim nextOf(nR * nC - 1) As Integer, stepOf(nR * nC - 1) As Double
            For i As Integer = 0 To nR * nC - 1
                nextOf(i) = -1
                If Double.IsNaN(fd.Values(i \ nC, i Mod nC)) Then Continue For
                out.Values(i \ nC, i Mod nC) = 0
                nextOf(i) = NextIndex(fd, i \ nC, i Mod nC)
                If nextOf(i) >= 0 Then stepOf(i) = StepLength(cs, DirIndex(fd.Values(i \ nC, i Mod nC)))
            Next
            If bUpstream Then
                Dim inflow(nR * nC - 1) As Integer
                For i As Integer = 0 To nR * nC - 1
                    If nextOf(i) >= 0 Then inflow(nextOf(i)) += 1
                Next
                Dim queue As New Queue(Of Integer)
                For i As Integer = 0 To nR * nC - 1
                    If inflow(i) = 0 AndAlso Not Double.IsNaN(fd.Values(i \ nC, i Mod nC)) Then queue.Enqueue(i)
                Next
                While queue.Count > 0
                    Dim i As Integer = queue.Dequeue()
                    Dim j As Integer = nextOf(i)
                    If j < 0 Then Continue While
                    Dim d As Double = out.Values(i \ nC, i Mod nC) + stepOf(i)
                    If d > out.Values(j \ nC, j Mod nC) Then out.Values(j \ nC, j Mod nC) = d
                    inflow(j) -= 1
                    If inflow(j) = 0 Then queue.Enqueue(j)
                End While
            Else
                Dim known(nR * nC - 1) As Boolean, walk(nR * nC - 1) As Integer
                Dim path As New List(Of Integer)
                For i As Integer = 0 To nR * nC - 1
                    If known(i) OrElse Double.IsNaN(fd.Values(i \ nC, i Mod nC)) Then Continue For
                    path.Clear()
                    Dim cur As Integer = i
                    While cur >= 0 AndAlso Not known(cur) AndAlso walk(cur) <> i + 1
                        walk(cur) = i + 1
                        path.Add(cur)
                        cur = nextOf(cur)
                    End While
                    Dim d As Double = If(cur >= 0 AndAlso known(cur), out.Values(cur \ nC, cur Mod nC), 0)
                    For p As Integer = path.Count - 1 To 0 Step -1
                        Dim q As Integer = path(p)
                        If p < path.Count - 1 OrElse (cur >= 0 AndAlso known(cur)) Then d += stepOf(q)
                        out.Values(q \ nC, q Mod nC) = d
                        known(q) = True
                    Next
                Next
            End If
            Return out
        End Function

        ''' <summary>Slope by the 3 by 3 finite differences (Horn): percent rise or degrees.</summary>
        Friend Function Slope(ByVal dem As GridData, ByVal bDegrees As Boolean, ByVal zFactor As Double) As GridData
            Dim out As GridData = dem.EmptyCopy(False)
            For r As Integer = 0 To dem.NRows - 1
                For c As Integer = 0 To dem.NCols - 1
                    Dim e As Double = dem.Values(r, c)
                    If Double.IsNaN(e) Then Continue For
                    Dim z(2, 2) As Double
                    For dr As Integer = -1 To 1
                        For dc As Integer = -1 To 1
                            Dim v As Double = Double.NaN
                            If dem.Inside(r + dr, c + dc) Then v = dem.Values(r + dr, c + dc)
                            z(dr + 1, dc + 1) = If(Double.IsNaN(v), e, v)
                        Next
                    Next
                    Dim dzdx As Double = ((z(0, 2) + 2 * z(1, 2) + z(2, 2)) - (z(0, 0) + 2 * z(1, 0) + z(2, 0))) / (8 * dem.CellSize)
                    Dim dzdy As Double = ((z(2, 0) + 2 * z(2, 1) + z(2, 2)) - (z(0, 0) + 2 * z(0, 1) + z(0, 2))) / (8 * dem.CellSize)
                    Dim rise As Double = Math.Sqrt(dzdx * dzdx + dzdy * dzdy) * zFactor
                    out.Values(r, c) = If(bDegrees, Math.Atan(rise) * 180 / Math.PI, rise * 100)
                Next
            Next
            Return out
        End Function

        ''' <summary>The values of the cells of each zone (zone value rounded to a whole number), zones ascending.</summary>
        Friend Function ZoneValues(ByVal zoneIn As GridData, ByVal valueGrid As GridData, ByVal bIgnoreNoData As Boolean) As SortedDictionary(Of Long, List(Of Double))
            Dim zone As GridData = OnFrame(zoneIn, valueGrid)
            Dim result As New SortedDictionary(Of Long, List(Of Double))
            Dim bad As New HashSet(Of Long)
            For r As Integer = 0 To valueGrid.NRows - 1
                For c As Integer = 0 To valueGrid.NCols - 1
                    Dim z As Double = zone.Values(r, c)
                    If Double.IsNaN(z) Then Continue For
                    Dim k As Long = CLng(Math.Round(z))
                    If Not result.ContainsKey(k) Then result(k) = New List(Of Double)
                    Dim v As Double = valueGrid.Values(r, c)
                    If Double.IsNaN(v) Then
                        If Not bIgnoreNoData Then bad.Add(k)
                    Else
                        result(k).Add(v)
                    End If
                Next
            Next
            For Each k As Long In bad
                result(k).Clear()
            Next
            Return result
        End Function

        ''' <summary>The value that occurs least often (the smallest of those when several do).</summary>
        Friend Function Minority(ByVal values As List(Of Double)) As Double
            Dim counts As New SortedDictionary(Of Double, Integer)
            For Each v As Double In values
                Dim n As Integer = 0
                counts.TryGetValue(v, n)
                counts(v) = n + 1
            Next
            Dim best As Double = Double.NaN, bestN As Integer = Integer.MaxValue
            For Each kv As KeyValuePair(Of Double, Integer) In counts
                If kv.Value < bestN Then
                    best = kv.Key
                    bestN = kv.Value
                End If
            Next
            Return best
        End Function

        ''' <summary>A binary min-heap of (key, cell index) pairs.</summary>
        Private Class MinHeap
            Private ReadOnly m_Keys As New List(Of Double)
            Private ReadOnly m_Ids As New List(Of Integer)

            Public ReadOnly Property Count() As Integer
                Get
                    Return m_Keys.Count
                End Get
            End Property

            Public Sub Push(ByVal key As Double, ByVal id As Integer)
                m_Keys.Add(key)
                m_Ids.Add(id)
                Dim i As Integer = m_Keys.Count - 1
                While i > 0
                    Dim p As Integer = (i - 1) \ 2
                    If m_Keys(p) <= m_Keys(i) Then Exit While
                    Swap(i, p)
                    i = p
                End While
            End Sub

            Public Sub Pop(ByRef key As Double, ByRef id As Integer)
                key = m_Keys(0)
                id = m_Ids(0)
                Dim last As Integer = m_Keys.Count - 1
                Swap(0, last)
                m_Keys.RemoveAt(last)
                m_Ids.RemoveAt(last)
                Dim i As Integer = 0
                While True
                    Dim l As Integer = 2 * i + 1, s As Integer = i
                    If l < m_Keys.Count AndAlso m_Keys(l) < m_Keys(s) Then s = l
                    If l + 1 < m_Keys.Count AndAlso m_Keys(l + 1) < m_Keys(s) Then s = l + 1
                    If s = i Then Exit While
                    Swap(i, s)
                    i = s
                End While
            End Sub

            Private Sub Swap(ByVal a As Integer, ByVal b As Integer)
                Dim k As Double = m_Keys(a)
                m_Keys(a) = m_Keys(b)
                m_Keys(b) = k
                Dim d As Integer = m_Ids(a)
                m_Ids(a) = m_Ids(b)
                m_Ids(b) = d
            End Sub
        End Class

    End Module

End Namespace
